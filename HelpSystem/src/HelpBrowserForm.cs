/*
 * Shows a help browser window that searches the help items held by HelpManager.Default and renders
 * the matches as HTML in an embedded editor control. It also acts on custom link targets clicked
 * inside the page: link:, search:, edit:, delete:, edittrans: and createtrans:. Static entry
 * points either reuse one shared window or keep one window per owning form, and both call Setup to
 * reset the selection, search text and tags. Searches run off the UI thread and are stamped with a
 * tick count, so only the newest one repaints the page, while typing is held back by a timer. A
 * stack of link/search-text states drives the Back button, and holding Shift when the form is
 * built unlocks editing, guide management and the Options menu.
 */
#region ***** UTF8 - è *****
#endregion Files encoded in UTF8

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Text;
using System.Xml;
using System.Data;
using System.Globalization;
using System.Diagnostics;
using System.Drawing;
using System.Xml.XPath;
using quavitra;
using PtxUtils;
using PtxUtils.Extensions;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using NetLoc;
using Adaptor;

namespace HelpSystem
{
    [WMClass]
    public partial class HelpBrowserForm : Form
    {
        /// <summary>
        /// Optional static hook checked against every navigation target before any handling; when
        /// it is set and returns false, the click is refused with an alert.
        /// </summary>
        public static Func<string, bool> IsLinkSafe;
        /// <summary>
        /// The single shared window used by both ShowHelp overloads; it is reset to null when that
        /// window closes, so the next call builds a new one.
        /// </summary>
        private static HelpBrowserForm existingForm;
        /// <summary>
        /// Tags passed to every search and joined into the Tags of newly created items; Setup
        /// always assigns a non-null array.
        /// </summary>
        private string[] tags;
        /// <summary>
        /// Help link whose item is preferred over text search when the search box is empty; the
        /// timer tick clears it so typed text takes over.
        /// </summary>
        private string initialSelectionHelpLink;
        /// <summary>
        /// Set just before a programmatic change to uiSearch.Text so that the TextChanged it raises
        /// does not restart the search timer.
        /// </summary>
        private bool ignoreNextTextChange;
        private HelpManager helpManager;
        /// <summary>
        /// Form that guides are written for; when it is null the Create/Edit/Delete Guide links
        /// stay hidden.
        /// </summary>
        private Form targetForm;
        /// <summary>
        /// Key used to look up, create and delete this form's guide; a guide is the item tagged
        /// "guide:" followed by this name.
        /// </summary>
        private string targetFormName;
        /// <summary>
        /// Snapshot of one position in the browsing history, holding the preferred link and the
        /// search text.
        /// </summary>
        class BrowserState
        {
            public string InitialSelection;
            public string SearchText;
            /// <summary>
            /// Two states count as the same when these keys are equal, e.g. link "abc" with text
            /// "font" gives "abc/font".
            /// </summary>
            public string CompareKey
            {
                get { return InitialSelection + "/" + SearchText; }
            }
        }
        /// <summary>
        /// History for the Back button; Setup pushes a state on every call, so Peek in SaveState
        /// and uiBack_Click always has at least one entry.
        /// </summary>
        readonly Stack<BrowserState> pastStates = new Stack<BrowserState>();
        /// <summary>
        /// Fixed at construction from the Shift key; it gates every editing link and is passed to
        /// the HTML builder.
        /// </summary>
        readonly bool canEditHelp;
        /// <summary>
        /// Tick stamp of the newest search started; a background search whose stamp differs finds
        /// itself stale and discards its result.
        /// </summary>
        private long _ticksLastSearch;

        /// <summary>
        /// One stand-alone window per owning form, so separate owners can each keep their own help
        /// window open.
        /// </summary>
        private static readonly Dictionary<Form, HelpBrowserForm> existingForms = new Dictionary<Form, HelpBrowserForm>();

