/*
 * Keeps one main frame's navigation toolbar (scroll group button, back and forward history
 * buttons, project combo box and verse control) in step with whichever docked Paratext window of
 * that frame is active. The shared window collection, the write-lock manager and the project
 * collection raise events; the handlers filter them to windows whose ParentWindow is this helper's
 * provider, cache the chosen window weakly in ActiveWindow, and refresh the controls through
 * UpdateToolbar, UpdateButtons, UpdateBooksInVerseControl and UpdateTextListControl. Going the
 * other way, user actions on the controls change the active window's reference, scroll group or
 * project, or move through the per-group history stacks. Dispose detaches the handlers it
 * subscribed on shared objects.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

using NetLoc;

using Paratext.Base.Keyboarding;
using Paratext.Base.Themes;

using Paratext.Data;
using Paratext.Data.Themes;

using Paratext.SubsystemInterfaces;

using SIL.Scripture;
using SIL.Windows.Forms.Scripture;

using PtxUtils;
using PtxUtils.Progress;
using PtxUtils.UI;

using WeifenLuo.WinFormsUI.Docking;

namespace Paratext.Base.ParatextWindows
{
    /// <summary>
    /// Several helpers can listen to the same shared window collection, so Dispose must be called
    /// to detach this one from those shared events.
    /// </summary>
    public sealed class WindowManagerHelper : IDisposable
    {
        #region Member variables

        private readonly ToolStripSplitButton scrollGroupButton;
        private readonly IActiveWindowProvider activeWindowProvider;
        private readonly ToolStripSplitButton backButton;
        private readonly ToolStripSplitButton forwardButton;
        private readonly ToolStripComboBox projectComboBox;
        /// <summary>
        /// Wraps the project combo box and calls projectComboBox_ChangeText when the selection
        /// changes; it is assigned last in the constructor and can still be null before then.
        /// </summary>
        private readonly ToolStripComboBoxHelper currentTextComboHelper;
        private readonly VerseControl verseControl;
        /// <summary>
        /// Window collection shared across frames, which is why most handlers check a window's
        /// ParentWindow before acting on it.
        /// </summary>
        private readonly WindowCollectionBase windows;
        /// <summary>
        /// Held weakly so the helper does not keep a closed window alive; the ActiveWindow getter
        /// also treats a disposed or foreign target as no window.
        /// </summary>
        private WeakReference<ParatextWindow> activeWindow;
        /// <summary>
        /// Set by Dispose so callbacks already queued to the UI thread can return without touching
        /// the controls.
        /// </summary>
        private bool isDisposed;
        #endregion Member variables


        #region Constructor and Destructor

        /// <summary>
        /// Every navigation control starts disabled, and is only enabled once UpdateToolbar sees a
        /// docked window that belongs to this provider.
        /// </summary>
        public WindowManagerHelper(IActiveWindowProvider activeWindowProvider, ToolStripSplitButton scrollGroupButton,
            ToolStripSplitButton backButton, ToolStripSplitButton forwardButton, ToolStripComboBox projectComboBox,
            ToolStripVerseControl uiVerseControlHost)
        {
            this.activeWindowProvider = activeWindowProvider;
            this.scrollGroupButton = scrollGroupButton;
            this.backButton = backButton;
            this.forwardButton = forwardButton;
            this.projectComboBox = projectComboBox;

            // The verse control comes from the provider, while the tooltips and context menu
            // labels further down are set through uiVerseControlHost.
            verseControl = activeWindowProvider.VerseControl;

            // Taken from the main window, so all frames share this collection and its history
            // stacks.
            windows = ParatextBase.MainWindow.BaseWindows;

            // Set up the scroll group button
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("Group A"), ScrollGroup.A));
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("Group B"), ScrollGroup.B));
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("Group C"), ScrollGroup.C));
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("Group D"), ScrollGroup.D));
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("Group E"), ScrollGroup.E));
            scrollGroupButton.DropDownItems.Add(
                CreateScrollGroupItem(Localizer.Str("None"), ScrollGroup.None));

            scrollGroupButton.ButtonClick += ScrollGroupButton_ButtonClick;
            scrollGroupButton.DropDownItemClicked += ScrollGroupButton_DropDownItemClicked;
            scrollGroupButton.Enabled = false;

            // Back and Forward buttons
            backButton.DropDownOpening += BackButton_DropDownOpening;
            backButton.DropDownItemClicked += BackButton_DropDownItemClicked;
            backButton.ButtonClick += BackButton_ButtonClick;
            backButton.Enabled = false;

            forwardButton.DropDownOpening += ForwardButton_DropDownOpening;
            forwardButton.DropDownItemClicked += ForwardButton_DropDownItemClicked;
            forwardButton.ButtonClick += ForwardButton_ButtonClick;
            forwardButton.Enabled = false;

            projectComboBox.DropDown += UpdateCurrentProjectDropdownWidth;

            // Verse Control setup
            verseControl.TextBoxGotFocus += (s, e) => KeyboardHelper.ActivateDefaultKeyboard();
            // Book names in the verse control come from CanonX, and books the project lacks are
            // hidden.
            verseControl.GetLocalizedBookName = CanonX.BookIdToName;
            verseControl.ShowEmptyBooks = false;
            verseControl.VerseRefChanged += VerseControl_VerseRefChanged;
            verseControl.Enabled = false;
            verseControl.RightToLeft = Localizer.RightToLeft ? RightToLeft.Yes : RightToLeft.No;
            // Fills the combo box before currentTextComboHelper exists; this is fine only while
            // nothing is selected and there is no active window, because then no selection is
            // restored through the helper.
            UpdateTextListControl(null);

            // This needs to be last so that the project combo-box contents are finished before the callback mutates them
            currentTextComboHelper = new ToolStripComboBoxHelper(projectComboBox, projectComboBox_ChangeText);

            // Listen for project data scope changes
            WriteLockManager.Default.AddChangeListener(ChangeListener, true, new WriteScope());

            // Listen for changes in Scripture Book selection for other ProjectPane to be kept in sync
            ScrTextCollection.ScrTextBooksPresentChangedEvent += ScrTextCollection_ScrTextBooksPresentChangedEvent;

            // Windows events
            windows.ContentDockedStateChanged += Windows_ContentDockedStateChanged;
            windows.ReferenceHistoryChanged += Windows_ReferenceHistoryChanged;
            windows.PriorityActiveContentChanged += Windows_PriorityActiveContentChanged;
            uiVerseControlHost.VerseControl.ToolTipVerseSelector =
                Localizer.Str("Previous verse (Ctrl+↑)\r\nNext verse (Ctrl+↓)");
            uiVerseControlHost.VerseControl.ToolTipChapterSelector =
                Localizer.Str("Previous chapter (Ctrl+F8)\r\nNext chapter (F8)");
            uiVerseControlHost.VerseControl.ToolTipBookSelector =
                Localizer.Str("Select book (Ctrl+B)\r\nPrevious book (Ctrl+F9)\r\nNext book (F9)\r\nCopy reference (Ctrl+C)\r\nPaste reference (Ctrl+V)");
            uiVerseControlHost.VerseControl.SetContextMenuLabels(Localizer.Str("Copy"), Localizer.Str("Paste"));

            // In right-to-left layouts the back and forward tooltips name mirrored arrow keys, and
            // the left and right margins of the project box and the verse control host are swapped
            // so the spacing mirrors too.
            if (Localizer.RightToLeft)
            {
                forwardButton.ToolTipText = Localizer.Str("Go forward one reference (Alt+Left)");
                backButton.ToolTipText = Localizer.Str("Go back one reference (Alt+Right)");
                var margin = projectComboBox.Margin;
                projectComboBox.Margin = new Padding(margin.Right, margin.Top, margin.Left, margin.Bottom);
                margin = uiVerseControlHost.Margin;
                uiVerseControlHost.Margin = new Padding(margin.Right, margin.Top, margin.Left, margin.Bottom);
            }
        }

        #endregion Constructor and Destructor

        #region Properties, Indexers and Delegate Properties

        public ParatextWindow ActiveWindow
        {
            get {
                if (activeWindow == null)
                    return null;
                // Yields null when the target has been collected or disposed.
                var result = activeWindow.TryGetTarget(out var w) && !w.IsDisposed ? w : null;
                if (result == null || result.ParentWindow == activeWindowProvider)
                    return result;

                // A cached window that now belongs to another provider is dropped, and this helper
                // stops following its reference.
                result.ReferenceChanged -= ActiveWindow_ReferenceChanged;
                activeWindow = null;
                return null;
            }
            private set
            {
                // Reads through the getter, so a stale or foreign cached window counts as null and
                // is not unhooked a second time.
                var prevValue = ActiveWindow;
                if (prevValue == value)
                    return;

                if (prevValue != null) {
                    prevValue.ReferenceChanged -= ActiveWindow_ReferenceChanged;
                    prevValue.ScrollingGroupChanged -= ActiveWindow_ScrollingGroupChanged;
                }
                // Handlers move from the old window to the new one, so only one window at a time
                // drives the verse control and the scroll group button.
                activeWindow = new WeakReference<ParatextWindow>(value);

                value.ReferenceChanged += ActiveWindow_ReferenceChanged;
                value.ScrollingGroupChanged += ActiveWindow_ScrollingGroupChanged;

                scrollGroupButton.Text = value.ScrollingGroup != ScrollGroup.None ? $"{value.ScrollingGroup}" : "Ø";

                // UpdateToolbar sets Project and the enabled states; the list is then rebuilt with
                // the new window's text as the preferred selection.
                UpdateToolbar(value);
                UpdateBooksInVerseControl();
                UpdateTextListControl(activeWindow.Target()?.ScriptureText);

                // A default reference leaves the verse control on its last reference.
                if (!value.Reference.IsDefault)
                    verseControl.VerseRef = value.Reference;
            }
        }

        public Enum<ScrollGroup> ActiveScrollingGroup => ActiveWindow?.ScrollingGroup ?? ScrollGroup.None;

        public ScrText Project
        {
            get
            {
                // Off the UI thread the combo box is not read, and null is returned.
                if (!ProgressUtils.OnMainUiThread)
                    return null;
                var projIx = projectComboBox.SelectedIndex;
                return projIx == -1 ? null : projectComboBox.Items[projIx] as ScrText;
            }
            set
            {
                if (value == projectComboBox.SelectedItem)
                    return;

                // With no docked pane of this provider, or a null project, the selection is
                // cleared through the helper instead.
                if (!HaveActivePanes || value == null)
                {
                    if (currentTextComboHelper != null)
                        currentTextComboHelper.SelectedIndex = -1;
                    return;
                }

                // Finds the item by reference equality; when the project is absent from the list,
                // the index ends up equal to Count and the selection is cleared.
                var i = 0;
                for (; i < projectComboBox.Items.Count; i++)
                {
                    if (projectComboBox.Items[i] == value)
                        break;
                }
                if (i >= projectComboBox.Items.Count)
                    currentTextComboHelper.SelectedIndex = -1;
                else
                    currentTextComboHelper.SelectedIndex = i;

                // If the project changes, then the Select Book controls needs to be updated.
                UpdateBooksInVerseControl();
            }
        }

        /// <summary>
        /// First window of this provider that is docked and not auto-hidden on the right edge; null
        /// when there is none.
        /// </summary>
        private ParatextWindow FirstActiveWindow => windows.ParatextWindows.FirstOrDefault(
            pw => pw.ParentWindow == activeWindowProvider && IsDockedWindow(pw) && pw.DockState != DockState.DockRightAutoHide
        );

        private bool HaveActivePanes => FirstActiveWindow != null;
        #endregion Properties, Indexers and Delegate Properties

        #region Methods

        public void Dispose()
        {
            // Set first so UI callbacks queued by ChangeListener stop working once disposal has
            // begun.
            isDisposed = true;
            // Windows events
            windows.ReferenceHistoryChanged -= Windows_ReferenceHistoryChanged;
            windows.PriorityActiveContentChanged -= Windows_PriorityActiveContentChanged;
            windows.ContentDockedStateChanged -= Windows_ContentDockedStateChanged;
            ScrTextCollection.ScrTextBooksPresentChangedEvent -= ScrTextCollection_ScrTextBooksPresentChangedEvent;
            WriteLockManager.Default.RemoveChangeListener(ChangeListener);
        }

        public void UpdateBooksInVerseControl()
        {
            // With no active window or text, every canonical book is offered.
            verseControl.BooksPresentSet = GetBooksPresentForVerseControl(ActiveWindow?.ScriptureText);
        }

        public void ReferenceHistoryBackward()
        {
            // Uses the provider's active window, not the cached one, and moves through the history
            // of that window's scroll group.
            if (activeWindowProvider.ActiveWindow != null)
                windows.GoBackwards(activeWindowProvider.ActiveWindow.ScrollingGroup);
        }

        public void ReferenceHistoryForward()
        {
            if (activeWindowProvider.ActiveWindow != null)
                windows.GoForwards(activeWindowProvider.ActiveWindow.ScrollingGroup);
        }

        public void UpdateTextListControl(ScrText selectedScrText = null)
        {
            // Remembers the current choice before the list is cleared, so it can be reselected
            // afterwards.
            var activeScrText =
                selectedScrText ??
                (projectComboBox.SelectedIndex >= 0 ? (ScrText) projectComboBox.Items[projectComboBox.SelectedIndex] : null);

            projectComboBox.BeginUpdate();
            projectComboBox.Items.Clear();
            var activeWindow = ActiveWindow;
            // Takes the active window's own project list when it has one, otherwise every
            // accessible editable text that is not a secondary text.
            var scrTexts =
                activeWindow?.ProjectsToShowInProjectList ??
                ScrTextCollection.ScrTexts(IncludeProjects.AccessibleEditable).Where(scr => !scr.IsSecondaryText);

            var anyAdded = false;
            foreach (var t in scrTexts)
            {
                projectComboBox.Items.Add(t);
                anyAdded = true;
            }
            // With an empty list, the active window's own text is still shown, but the box stays
            // disabled because anyAdded remains false.
            if (!anyAdded)
            {
                var defaultScrText = activeWindow?.ScriptureText;
                if (defaultScrText != null)
                    projectComboBox.Items.Add(defaultScrText);
            }

            // Enabled if any available scripture texts to choose from
            projectComboBox.Enabled = anyAdded;
            projectComboBox.EndUpdate();

            // IndexOf gives -1 when the remembered text is no longer listed, which clears the
            // selection.
            if (activeScrText != null)
                currentTextComboHelper.SelectedIndex = projectComboBox.Items.IndexOf(activeScrText);
        }
        #endregion Methods

        #region Events

        #region WriteLock Events

        // If the consolidated list of modified data within our associated window changes, update verse selector
        private void ChangeListener(WriteLock writeLock, WriteScope writeScope)
        {
            // The work is deferred to the UI thread, so it can run after Dispose; the isDisposed
            // check covers that case.
            ProgressUtils.InvokeLaterOnUIThread(() =>
            {
                if (isDisposed)
                    return;
                var activeScrText = ActiveWindow?.ScriptureText;
                // The book list is refreshed only when the write touched the active text's project
                // data.
                if (activeScrText != null && writeScope.Contains(WriteScope.ProjectData(activeScrText)))
                    UpdateBooksInVerseControl();

                // If the list of texts has been reconfigured, update it
                if (writeScope.ContainsEntireProject())
                    UpdateTextListControl();
            });
        }

        private void ScrTextCollection_ScrTextBooksPresentChangedEvent(object sender, ScrTextBooksPresentChangedEventArgs e)
        {
            ProgressUtils.InvokeLaterOnUIThread(UpdateBooksInVerseControl);
        }

        #endregion WriteLock Events

        #region Windows Events

        private void Windows_ContentDockedStateChanged(ParatextWindow ptWindow)
        {
            // A window of another provider changed (or none was given): this frame only reacts if
            // it has no panes left, or if that window was the one cached here.
            if (ptWindow?.ParentWindow != activeWindowProvider)
            {
                if (!HaveActivePanes)
                {
                    Project = null;
                    UpdateToolbar(null);
                    return;
                }
                // The cached window moved to another provider, so the toolbar switches to the
                // first remaining pane; HaveActivePanes has just ensured it is not null.
                if (
                    activeWindow != null &&
                    activeWindow.TryGetTarget(out var w) &&
                    w == ptWindow
                )
                {
                    var win = FirstActiveWindow;
                    Project = win.ScriptureText;
                    UpdateToolbar(win);
                }
                return;
            }

            // The first docked window of this provider becomes active when none is tracked yet.
            if (ActiveWindow == null && IsDockedWindow(ptWindow))
            {
                ActiveWindow = ptWindow;
                return;
            }

            // Otherwise the toolbar follows the changed window if it is docked, or is cleared when
            // no pane of this provider remains.
            if (ptWindow != null && IsDockedWindow(ptWindow))
                UpdateToolbar(ptWindow);
            else if (!HaveActivePanes)
            {
                Project = null;
                UpdateToolbar(null);
            }
        }

        private void Windows_ReferenceHistoryChanged()
        {
            UpdateButtons();
        }

        private void Windows_PriorityActiveContentChanged(ParatextWindow newWindow, ParatextWindow prevWindow)
        {
            // Focus changes in other frames' windows are ignored, so each helper tracks only its
            // own frame.
            if (newWindow.ParentWindow != activeWindowProvider)
                return;
            ActiveWindow = newWindow;
        }

        #endregion Windows Events

        #region ActiveWindow Events

        private void ActiveWindow_ReferenceChanged(object sender, EventArgs e)
        {
            var ptWindow = (ParatextWindow) sender;

            // Update verse selector according to ActiveWindow's Reference
            if (ActiveWindow != ptWindow)
                return;
            if (!ptWindow.Reference.IsDefault)
                verseControl.VerseRef = ptWindow.Reference;
        }

        #endregion ActiveWindow Events

        #region VerseControl Events

        // Updates the current verse control when the verse is changed
        private void VerseControl_VerseRefChanged(object sender, PropertyChangedEventArgs e)
        {
            var activeWindow = ActiveWindow;
            if (activeWindow != null)
            {
                // Change the active paratext window's reference without adding it to history.
                ParatextBase.MainWindow.VerseUpdateInProgress = true;
                try {
                    activeWindow.Reference = verseControl.VerseRef.ToVerseRef();
                } finally {
                    // The finally block resets the flag even when setting the reference throws, so
                    // it cannot stay set.
                    ParatextBase.MainWindow.VerseUpdateInProgress = false;
                }
            }
        }

        #endregion VerseControl Events

        #region Scroll Groups Events

        private void SetScrollGroupButtonSelection(Enum<ScrollGroup> newScrollGroup)
        {
            // Shows the group's name, for example "A", or "Ø" for ScrollGroup.None.
            scrollGroupButton.Text = newScrollGroup != ScrollGroup.None ? $"{newScrollGroup}" : "Ø";
        }

        private void ActiveWindow_ScrollingGroupChanged(ParatextWindow sender, Enum<ScrollGroup> newScrollGroup)
        {
            // Acts only for the cached window, and only while the provider reports an active
            // window.
            if (ActiveWindow != sender)
                return;
            if (activeWindowProvider.ActiveWindow == null)
                return;
            // The current reference is recorded in the new group's history before captions and the
            // back and forward buttons are refreshed.
            windows.AddVerseRefToHistory(activeWindowProvider.ActiveWindow.Reference, newScrollGroup);
            windows.RefreshAllWindowCaptions();
            UpdateButtons();
        }

        #endregion Scroll Groups Events

        #region Scroll Group Button Events

        private void ScrollGroupButton_ButtonClick(object sender, EventArgs e)
        {
            // Clicking the main part of the split button opens the same drop-down as the arrow.
            scrollGroupButton.ShowDropDown();
        }

        private void ScrollGroupButton_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            // The Tag holds the scroll group set by CreateScrollGroupItem.
            var scrollGroup = (Enum<ScrollGroup>) e.ClickedItem.Tag;
            if (activeWindowProvider.ActiveWindow == null)
                return;
            activeWindowProvider.ActiveWindow.ScrollingGroup = scrollGroup;
        }
        #endregion Scroll Group Button Events

        #region Back Button Events

        private void BackButton_DropDownOpening(object sender, EventArgs e)
        {
            if (activeWindowProvider.ActiveWindow == null)
                return;
            // Rebuilt each time it opens. Index 0 is skipped because the top of the back stack is
            // the current reference, and each item's Tag is its stack index.
            backButton.DropDownItems.Clear();
            var backButtonStack = windows.BackButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            for (var i = 1; i < backButtonStack.Count; i++)
            {
                ToolStripItem item = new ToolStripMenuItem(backButtonStack[i].ToLocalizedString());
                item.Tag = i;
                backButton.DropDownItems.Add(item);
            }
        }

        private void BackButton_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            if (activeWindowProvider.ActiveWindow == null)
                return;
            // Example: back stack [C, B, A] and A (index 2) clicked; [C, B] goes to the front of
            // the forward stack and is reversed to [B, C], the back stack becomes [A], and A is
            // shown.
            var index = (int)e.ClickedItem.Tag;
            var backButtonStack = windows.BackButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            if (index < 0 || index >= backButtonStack.Count)
                return;
            var forwardButtonStack = windows.ForwardButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            forwardButtonStack.InsertRange(0, backButtonStack.GetRange(0, index));
            forwardButtonStack.Reverse(0, index);
            var reference = backButtonStack[index];
            backButtonStack.RemoveRange(0, index);
            windows.GotoReference(reference);
            UpdateButtons();
        }

        private void BackButton_ButtonClick(object sender, EventArgs e)
        {
            ReferenceHistoryBackward();
        }
        #endregion Back Button Events

        #region Forward Button Events

        private void ForwardButton_DropDownOpening(object sender, EventArgs e)
        {
            if (activeWindowProvider.ActiveWindow == null)
                return;
            // Every forward entry lies ahead of the current reference, so the list starts at index
            // 0; Tag is the stack index.
            forwardButton.DropDownItems.Clear();
            var forwardButtonStack = windows.ForwardButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            for (var i = 0; i < forwardButtonStack.Count; i++)
            {
                ToolStripItem item = new ToolStripMenuItem(forwardButtonStack[i].ToLocalizedString());
                item.Tag = i;
                forwardButton.DropDownItems.Add(item);
            }
        }

        private void ForwardButton_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            if (activeWindowProvider.ActiveWindow == null)
                return;
            // Example: forward [D, E, F] and back [C], with E (index 1) clicked; [D, E] goes to
            // the front of the back stack and is reversed, giving [E, D, C], the forward stack
            // becomes [F], and E is shown as the new top.
            var index = (int)e.ClickedItem.Tag;
            var forwardButtonStack = windows.ForwardButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            if (index < 0 || index >= forwardButtonStack.Count)
                return;
            var backButtonStack = windows.BackButtonStack(activeWindowProvider.ActiveWindow.ScrollingGroup);
            backButtonStack.InsertRange(0, forwardButtonStack.GetRange(0, index + 1));
            backButtonStack.Reverse(0, index + 1);
            var reference = forwardButtonStack[index];
            forwardButtonStack.RemoveRange(0, index + 1);
            windows.GotoReference(reference);
            UpdateButtons();
        }

        private void ForwardButton_ButtonClick(object sender, EventArgs e)
        {
            ReferenceHistoryForward();
        }

        #endregion Forward Button Events

        private void projectComboBox_ChangeText(object sender, EventArgs e)
        {
            // Called through currentTextComboHelper; a cleared selection does nothing.
            if (Project == null)
                return;
            var activeWindow = ActiveWindow;
            // If no windows open open a new window
            if (activeWindow == null || !activeWindow.ProjectsToShowInProjectList.Any())
                windows.OpenNewWindow(Project);
            else
            {
                activeWindow.ChangeProject(Project);

                if (activeWindow.ScriptureText != null)
                    UpdateBooksInVerseControl();
            }
        }
        #endregion Events

        #region Helpers

        private bool IsDockedWindow(ParatextWindow ptWindow)
        {
            // Floating and auto-hidden windows count as docked; only Hidden and Unknown do not.
            return ptWindow.DockState != DockState.Hidden && ptWindow.DockState != DockState.Unknown;
        }

        private static ToolStripMenuItem CreateScrollGroupItem(string label, Enum<ScrollGroup> scrollGroup)
        {
            // The Name comes from the group, for example groupAToolStripMenuItem, and the Tag
            // carries the group for the click handler.
            var newItem = new ToolStripMenuItem(label)
            {
                Name = $"group{scrollGroup}ToolStripMenuItem",
                Tag = scrollGroup,
                ForeColor = Theme.Current.GetColor("text_normal")
            };
            return newItem;
        }

        // Get the BooksPresent set to use in the VerseControl.
        private static SIL.Scripture.BookSet GetBooksPresentForVerseControl(ScrText scrText)
        {
            if (scrText == null)
                return Canon.AllBooks;
            // We want the VerseControl's combo boxes to be in order and not filtered
            return new BookSet(scrText.BooksPresentForVerseControl);
        }

        private void UpdateToolbar(ParatextWindow ptWindow)
        {
            // True only for a docked window of this provider; any other window disables the scroll
            // group button and the verse control.
            var win = ptWindow != null && ptWindow.ParentWindow == activeWindowProvider && IsDockedWindow(ptWindow);
            var haveActivePanes = HaveActivePanes;
            if (win)
            {
                // The scroll group button also needs the window to allow choosing a group; both
                // controls need its navigation toolbar to be enabled.
                scrollGroupButton.Enabled = haveActivePanes && ptWindow.ScrollingGroupUserSelectable && ptWindow.NavToolbarEnabled;
                verseControl.Enabled = haveActivePanes && ptWindow.NavToolbarEnabled;
                Project = haveActivePanes ? ptWindow.ScriptureText : null;
            }
            else
            {
                scrollGroupButton.Enabled = verseControl.Enabled = false;
                // A foreign or undocked window clears the project only when no pane of this
                // provider is left.
                if (!haveActivePanes)
                    Project = null;
            }

            // Passing null makes UpdateButtons fall back to the provider's active window.
            UpdateButtons(win ? ptWindow : null);
        }

        private void UpdateButtons(ParatextWindow ptWindow = null)
        {
            // With no window at all, the group is None and both history buttons are disabled.
            ptWindow = ptWindow ?? activeWindowProvider.ActiveWindow;
            // Set the state of the buttons
            var scrollingGroup = ptWindow?.ScrollingGroup ?? ScrollGroup.None;
            SetScrollGroupButtonSelection(scrollingGroup);
            // Forward needs one entry ahead; back needs more than one entry, because index 0 of
            // the back stack is the current reference. For example, a back stack of count 1 leaves
            // Back disabled.
            forwardButton.Enabled = scrollingGroup != ScrollGroup.None && ptWindow?.NavToolbarEnabled == true && windows.ForwardButtonStack(scrollingGroup).Count > 0;
            backButton.Enabled = scrollingGroup != ScrollGroup.None && ptWindow?.NavToolbarEnabled == true && windows.BackButtonStack(scrollingGroup).Count > 1;
        }

        private void UpdateCurrentProjectDropdownWidth(object o, EventArgs e)
        {
            // This code fixes the 1st item in the dropdown from being cut off.
            // Since this is a ToolStripComboBox and this could be in the toolbar or part of the overflow menu we need to find our parent versus assuming it is in the projectToolStrip.
            var parentStrip = projectComboBox.GetCurrentParent();

            // Get the left-edge of the combo box.
            var leftEdge = parentStrip.RectangleToScreen(projectComboBox.Bounds).Left;
            // Requires the provider to be a Control; this takes the right edge of the screen
            // showing it.
            var maxRightEdge = Screen.FromControl((Control)activeWindowProvider).Bounds.Right;
            const int minWidth = 400;

            // Example: left edge 1700 and screen right 1920. 1700 + 400 exceeds 1920, so the width
            // becomes 1920 - 1700 - Margin.Right, which is 218 with a right margin of 2; otherwise
            // the width is 400.
            if (leftEdge + minWidth > maxRightEdge)
                projectComboBox.DropDownWidth = maxRightEdge - leftEdge - projectComboBox.Margin.Right;
            else
                projectComboBox.DropDownWidth = minWidth;
        }
        #endregion Helpers
    }
}