        /// <summary>
        /// Reuses the owner's stand-alone window when one exists, otherwise creates it, closes it
        /// together with its owner and drops the map entry when it closes.
        /// </summary>
        public static void ShowStandAloneHelp(Form owningForm, string initialSelectionHelpLink)
        {
            if (owningForm == null) { throw new ArgumentNullException("owningForm"); }

            HelpBrowserForm standAloneForm;
            if (existingForms.TryGetValue(owningForm, out standAloneForm))
            {
                // An existing window is reset in place without being shown or activated again.
                standAloneForm.Setup(initialSelectionHelpLink, "", null, null, new string[0]);
            }
            else
            {
                standAloneForm = new HelpBrowserForm(initialSelectionHelpLink, "", null, null, new string[0]);
                existingForms.Add(owningForm, standAloneForm);
                owningForm.FormClosing += (s, a) => { standAloneForm.Close(); };
                standAloneForm.FormClosed += (s, a) => { existingForms.Remove(owningForm); };
                standAloneForm.Show(owningForm);
            }
        }
        /// <summary>
        /// Reuses the shared window by resetting it, activating it and restoring it from minimized;
        /// otherwise creates and shows it. The owner is reassigned on every call, so the window
        /// follows the latest caller.
        /// </summary>
        public static void ShowHelp(Form owningForm, string initialSelectionHelpLink, string initialSearchString, params string[] tags)
        {
            if (existingForm != null)
            {
                existingForm.Setup(initialSelectionHelpLink, initialSearchString, null, null, tags);
                existingForm.Activate();
                if (existingForm.WindowState == FormWindowState.Minimized) { existingForm.WindowState = FormWindowState.Normal; }
            }
            else
            {
                existingForm = new HelpBrowserForm(initialSelectionHelpLink, initialSearchString, null, null, tags);
                existingForm.FormClosed += existingForm_FormClosed;
                existingForm.Show();
            }
            existingForm.Owner = owningForm;
        }
        /// <summary>
        /// Resolves the tag to an item's translation link (empty when no item has the tag) and
        /// opens the shared window filtered to that single tag.
        /// </summary>
        public static void ShowHelp(Form owningForm, string tag)
        {
            var row = HelpManager.Default.FindHelpItemByTag(tag);
            string initialSelectionHelpLink = row == null ? "" : row.TranslationLink;
            if (existingForm != null)
            {
                existingForm.Setup(initialSelectionHelpLink, "", null, null, new string[] { tag });
                existingForm.Activate();
                if (existingForm.WindowState == FormWindowState.Minimized) { existingForm.WindowState = FormWindowState.Normal; }
            }
            else
            {
                existingForm = new HelpBrowserForm(initialSelectionHelpLink, "", null, null, new string[] { tag });
                existingForm.FormClosed += existingForm_FormClosed;
                existingForm.Show(owningForm);
            }
            existingForm.Owner = owningForm;
        }
        private static void existingForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            existingForm = null;
        }
        /// <summary>
        /// Builds the controls and localizes them; editing is enabled only when Shift alone is held
        /// as the form is created.
        /// </summary>
        private HelpBrowserForm() 
        {
            InitializeComponent();
            ParatextLocalizer.Ctrl(this);
            canEditHelp = ControlExtensions.PortableModifierKeys == Keys.Shift;
        }
        /// <summary>
        /// Event subscriptions live here rather than in Setup, so reusing a window through Setup
        /// never subscribes a handler twice.
        /// </summary>
        public HelpBrowserForm(string initialSelectionHelpLink, string initialSearchString, Form targetForm, string targetFormName, params string[] tags) : this()
        {
            DialogRestorer.Register(this);
            uiBrowser.ReadyStateChanged += uiBrowser_ReadyStateChanged;
            uiBrowser.HtmlEvent += uiBrowser_HtmlEvent;
            Setup(initialSelectionHelpLink, initialSearchString, targetForm, targetFormName, tags);
        }

        /// <summary>
        /// A Shift + right-click inside the page replaces the normal context menu flow with the
        /// "Open In System Browser" menu.
        /// </summary>
        private void uiBrowser_HtmlEvent(object o, HtmlEventArgs htmlEventArgs)
        {
            if (htmlEventArgs.Event.EventType == "contextmenu" && htmlEventArgs.Event.ShiftKey)
            {
                ShowOpenInBrowserMenu(uiBrowser);
            }
        }

        /// <summary>
        /// Builds a new one-item menu on each call and shows it at the mouse; the click hands the
        /// editor's current document source to the system browser.
        /// </summary>
        public static void ShowOpenInBrowserMenu(IHtmlEditorAdaptor editor)
        {
            var menu = new ContextMenuStrip();
            var mime = new ToolStripMenuItem();
            mime.Text = Localizer.Str("Open In System Browser");
            mime.Click += (sender, args) => SystemTools.OpenInSystemBrowser(editor.GetDocumentSource());
            menu.Items.Add(mime);
            menu.Show(Control.MousePosition);
        }
        /// <summary>
        /// Resets the window for a new request: stores the parameters, applies the manager's icon
        /// when it has one, starts a search and records the starting state in the history.
        /// </summary>
        private void Setup(string initialSelectionHelpLink, string initialSearchString, Form targetForm, string targetFormName, string[] tags)
        {
            this.initialSelectionHelpLink = initialSelectionHelpLink;
            this.targetForm = targetForm;
            this.targetFormName = targetFormName;
            this.tags = tags;
            helpManager = HelpManager.Default;
            if (helpManager.FormIcon != null)
            {
                Icon = helpManager.FormIcon;
            }

            // With no link and no tags, the item tagged "initial" becomes the start page, if one
            // exists.
            if (initialSelectionHelpLink == "" && tags.Length == 0)
            {
                var initialRow = HelpManager.Default.FindHelpItemByTag("initial");
                if (initialRow != null) { this.initialSelectionHelpLink = initialRow.TranslationLink; }
            }

            // The flag is raised only when the text really changes, so no leftover flag can
            // swallow the user's next keystroke.
            ignoreNextTextChange = uiSearch.Text != initialSearchString;
            uiSearch.Text = initialSearchString;
            PerformSearch(false);
            // Pushed after the search starts; GetState reads only fields already set above, so the
            // snapshot does not wait for the search to finish.
            pastStates.Push(GetState());
        }

        /// <summary>
        /// Runs each time a loaded document reaches "complete": it injects the script helpers,
        /// applies the saved zoom to the body and returns focus to the search box. The zoom methods
        /// reload the page for this reason.
        /// </summary>
        private void uiBrowser_ReadyStateChanged(object sender, ReadyStateChangedEventArgs e)
        {
            if (e.ReadyState == "complete")
            {
                uiBrowser.PreloadJavascript(JavascriptUtils.UsfmUtils);
                uiBrowser.HtmlDocument2.GetBody().style.SetAttribute("zoom", Properties.Settings.Default.Zoom.ToString(CultureInfo.InvariantCulture), 0);
                uiSearch.Focus();
            }
        }
        /// <summary>
        /// Stamps the search with the current ticks and runs PerformSearchThreaded through the
        /// delegate's BeginInvoke, so the caller returns at once. Every later call replaces the
        /// stamp, which makes earlier searches stale.
        /// </summary>
        private void PerformSearch(bool isUpdateAfterEdit)
        {
            Action<bool, long> startSearch = PerformSearchThreaded;
            _ticksLastSearch = DateTime.Now.Ticks;
            startSearch.BeginInvoke(isUpdateAfterEdit, _ticksLastSearch, null, null);
        }
        /// <summary>
        /// Finds the matching rows, colours the search box on the UI thread, builds the page HTML
        /// on the worker, and loads the page only if no newer search has started. For example, if a
        /// search is stamped T1 and another T2 starts before T1 finishes, T1 sees T1 != T2 and
        /// drops its HTML.
        /// </summary>
        private void PerformSearchThreaded(bool isUpdateAfterEdit, long ticks)
        {
            List<HelpDataSet.HelpItemsRow> matches = new List<HelpDataSet.HelpItemsRow>();
            // If the search text is blank, give preference to the initialSelectionHelpLink
            // (it may have been explicitly searched on another wiki page).
            if (!isUpdateAfterEdit && !string.IsNullOrEmpty(initialSelectionHelpLink) && uiSearch.Text == "")
            {
                // With isUpdateAfterEdit true this step is skipped, so after an edit the page is
                // rebuilt from the search text and tags, while the link is still passed below to
                // the HTML builder.
                HelpDataSet.HelpItemsRow initialMatch = helpManager.FindHelpItemByLink(initialSelectionHelpLink, helpManager.Language, true);
                if (initialMatch != null)
                {
                    matches.Add(initialMatch);
                }
            }
            // If there is no initialSelectionHelpLink, search on words in the search box.
            if (matches.Count == 0)
            {
                // Runs when no link match was found, including when a link was given but no longer
                // resolves to an item.
                matches = helpManager.Search(uiSearch.Text, tags);
            }

            // It may take a while to make all the matches, and by then, the user 
            // may have typed more stuff in the search box so the results are 
            // stale. Bail in this case.
            ProgressUtils.InvokeOnUIThread(() =>
            {
                // Linux fails to load a document unless you load one first.
                if (Platform.IsLinux)
                {
                    uiBrowser.LoadDocument("<div/>");
                }

                // Empty box: white; text with no matches: salmon; text with matches: light blue.
                if (uiSearch.Text.Length > 0)
                    uiSearch.BackColor = matches.Count == 0 ? Color.Salmon : Color.LightBlue;
                else
                    uiSearch.BackColor = Color.White;
            });
            // Built on the worker thread, so a long conversion does not block the window.
            string html = helpManager.HelpXmlToBrowserHtml(helpManager.HelpItemsToXml(matches), initialSelectionHelpLink, canEditHelp);
            // No sense updating the browser if a new search has come in!
            // (Or the search hasn't changed, but the form has been re-used with new params.)
            if (ticks != _ticksLastSearch) return;   // If no new searches have started in the meantime...
            ProgressUtils.InvokeLaterOnUIThread(() =>
            {
                uiBrowser.LoadDocument(html);

                // A guide row exists only when there is a target form with a stored guide; Create
                // Guide shows only when there is a target form but no guide, Edit/Delete only when
                // there is one, and all of them need canEditHelp.
                bool isGuideRow = targetForm != null && helpManager.FindGuide(targetFormName) != null;
                uiCreateGuide.Visible = targetForm != null && !isGuideRow && canEditHelp;
                uiEditGuide.Visible = isGuideRow && canEditHelp;
                uiDeleteGuide.Visible = isGuideRow && canEditHelp;
                uiCreateNew.Visible = canEditHelp;
                uiOptions.Visible = canEditHelp;

                // Back is enabled when there is an earlier entry, or when the current link/text
                // already differs from the top entry, such as typed text the timer has not yet
                // recorded.
                uiBack.Enabled = pastStates.Count > 1 || (pastStates.Count > 0 && pastStates.Peek().CompareKey != GetState().CompareKey);
            });
        }
        /// <summary>
        /// Restarting the timer on each keystroke means the search runs once typing pauses for the
        /// timer interval (700 ms as set up for uiSearchTimer).
        /// </summary>
        private void uiSearch_TextChanged(object sender, EventArgs e)
        {
            if (ignoreNextTextChange)
            {
                ignoreNextTextChange = false;
                return;
            }
            uiSearchTimer.Stop();
            uiSearchTimer.Start();
        }
        /// <summary>
        /// Creates an item pre-tagged with the current tags joined by spaces (["a","b"] gives "a
        /// b"), edits it modally, then searches again so the page shows the change.
        /// </summary>
        private void uiCreateNew_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            HelpDataSet.HelpItemsRow r = helpManager.CreateHelpItem();
            r.Tags = "";
            for (int i = 0; i < tags.Length; ++i)
            {
                r.Tags += (i > 0 ? " " : "") + tags[i];
            }
            using (HelpEditorForm editForm = new HelpEditorForm(helpManager, r, targetForm, targetFormName))
            {
                editForm.ShowDialog(this);
            }
            PerformSearch(false);
        }
        /// <summary>
        /// Every navigation is cancelled and handled in code. The IsLinkSafe hook is applied to all
        /// targets first. The prefix blocks are not exclusive, and any target that does not return
        /// early is finally passed to the help manager.
        /// </summary>
        private void uiBrowser_BeforeNavigate(object s, BeforeNavigateEventArgs e)
        {
            e.Cancel = true;

            if (IsLinkSafe != null && IsLinkSafe(e.Target) == false)
            {
                Alert.Show(this, Localizer.Str("Internet access is disabled via 'Paratext > Paratext settings'"), Localizer.Str("Paratext"));
                return;
            }
            else
            {
                // The target is "link:" followed by two slash-separated parts, e.g. "link:abc/def"
                // gives "def" as the link to show. The state is saved before and after, so Back
                // returns to the previous page.
                if (e.Target.StartsWith("link:"))
                {
                    string q = e.Target.Substring(5).Split('/')[0];
                    string l = e.Target.Substring(5).Split('/')[1];
                    HelpDataSet.HelpItemsRow r = helpManager.FindHelpItemByLink(l, helpManager.Language, true);
                    SaveState();
                    initialSelectionHelpLink = l;
                    // Clearing the text gives the link priority in the search, and stopping the
                    // timer keeps the TextChanged from this assignment from firing a text search
                    // that would clear the link again.
                    if (uiSearch.Text != "")
                    {
                        uiSearch.Text = "";
                        uiSearchTimer.Stop();
                    }
                    PerformSearch(false);
                    SaveState();
                }
                // The target is "search:" followed by an item link and an escaped search text. The
                // page of that item is saved as the state to go back to, then the link is cleared
                // and the text is set, which through TextChanged and the timer runs the text
                // search.
                if (e.Target.StartsWith("search:"))
                {
                    string q = e.Target.Substring(7).Split('/')[0];
                    string s1 = Uri.UnescapeDataString(e.Target.Substring(7).Split('/')[1]);
                    initialSelectionHelpLink = helpManager.FindHelpItemByLink(q, helpManager.Language, true).TranslationLink;
                    SaveState();
                    initialSelectionHelpLink = "";
                    uiSearch.Text = s1;
                    SaveState();
                }
                // The editor opens modelessly; only when it closes with OK is the edited item
                // selected, redrawn as an update and added to the history.
                if (e.Target.StartsWith("edit:"))
                {
                    HelpDataSet.HelpItemsRow r = helpManager.DataSet.HelpItems.FindById(e.Target.Substring(5));
                    HelpEditorForm editForm = new HelpEditorForm(helpManager, r, targetForm, targetFormName);
                    editForm.Closed += (sender, a) =>
                    {
                        if (editForm.DialogResult == DialogResult.OK)
                        {
                            initialSelectionHelpLink = r.TranslationLink;
                            PerformSearch(true);
                            SaveState();
                        }
                    };
                    editForm.Show(this);
                }
                // The item id follows "delete:"; after confirmation the row is deleted and the
                // data saved at once before searching again.
                if (e.Target.StartsWith("delete:"))
                {
                    HelpDataSet.HelpItemsRow r = helpManager.DataSet.HelpItems.FindById(e.Target.Substring(7));
                    if (Alert.Show(this, Localizer.Str("Delete help item?"), Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Error) == AlertResult.OK)
                    {
                        r.Delete();
                        helpManager.Save();
                        PerformSearch(false);
                    }
                }
                // Opens the translation editor with the item in the fallback language shown beside
                // the current row, and selects the row after an OK.
                if (e.Target.StartsWith("edittrans:"))
                {
                    var row = helpManager.DataSet.HelpItems.FindById(e.Target.Substring(10));
                    var backupRow = helpManager.FindHelpItemByLink(row.TranslationLink, helpManager.FallbackLanguage);
                    using (var transForm = new HelpTranslationForm(helpManager, backupRow, row))
                    {
                        if (transForm.ShowDialog(this) == DialogResult.OK)
                        {
                            initialSelectionHelpLink = row.TranslationLink;
                            PerformSearch(true);
                            SaveState();
                        }
                    }
                }
                // The wait cursor covers the auto-translate prompt and CreateTranslation; the
                // finally block restores it even when creation throws, in which case the editor is
                // never opened.
                if (e.Target.StartsWith("createtrans:"))
                {
                    var row = helpManager.DataSet.HelpItems.FindById(e.Target.Substring(12));
                    HelpDataSet.HelpItemsRow newRow;
                    try
                    {
                        Cursor = Cursors.WaitCursor;
                        var isAutoTranslateEn = Alert.Show(Localizer.Str("Attempt to automatically translate entry? \r\n Note: May take up to a minute!"), Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Warn) == AlertResult.OK;
                        newRow = helpManager.CreateTranslation(row, isAutoTranslateEn);
                    }
                    finally
                    {
                        Cursor = Cursors.Default;
                    }
                    using (var transForm = new HelpTranslationForm(helpManager, row, newRow))
                    {
                        if (transForm.ShowDialog(this) == DialogResult.OK)
                        {
                            initialSelectionHelpLink = newRow.TranslationLink;
                            PerformSearch(true);
                            SaveState();
                        }
                    }
                }

                // Web links open in the system browser, except tooltip show/hide targets, which
                // fall through to the help manager like every other target.
                if (e.Target.StartsWith("http:") || e.Target.StartsWith("https:"))
                {
                    // Always the tooltip targets be processed by the help manager
                    if (!helpManager.IsEventTargetShowTooltip(e) && !helpManager.IsEventTargetHideTooltip(e))
                    {
                        e.Target.OpenLinkInSystemBrowser();
                        return;
                    }
                }
                helpManager.HandleBrowserNavigate(uiBrowser, e);
            }
        }
        /// <summary>
        /// Creates this form's guide item, tagged "guide:" plus the form name. The help window is
        /// hidden while the modal editor is open and shown again afterwards.
        /// </summary>
        private void uiCreateGuide_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            HelpDataSet.HelpItemsRow r = helpManager.CreateHelpItem();
            r.Tags = "guide:" + targetFormName;
            using (HelpEditorForm editForm = new HelpEditorForm(helpManager, r, targetForm, targetFormName))
            {
                Visible = false;    // hide, clearing this dialog from the foreground or screenshot (PT-1135)
                editForm.ShowDialog(this);
                Visible = true;
            }
            PerformSearch(false);
        }
        /// <summary>
        /// Does nothing when the form has no guide; otherwise edits it with the help window hidden,
        /// then selects the guide and redraws the page as an update.
        /// </summary>
        private void uiEditGuide_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            HelpDataSet.HelpItemsRow r = helpManager.FindGuide(targetFormName);
            if (r == null) { return; }
            using (HelpEditorForm editForm = new HelpEditorForm(helpManager, r, targetForm, targetFormName))
            {
                Visible = false;    // hide, clearing this dialog from the foreground or screenshot (PT-1135)
                editForm.ShowDialog(this);
                Visible = true;
            }
            initialSelectionHelpLink = r.TranslationLink;
            PerformSearch(true);
        }
        /// <summary>
        /// Captures the current link and search text; it is compared by CompareKey and never
        /// changed after creation.
        /// </summary>
        private BrowserState GetState()
        {
            BrowserState  s = new BrowserState();
            s.InitialSelection = initialSelectionHelpLink;
            s.SearchText = uiSearch.Text;
            return s;
        }
        /// <summary>
        /// Restores a snapshot without adding history; the flag keeps the text assignment from
        /// starting the debounce timer, and the search runs directly instead.
        /// </summary>
        private void SetState(BrowserState s)
        {
            initialSelectionHelpLink = s.InitialSelection;
            ignoreNextTextChange = uiSearch.Text != s.SearchText;
            uiSearch.Text = s.SearchText;
            PerformSearch(false);
        }
        /// <summary>
        /// Pushes the current state only when it differs from the top entry, so repeated saves of
        /// the same page add one entry.
        /// </summary>
        private void SaveState()
        {
            if (pastStates.Peek().CompareKey != GetState().CompareKey) { pastStates.Push(GetState()); }
        }
        /// <summary>
        /// When the top entry is the page on screen it is popped first, so Back shows the one
        /// before it; e.g. stack [A,B] with B shown pops B and restores A. A lone entry is never
        /// popped.
        /// </summary>
        private void uiBack_Click(object sender, EventArgs e)
        {
            if (pastStates.Count > 1 && pastStates.Peek().CompareKey == GetState().CompareKey) { pastStates.Pop(); }
            SetState(pastStates.Peek());
        }
        /// <summary>
        /// Deletes this form's guide after confirmation, saves the data and searches again so the
        /// guide links update.
        /// </summary>
        private void uiDeleteGuide_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            HelpDataSet.HelpItemsRow r = helpManager.FindGuide(targetFormName);
            if (r == null) { return; }
            if (Alert.Show(this, Localizer.Str("Delete Guide?"), Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Error) == AlertResult.OK)
            {
                r.Delete();
                helpManager.Save();
                PerformSearch(false);
            }
        }
        /// <summary>
        /// Synchronizes help content and reports success or the exception message; on failure the
        /// success alert is skipped.
        /// </summary>
        private void uiOptionsSynchronize_Click(object sender, EventArgs e)
        {
            try
            {
                helpManager.SyncHelp(false);
            }
            catch (Exception ex)
            {
                Alert.Show(string.Format(Localizer.Str("Help update failed:\n{0}"), ex.Message), Localizer.Str("Paratext"));
                return;
            }
            Alert.Show(Localizer.Str("Help update succeeded"), Localizer.Str("Paratext"));
        }
        /// <summary>
        /// Synchronize is disabled whenever the manager reports internet access off; the menu opens
        /// just below the Options link.
        /// </summary>
        private void uiOptions_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            uiOptionsSynchronize.Enabled = !helpManager.InternetDisabled;
            uiOptionsMenu.Show(uiOptions, new Point(0, uiOptions.Height));
        }
        /// <summary>
        /// The timer fires once per pause: it stops itself, makes typed text take priority over any
        /// link, records the state for Back and searches.
        /// </summary>
        private void uiSearchTimer_Tick(object sender, EventArgs e)
        {
            uiSearchTimer.Stop();
            initialSelectionHelpLink = "";
            SaveState();
            PerformSearch(false);
        }
        /// <summary>
        /// Writes the rows matched by the current search and tags, sorted by Id, as indented UTF-8
        /// XML. Each row becomes a HelpItem with one element per non-null column except Answer.
        /// </summary>
        private void exportAsXmlToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (uiSaveXmlFileDialog.ShowDialog(this) != DialogResult.OK) { return; }
            XmlWriterSettings ws = new XmlWriterSettings { Indent = true, Encoding = Encoding.UTF8, NewLineChars = "\r\n" };
            using (XmlWriter wr = XmlWriter.Create(uiSaveXmlFileDialog.FileName, ws))
            {
                List<HelpDataSet.HelpItemsRow> r = helpManager.Search(uiSearch.Text, tags);
                r.Sort(delegate(HelpDataSet.HelpItemsRow a, HelpDataSet.HelpItemsRow b) { return a.Id.CompareTo(b.Id); });
                wr.WriteStartDocument();
                wr.WriteStartElement("HelpItems");
                foreach (HelpDataSet.HelpItemsRow row in r)
                {
                    wr.WriteStartElement("HelpItem");
                    foreach(DataColumn column in row.Table.Columns)
                    {
                         if(row[column] != null && row[column] != DBNull.Value && column.ColumnName != "Answer")
                         {
                            wr.WriteElementString(column.ColumnName, row[column].ToString());
                         }
                    }
                    // The wiki answer is converted to XML and copied in as a node, so it stays
                    // markup rather than escaped text; the converted answer must parse as XML or
                    // this line throws.
                    XPathDocument answerDoc = new XPathDocument(new StringReader(helpManager.WikiToAnswerXml(row.Answer)));
                    wr.WriteNode(answerDoc.CreateNavigator(), false);
                    wr.WriteEndElement();
                }
                wr.WriteEndElement();
                wr.WriteEndDocument();
                wr.Flush();
                wr.Close();
            }
        }
        /// <summary>
        /// Saves the window state, and saves the normal-size bounds even when the window is
        /// maximized or minimized, by taking RestoreBounds in those cases.
        /// </summary>
        private void HelpBrowserForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            Properties.Settings.Default.HelpBrowserWindowState = this.WindowState;
            if (this.WindowState == FormWindowState.Normal)
            {
                Properties.Settings.Default.HelpBrowserBounds = this.Bounds;
            }
            else
            {
                Properties.Settings.Default.HelpBrowserBounds = this.RestoreBounds;
            }
            Properties.Settings.Default.SafeSave();
        }
        /// <summary>
        /// Writes the questions of the current search that are in the current language, one per
        /// line, to Questions.txt on the desktop, replacing the old file, then opens it. The
        /// export-HTML command reads this same file back.
        /// </summary>
        private void exportVisibleQuestionsListToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var rows = helpManager.Search(uiSearch.Text, tags);
            string outputFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Questions.txt");
            using (StreamWriter sw = new StreamWriter(outputFilePath, false, Encoding.UTF8))
            {
                foreach (var row in rows)
                {
                    if (row.Language == helpManager.Language)
                    {
                        sw.WriteLine(row.Question);
                    }
                }

            }
            System.Diagnostics.Process.Start(outputFilePath);
        }
        /// <summary>
        /// Reads Questions.txt from the desktop, looks up each line as a question, alerts and skips
        /// lines with no item, and writes the found items in file order to "Exported Help.html" on
        /// the desktop.
        /// </summary>
        private void printFromQuestionsListToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string inputFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Questions.txt");
            if (!File.Exists(inputFilePath))
            {
                Alert.Show(inputFilePath + Localizer.Str(" not found"), Localizer.Str("Paratext"));
                return;
            }
            List<HelpDataSet.HelpItemsRow> rows = new List<HelpDataSet.HelpItemsRow>();
            foreach (string line in File.ReadAllLines(inputFilePath, Encoding.UTF8))
            {
                var row = helpManager.FindHelpItemByQuestion(line);
                if (row == null)
                {
                    Alert.Show(Localizer.Str("Question not found: ") + line, Localizer.Str("Paratext"));
                    continue;
                }
                rows.Add(row);
            }
            // Build the HTML from the xml
            string html = helpManager.HelpXmlToExportHtml(helpManager.HelpItemsToXml(rows));

            // write the html and open it
            string outputFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "Exported Help.html");
            File.WriteAllText(outputFilePath, html, Encoding.UTF8);
            try
            {
                System.Diagnostics.Process.Start(outputFilePath);
            }
            catch (Exception ex)
            {
                // This happens if there's not a registered app for reading .html files!
                Trace.TraceInformation("Could not open: " + outputFilePath + " Error: " + ex.Message);
                Alert.Show(Localizer.Str("Could not open exported file. Look for exported file on your desktop."), Localizer.Str("Paratext"));
            }
        }
        /// <summary>
        /// Collects creator and modifier names from every row, sorts them, and traces each distinct
        /// name once in sorted order; the dictionary is used only to skip repeats.
        /// </summary>
        private void exportAuthorListToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Author list
            var authorList = new List<string>();
            foreach (HelpDataSet.HelpItemsRow row in helpManager.DataSet.HelpItems.Rows)
            {
                authorList.Add(row.CreatedBy);
                authorList.Add(row.ModifiedBy);
            }
            authorList.Sort();
            var uniqueList = new Dictionary<string, string>();
            foreach (string author in authorList)
            {
                if (!uniqueList.ContainsKey(author)) { uniqueList[author] = author; Trace.TraceInformation(author); }
            }
            Alert.Show(Localizer.Str("Author list traced. See Trace Log"), Localizer.Str("Paratext"));
        }
        /// <summary>
        /// Exports non-deleted rows sorted by Id under an ExternalTranslation root carrying the
        /// current language. Answering OK to the prompt keeps current-language and "en" rows;
        /// Cancel keeps only current-language rows.
        /// </summary>
        private void exportTranslationXMLToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (uiSaveXmlFileDialog.ShowDialog(this) != DialogResult.OK) { return; }
            bool translatedOnly = (Alert.Show(this, Localizer.Str("Include untranslated (English) items?"), Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Warn) == AlertResult.OK);
            XmlWriterSettings ws = new XmlWriterSettings { Indent = true, Encoding = Encoding.UTF8, NewLineChars = "\r\n" };
            using (XmlWriter wr = XmlWriter.Create(uiSaveXmlFileDialog.FileName, ws))
            {
                List<HelpDataSet.HelpItemsRow> r = new List<HelpDataSet.HelpItemsRow>();
                foreach (HelpDataSet.HelpItemsRow row in helpManager.DataSet.HelpItems)
                {
                    if (row.RowState != DataRowState.Deleted) { r.Add(row); }
                }
                r.Sort(delegate(HelpDataSet.HelpItemsRow a, HelpDataSet.HelpItemsRow b) { return a.Id.CompareTo(b.Id); });
                wr.WriteStartDocument();
                wr.WriteStartElement("ExternalTranslation");
                wr.WriteAttributeString("lang", helpManager.Language);
                foreach (HelpDataSet.HelpItemsRow row in r)
                {
                    if (!translatedOnly && row.Language != helpManager.Language) { continue; }
                    if (translatedOnly && row.Language != "en" && row.Language != helpManager.Language) { continue; }
                    wr.WriteStartElement("HelpItem");
                    wr.WriteAttributeString("TransLink", row.TranslationLink);
                    wr.WriteAttributeString("Tags", row.Tags);
                    wr.WriteElementString("Question", row.Question);
                    wr.WriteElementString("Answer", row.Answer);
                    wr.WriteElementString("Keywords", row.Keywords);
                    wr.WriteEndElement();
                }
                wr.WriteEndElement();
                wr.WriteEndDocument();
                wr.Flush();
                wr.Close();
            }
        }
        /// <summary>
        /// Imports an ExternalTranslation file after checking the root name and asking for two
        /// confirmations, one when the file's language differs. A missing lang attribute reads as
        /// "unknown", which always triggers the mismatch prompt.
        /// </summary>
        private void importTranslationXMLToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (uiOpenXmlFileDialog.ShowDialog(this) != DialogResult.OK) { return; }
            // Use an XmlDocument to avoid having to pass three DataTables to the XmlDataReadDocument for the three model-less HelpItem elements.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(uiOpenXmlFileDialog.FileName);
            if (xmlDoc.DocumentElement.Name != "ExternalTranslation")
            {
                Alert.Show(this, Localizer.Str("Invalid External Translation File"), Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Error);
                return;
            }
            XmlNode n = xmlDoc.DocumentElement.Attributes.GetNamedItem("lang");
            string lang = (n == null) ? "unknown" : n.Value;
            if (lang != helpManager.Language)
            {
                string warnMsg = string.Format(Localizer.Str("Language from file ({0}) does not match UI language ({1}).\r\n\r\nAre you sure you want to import this file?"), ParatextLocalizer.LanguageIdToFullName(lang), ParatextLocalizer.LanguageIdToFullName(helpManager.Language));
                if (Alert.Show(this, warnMsg, Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Error) != AlertResult.OK) { return; }
            }
            string dupMsg = string.Format(Localizer.Str("This will overwrite any matching help topics for the current UI language ({0})!! Continue?"), ParatextLocalizer.LanguageIdToFullName(helpManager.Language));
            if (Alert.Show(this, dupMsg, Localizer.Str("Paratext"), AlertButtons.OKCancel, AlertLevel.Error) != AlertResult.OK) { return; }
            // Each item is matched by TransLink in the current language and overwritten, or
            // created with that link and the file's tags; new rows are attached only while still
            // detached, and everything is saved once after the loop.
            foreach (XPathNavigator item in xmlDoc.CreateNavigator().Select("/ExternalTranslation/HelpItem"))
            {
                string link = item.SelectSingleNode("@TransLink").Value;
                HelpDataSet.HelpItemsRow row = helpManager.FindHelpItemByLink(link, helpManager.Language);
                if (row == null)
                {
                    row = helpManager.CreateHelpItem();
                    row.TranslationLink = link;
                    row.Tags = item.SelectSingleNode("@Tags").Value;
                }
                row.Question = item.SelectSingleNode("Question").Value;
                row.Answer = item.SelectSingleNode("Answer").Value;
                row.Keywords = item.SelectSingleNode("Keywords").Value;
                if (row.RowState == DataRowState.Detached) { row.Table.Rows.Add(row); }
            }
            helpManager.Save();
            Alert.Show(this, Localizer.Str("Import successful. "), Localizer.Str("Paratext"));
        }
        /// <summary>
        /// Reads a help file in DiffGram form and writes a side-by-side HTML diff (file on the
        /// left, current data on the right) to a randomly named file on the desktop, then opens it.
        /// </summary>
        private void compareToHelpFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (uiOpenXmlFileDialog.ShowDialog(this) != DialogResult.OK) { return; }
            HelpDataSet ds2 = new HelpDataSet();
            ds2.ReadXml(uiOpenXmlFileDialog.FileName, XmlReadMode.DiffGram);
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(@"
<html>
    <head>
		<title></title>
		<style type=""text/css"">
        <!-- 
        .diffadd { background:lightgreen; font-weight: bold; text-decoration: none; color: Black; }
        .diffremove { background:pink; text-decoration: none; color: Black; }

        table {
	        border-collapse: collapse; 
        }

        td { 
	        border: 1px solid #000000; 
            vertical-align:top;
        }
        -->
        </style>
	</head>
	<body>
    <table>
<tr><th>Selected</th><th>Current</th></tr>");
            // First pass: current-language items of the current data that are missing from the
            // file or differ in question or answer.
            foreach (HelpDataSet.HelpItemsRow startRow in helpManager.DataSet.HelpItems.Rows)
            {
                if (startRow.Language != helpManager.Language) { continue; }
                HelpDataSet.HelpItemsRow diffRow = ds2.HelpItems.FindById(startRow.Id);
                if (diffRow == null)
                {
                    // When no row with the same Id exists, the row is matched by question and
                    // language, with single quotes doubled for the filter syntax, e.g. it's
                    // becomes it''s.
                    DataRow[] diffRows = ds2.HelpItems.Select(string.Format("Question='{0}' AND Language='{1}'", startRow.Question.Replace("'", "''"), startRow.Language.Replace("'", "''")), "", DataViewRowState.CurrentRows);
                    if (diffRows.Length > 0) { diffRow = (HelpDataSet.HelpItemsRow)diffRows[0]; }
                }
                if (diffRow != null && diffRow.Question == startRow.Question && diffRow.Answer == startRow.Answer) { continue; }
                EmitRow(sb, startRow, diffRow);
            }
            // Second pass: only file items with no counterpart in the current data, by Id or by
            // question, are emitted, with an empty right-hand side.
            foreach (HelpDataSet.HelpItemsRow diffRow in ds2.HelpItems.Rows)
            {
                if (diffRow.Language != helpManager.Language) { continue; }
                HelpDataSet.HelpItemsRow startRow = helpManager.DataSet.HelpItems.FindById(diffRow.Id);
                if (startRow == null)
                {
                    DataRow[] diffRows = helpManager.DataSet.HelpItems.Select(string.Format("Question='{0}' AND Language='{1}'", diffRow.Question.Replace("'", "''"), diffRow.Language.Replace("'", "''")), "", DataViewRowState.CurrentRows);
                    if (diffRows.Length > 0) { startRow = (HelpDataSet.HelpItemsRow)diffRows[0]; }
                }
                if (startRow != null) { continue; }
                EmitRow(sb, startRow, diffRow);
            }
            sb.AppendLine(@"</table>
    </body>
</html>");
            string outputFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), Path.GetRandomFileName() + ".html");
            File.WriteAllText(outputFilePath, sb.ToString());
            System.Diagnostics.Process.Start(outputFilePath);
        }
        /// <summary>
        /// Emits two table rows, the question diff as headings and then the answer diff; a null row
        /// counts as empty text, so added or removed items show entirely highlighted.
        /// </summary>
        private static void EmitRow(StringBuilder sb, HelpDataSet.HelpItemsRow newRow, HelpDataSet.HelpItemsRow oldRow)
        {
            var diff = new StringHtmlDiff();
            string oldHtml, newHtml;
            diff.Diff(oldRow == null ? "" : oldRow.Question, newRow == null ? "" : newRow.Question, out oldHtml, out newHtml);
            sb.AppendFormat("<tr><td><h2>{0}</h2></td><td><h2>{1}</h2></td></tr>", oldHtml, newHtml);
            diff.Diff(oldRow == null ? "" : oldRow.Answer, newRow == null ? "" : newRow.Answer, out oldHtml, out newHtml);
            sb.AppendFormat("<tr><td>{0}</td><td>{1}</td></tr>", oldHtml, newHtml);
        }
        /// <summary>
        /// Each step adds 0.05 to the saved zoom and reloads the page, so the complete-state
        /// handler applies the new value.
        /// </summary>
        private void ZoomLarger()
        {
            Properties.Settings.Default.Zoom += 0.05;
            Properties.Settings.Default.SafeSave();
            PerformSearch(false);
        }
        private void ZoomSmaller()
        {
            // Shrinking stops once the zoom is not above 0.30, e.g. 0.35 becomes 0.30 and further
            // presses do nothing.
            if (Properties.Settings.Default.Zoom > 0.30)
            {
                Properties.Settings.Default.Zoom -= 0.05;
                Properties.Settings.Default.SafeSave();
                PerformSearch(false);
            }
        }
        private void ZoomActual()
        {
            Properties.Settings.Default.Zoom = 1.0;
            Properties.Settings.Default.SafeSave();
            PerformSearch(false);
        }
        /// <summary>
        /// Hands key presses to FormZoomer, which chooses among the larger, smaller and actual-size
        /// callbacks.
        /// </summary>
        private void HelpBrowserForm_KeyDown(object sender, KeyEventArgs e)
        {
            FormZoomer.KeyDown(e, ZoomLarger, ZoomSmaller, ZoomActual);
        }
    }
}
