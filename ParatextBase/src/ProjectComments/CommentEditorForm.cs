/*
 * Runs a dialog for viewing and editing one note thread: the thread is rendered as HTML into an
 * embedded HTML editor, and the user types into an editable entry area inside that page while
 * toolbar controls change the tag, language, bold and italic, target projects, sharing and
 * assignee. The constructor wires up the editor and its edit handlers, fills the combos, loads
 * saved settings from CommentEditorFormMemento and then calls DisplayThread, which rebuilds the
 * whole page from the thread plus any in-progress ThreadEditState. DialogState reads the controls
 * and editor back into a fresh ThreadEditState. OK, Resolve, tag changes, project switches, link
 * actions and language reloads pass that state along, so typed text survives each rebuild.
 * UpdateState recomputes button enablement after most changes, a 500 ms timer groups typing into
 * undo snapshots, and remembered choices are written back to the settings only when OK saves
 * successfully.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Adaptor;
using NetLoc;
using Paratext.Base.CommonForms;
using Paratext.Base.Keyboarding;
using Paratext.Data.ProjectComments.TagIcons;
using Paratext.Base.Properties;
using Paratext.Base.ScriptureEditor;
using Paratext.Base.ScriptureEditor.EditHandlers;
using Paratext.Base.SharedSettings;
using Paratext.Base.Themes;
using Paratext.Base.UsfmDiff;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectComments.Filters;
using Paratext.Data.Themes;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ProjectComments;
using Paratext.InternalShared.ScriptureEditor;
using Paratext.SubsystemInterfaces;
using static Paratext.Base.ParatextBase;
using PtxUtils;
using PtxUtils.Extensions;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using SIL.Keyboarding;
using SIL.Scripture;
using Paratext.InternalShared;
using quavitra;
using quavitra.Extensions;

namespace Paratext.Base.ProjectComments
{
	public partial class CommentEditorForm : ParatextSnappingForm, DialogRestorerInstance, ISelectionRestorable,
		IHTMLEditDesigner
	{

		#region Class Global variables
		/// <summary>
		/// Checkable split button that shows or hides the diff panel under the editor; its
		/// drop-down entries belong to whichever DiffStyleChoiceHelper was built last, and
		/// DisplayThread clears and rebuilds them each time.
		/// </summary>
		ToolStripSplitButtonCheckable changeStyleDropdown;
		/// <summary>
		/// Project the note belongs to. ChangeScrTextTo can replace it at run time, together with
		/// baseText, commentManager and thread, when another consultant notes project is chosen.
		/// </summary>
		private ScrText scrText;
		/// <summary>
		/// Project that supplies tags, tag icons, note languages, CSS and current verse text. It
		/// equals scrText unless the note is view-only, in which case it is scrText's settings
		/// project; after a project switch it becomes the new project's SettingsScrText.
		/// </summary>
		private ScrText baseText;
		private ParatextCommentManager commentManager;
		/// <summary>
		/// Thread on display. It is replaced by a clone when the project changes, and by an
		/// existing thread when tagItem_Click finds one for the same selected text.
		/// </summary>
		private CommentThread thread;
		/// <summary>
		/// Selection the note should be attached to when saved; it is set for spelling notes opened
		/// from a verse the thread does not reference, by Reattach Note, and when a tag change
		/// switches threads. Otherwise it stays null.
		/// </summary>
		private ScriptureSelection newSelectedText;
		/// <summary>
		/// Set by the accept, replace and merge links to null, "replaced" or "merged", and passed
		/// on through DialogState.ConflictResolution.
		/// </summary>
		string conflictNoteResolution;
		bool isTwoPane;
		/// <summary>
		/// Name and id of the consultant notes project last used, read from the memento; OnLoad
		/// uses them to move a new consultant note to that project.
		/// </summary>
		string lastConsultantNoteProject;
		private HexId lastConsultantNoteProjectId;
		/// <summary>
		/// Saved diff-panel visibility and splitter position from the memento; SetMementoState
		/// writes these back unchanged for note-type projects, whose live panel state is not
		/// recorded.
		/// </summary>
		bool showDifferences;
		private int splitterDistance;
		/// <summary>
		/// True when opening the form marked the thread read. FormClosing then raises
		/// OnAnnotationsChanged even if the dialog is cancelled, because the read mark is not
		/// rolled back.
		/// </summary>
		readonly bool threadHasChangedToRead;
		bool threadIsNew;
		bool threadUnresolved;
		readonly VerseRef verseRef;
		readonly EditHandlerManager editHandlerManager;
		readonly ContextMenuEditHandler contextMenuEditHandler;
		/// <summary>
		/// When false, LoadTagsCombo lists only the thread's current tag.
		/// </summary>
		readonly bool allowChangingTag;
		/// <summary>
		/// True for dravilixl-term notes in study Bible additions projects; it hides the entry
		/// area, blocks edit and delete buttons, and disables tag, Multi, Resolve and OK.
		/// </summary>
		readonly bool viewReadOnly;
		DiffStyleChoiceHelper styleChoiceHelper;
		/// <summary>
		/// Re-entrance guard: code that sets uiLanguage.SelectedIndex itself raises this flag so
		/// uiLanguage_SelectedIndexChanged does not rewrite the HTML in response.
		/// </summary>
		private bool ignoreLanguageChange;
		/// <summary>
		/// Starts equal to threadIsNew; the "edit" link turns it on, and switching to an existing
		/// thread through a tag change turns it off.
		/// </summary>
		private bool editingLastComment;
		/// <summary>
		/// Local share flag toggled by the share button. DialogState turns it into "unreviewed" or
		/// "" when the status combo is hidden, and UpdateState uses it to pick the button image.
		/// </summary>
		private bool noteSubmittedForSharing;
		private readonly HtmlEditorAdaptorWithoutWsPreWrap editorControl;
		private readonly EditUndoRedoHelper undoRedoHelper;
		private const string langAttribute = "lang";
		/// <summary>
		/// Tag id compared with CurrentTag and with newly picked tags to detect the dravilixl term
		/// tag.
		/// </summary>
		private const int dravilixlTermTagId = -2;
		/// <summary>
		/// Extra projects chosen with Multi. It is empty when the note applies only to scrText;
		/// when non-empty, uiMulti_Click has made sure it holds scrText plus at least one other
		/// project.
		/// </summary>
		private List<ScrText> multiTexts = new List<ScrText>();
		/// <summary>
		/// Last assignee per project, keyed by project Guid; loaded from and saved to the memento.
		/// </summary>
		private SerializableDictionary<HexId, string> projectAssignments = new SerializableDictionary<HexId, string>();
		/// <summary>
		/// Language chosen for a new note's content per project, keyed by project Guid; recorded by
		/// uiLanguage_SelectedIndexChanged and saved to the memento.
		/// </summary>
		private SerializableDictionary<HexId, string> projectLangs = new SerializableDictionary<HexId, string>();
		private bool replyToEnabled = SharedSettings.Settings.Default.ReplyToNotesEnabled;
		private readonly bool rtl = Localizer.RightToLeft;
		/// <summary>
		/// Keyboard this form activated on its last focusin, compared with the new one so the
		/// keyboard is re-activated only when it changed.
		/// </summary>
		private IKeyboardDefinition lastActiveKeyboard;
		/// <summary>
		/// True once the caret has been placed in the entry box. It is cleared on focusout, so the
		/// next non-movement keydown pulls the caret back into the box.
		/// </summary>
		private bool inTextBox;
		#endregion

		/// <summary>
		/// Raised by the "history" link with the thread's verse and baseText.
		/// </summary>
		public event Action<VerseRef, ScrText> RequestVerseHistory;

		/// <summary>
		/// Builds the designer controls and localizes them; only the public constructor calls it.
		/// </summary>
		private CommentEditorForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// Order matters here: the editor must exist and have its handlers before LoadCombos,
		/// LoadMementoState and DisplayThread run, because those read and fill the controls and the
		/// page. instanceNbr lets DialogRestorer tell several open instances apart.
		/// </summary>
		public CommentEditorForm(ParatextCommentManager commentManager, CommentThread thread, int instanceNbr, bool threadIsNew, bool allowChangingTag, ScriptureSelection selection)
			: this()
		{
			uiCancel.Enabled = true;
			this.InstanceNbr = instanceNbr;
			this.thread = thread;
			DialogRestorer.Register(this);
			FormAcceleratorFixer.Register(this);
			// Subscribes to a shared settings object; FormClosing unsubscribes so the settings
			// stop calling into a closed form.
			Settings.Default.PropertyChanged += Default_PropertyChanged;
			CommentCopyPasteImplementation copyPasteImplementation = new CommentCopyPasteImplementation();
			// use Firefox engine with a fixed white space tagger, when necessary.
			this.editorControl = new HtmlEditorAdaptorWithoutWsPreWrap(new Adaptor.FirefoxHtmlEditorOptions()
			{
				WhiteSpacePreWrap = false, // can't use default of true due to limitations of HtmlEditorAdaptorWithoutWsPreWrap
				CopyPasteImplementation = copyPasteImplementation,
			});
			// After a paste, the selection is scrolled into view with one line of context so
			// pasted hyperlinks become visible.
			copyPasteImplementation.Pasted += (object sender, EventArgs args) =>
			{
				var ptr = HtmlUtilities.GetSelection(this.editorControl.HtmlDocument2);
				this.editorControl.ScrollIntoViewWithContext(ptr, 1); // Get hyperlinks to scroll into view
			};
			this.editorControl.RightToLeft = this.rtl ? RightToLeft.Yes : RightToLeft.No;
			this.editorControl.Name = "editorControl";
			this.editorControl.TabIndex = 2;
			this.editorControl.Margin = new System.Windows.Forms.Padding( 2 );
			this.splitContainer.Panel1.Controls.Add(this.editorControl);
			this.editorControl.Dock = System.Windows.Forms.DockStyle.Fill;
			// The form becomes the editor's edit designer, which routes editor events through the
			// IHTMLEditDesigner methods below; TranslateAccelerator uses this to take over the
			// undo and redo keys.
			editorControl.Perform(() => editorControl.SetEditDesigner(this));
			editorControl.HtmlEvent += HtmlEditor_HtmlEvent;
			editorControl.BeforeNavigate += HtmlEditor_BeforeNavigate;
			editorControl.ContentChanged += editorControl_ContentChanged;
			editHandlerManager = new EditHandlerManager(editorControl);
			HtmlZoomHelper.Setup(editorControl);
			// Passes the form, which implements ISelectionRestorable, to the undo helper;
			// UndoStackChanged then refreshes button state.
			undoRedoHelper = new EditUndoRedoHelper(editorControl, this);
			undoRedoHelper.UndoStackChanged += undoRedoHelper_UndoStackChanged;
			// The diff panel starts hidden; LoadMementoState or the change-style button may open
			// it.
			splitContainer.Panel2Collapsed = true;
			this.commentManager = commentManager;
			this.threadIsNew = this.editingLastComment = threadIsNew;
			this.allowChangingTag = allowChangingTag;
			this.scrText = commentManager.ScrText;
			// Dravilixl-term notes in study Bible additions projects are view-only and take their
			// tags and settings from the settings project.
			this.viewReadOnly = this.scrText.Settings.IsStudyBibleAdditions && thread.IsBTNote;
			this.baseText = viewReadOnly ? this.scrText.SettingsScrText : scrText;
			this.verseRef = thread.VerseRef;
			// Any non-empty shared status counts as already submitted for sharing.
			this.noteSubmittedForSharing = thread.SharedStatus != "";
			// Built with the saved comparison style; DisplayThread replaces it with a new helper
			// on every redisplay.
			this.styleChoiceHelper = new DiffStyleChoiceHelper(null, this.changeStyleDropdown, null,
				EnumUtils.ParseString<DiffChangeStyle>(DependencyLookup.Get<IParatextUserSettings>().CompareChangeStyle));
			styleChoiceHelper.DiffStyleChanged += this.styleChoiceHelper_DiffStyleChanged;
			// Must run before DisplayThread, which selects the assignee by finding its localized
			// name among the combo items filled here.
			LoadCombos();
			this.UpdateCaption();
			CommentTags ctags = CommentTags.Get(this.baseText);
			// Uses the first tag id as the thread's tag; a new thread whose tag has a template
			// gets an edit state that pre-fills the entry area with that template.
			CommentTag templateTag = ctags.Get(thread.TagIds.First());// tag that is currently on thread - may have changed but not yet saved
			ThreadEditState editState = null;
			if (!string.IsNullOrEmpty(templateTag.Template) & threadIsNew)
			{
				editState = CommentEditHelperUI.GetEditStateForTemplate(new ThreadEditState(), templateTag.Template, null);
			}
			contextMenuEditHandler = new ContextMenuEditHandler(editorControl, !viewReadOnly);
			contextMenuEditHandler.CreateContextMenu += AddStandardContextMenuItems;
			AddEditHandlers();
			ScriptureLinksHelper.Initialize(new[] { this.scrText.SettingsScrText });
			// Loaded before the assignee logic below, which reads projectAssignments from the
			// memento.
			LoadMementoState();

			// A spelling note opened from a selection in a verse the thread does not reference
			// will be moved to that selection on save.
			if (selection != null && thread.IsSpellingNote &&
				thread.AllReferencedVerses(true).All(vr => !vr.Equals(selection.VerseRef)))
			{
				newSelectedText = selection;
			}
			HexId hexid = baseText.Guid;
			string lastAssignToUser;
			// New threads reuse the last assignee stored for baseText's Guid when it is "Team" or
			// a user the project still has; otherwise threads in non-note projects get
			// SetDefaultReplyToUser, with reply-to only when enabled and the view is editable.
			if (threadIsNew && projectAssignments.TryGetValue(hexid, out lastAssignToUser) &&
				!string.IsNullOrEmpty(lastAssignToUser) &&
				(lastAssignToUser == "Team" || scrText.Permissions.GetUser(lastAssignToUser) != null))
			{
				thread.ReplyToUser = lastAssignToUser;
			}
			else if (!scrText.Settings.TranslationInfo.Type.IsNoteType())
			{
				thread.SetDefaultReplyToUser(this.replyToEnabled && !this.viewReadOnly);
			}
			// First full render, carrying the template state when there is one.
			DisplayThread(editedContent: editState);

			// Runs after the first render; its result decides whether FormClosing must report a
			// change when the dialog is cancelled.
			this.threadHasChangedToRead = ThreadStatus.MarkThreadRead(this.thread);

			AltXHandler.Handle(this.editorControl);
			this.UpdateStateNonContextReleated();

			// On a UI-language change the page is rebuilt with the current DialogState, so text
			// typed so far is kept.
			Localizer.Default.RegisterLocUpdater(
				new ActionLocUpdater<CommentEditorForm>(
					this,
					(obj, loc) => obj.DisplayThread(editedContent: obj.DialogState)));
			//Hack for the case when this WinForm is called from outside to STA thread.
			if (Platform.IsLinux)
			{
				splitContainer.FixInitalFocus();
			}

			// Right-to-left UI mirrors the layout, flips the undo and redo arrow images and moves
			// the toolbar to the right edge.
			if (rtl)
			{
				RightToLeftLayout = rtl;
				RightToLeft = rtl ? RightToLeft.Yes : RightToLeft.No;//due to the dual panel the toplevel must set a good default...
				// Rotate the back/forth images in the undo/redo
				uiUndo.Image.RotateFlip(RotateFlipType.RotateNoneFlipX);
				uiRedo.Image.RotateFlip(RotateFlipType.RotateNoneFlipX);
				// Move the toolbar, it is not set correctly on nix
				toolStrip1.Left = toolStripContainer1.TopToolStripPanel.Width - toolStrip1.Width;
			}
		}

		/// <summary>
		/// Converts the localized combo text back into a username; the combo was filled through
		/// GetLocalizedUsername in LoadCombos.
		/// </summary>
		private string AssignToUser
		{
			get
			{
				return UserFilter.GetUsernameFromLocalized((string)uiAssignToCbx.SelectedItem);
			}
		}

		/// <summary>
		/// Tag chosen in the dialog, kept in uiTodo.Tag by DisplayThread and tagItem_Click; it can
		/// differ from the thread's saved tags until the edit is saved.
		/// </summary>
		private CommentTag CurrentTag
		{
			get
			{
				return (CommentTag)uiTodo.Tag;
			}
		}

		/// <summary>
		/// Returns an index to this instance of the form where 0 is the first instance
		/// This is a work around to enable the dialogs to save and recall sizes
		/// </summary>
		public int InstanceNbr { get; private set; }

		/// <summary>
		/// Built fresh on every read. Fields left null mean no change: SharedStatus is cleared when
		/// it equals the thread's, AssignedUser is set only when different, and tags are only
		/// listed when CurrentTag is not among the thread's tags.
		/// </summary>
		ThreadEditState DialogState
		{
			get
			{
				ThreadEditState state = new ThreadEditState();
				if (this.uiGlobalRepositoryStatus.Visible)
				{
					// Combo indexes follow the designer item order Unreviewed, Accepted, Declined;
					// GetStatusIndex maps back the other way.
					switch (this.uiGlobalRepositoryStatus.SelectedIndex)
					{
						case 0:
							state.SharedStatus = "unreviewed";
							break;
						case 1:
							state.SharedStatus = "accepted";
							break;
						case 2: // Declined
							state.SharedStatus = "declined";
							break;
					}
				}
				else
				{
					// Hidden status combo: the share toggle decides. Example: the flag is true and
					// thread.SharedStatus is "" gives "unreviewed"; the flag is false and the
					// thread is "unreviewed" gives "", meaning sharing is withdrawn.
					state.SharedStatus = noteSubmittedForSharing ? "unreviewed" : "";
				}
				// Example: combo at index 1 while the thread is already "accepted" gives null, so
				// saving leaves the shared status alone.
				if (thread.SharedStatus == state.SharedStatus)
				{
					state.SharedStatus = null;
				}
				string username = AssignToUser;
				if (thread.AssignedUser != username)
				{
					state.AssignedUser = username;
				}
				state.MultiTextNames = multiTexts;
				state.NewSelectedText = newSelectedText;

				// A tag change replaces every tag on the thread with the single current tag.
				if (!thread.TagIds.Contains(CurrentTag.Id))
				{
					state.TagsRemoved = thread.TagIds.ToArray();
					state.TagsAdded = new[] { CurrentTag.Id };
				}

				string contentsHtml, flowContentsHtml, languageName;
				// Reads the entry area's HTML and language from the live page; when the page is
				// rebuilt, DisplayThread passes this state back in so the content survives.
				CommentEditHelperUI.GetInteractiveAreaValues(editorControl, thread, out contentsHtml, out flowContentsHtml, out languageName);
				state.ContentsHtml = contentsHtml;
				state.LanguageName = languageName;
				state.ThreadIsNew = this.threadIsNew;
				// Always true here; marking the thread read happened in the constructor.
				state.ThreadChangedToRead = true;
				state.IsEditingLastComment = editingLastComment;
				state.ConflictResolution = this.conflictNoteResolution;
				if (this.threadUnresolved)
				{
					state.Status = NoteStatus.Todo;
				}
				return state;
			}
		}

		/// <summary>
		/// Stores the comparison style in user settings and re-saves the memento, creating one when
		/// none is saved yet, without changing its fields.
		/// </summary>
		public static void SaveDiffStyle(DiffChangeStyle changeStyle)
		{
			var memento = Settings.Default.CommentEditorFormMemento ?? new CommentEditorFormMemento();
			DependencyLookup.Get<IParatextUserSettings>().SetCompareChangeStyle(changeStyle.ToString());
			Settings.Default.CommentEditorFormMemento = memento;
			Settings.Default.SafeSave();
		}

		/// <summary>
		/// Updates only the two-pane flag in the saved memento; the open form's isTwoPane is not
		/// changed.
		/// </summary>
		public static void SaveDiffSettings(bool isTwoPane)
		{
			var memento = Settings.Default.CommentEditorFormMemento ?? new CommentEditorFormMemento();
			memento.IsTwoPane = isTwoPane;
			Settings.Default.CommentEditorFormMemento = memento;
			Settings.Default.SafeSave();
		}

		/// <summary>
		/// A new note in a consultant notes project moves to the last consultant notes project
		/// used, when the user is more than an observer there. Setting the selector then raises
		/// SelectedIndexChanged, and that second ChangeScrTextTo returns at once because scrText
		/// already matches.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);

			// If this is a new consultant note we try to set the project combo box to the last value selected
			if (this.threadIsNew && !string.IsNullOrEmpty(this.lastConsultantNoteProject) &&
				this.scrText.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes)
			{
				ScrText lastCN = ScrTextCollection.FindById(lastConsultantNoteProjectId, this.lastConsultantNoteProject);
				if (lastCN != null && lastCN.Permissions.HaveRoleNotObserver)
				{
					this.ChangeScrTextTo(lastCN);

					uiNoteScrTextSelector.SelectedItem = lastCN;
				}
			}
		}

		/// <summary>
		/// OR-ing LButton, MButton and Back gives the same value as Keys.Enter, so this matches
		/// Ctrl+Enter, the shortcut the OK button's tooltip mentions.
		/// </summary>
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			// This the shortcut for saving without 'clicking'.
			// This should result in no loss of data, even if another part of the program fails.
			if (keyData == (Keys.LButton | Keys.MButton | Keys.Back | Keys.Control))
			{
				this.uiOK.PerformClick();
				return true;
			}
			return base.ProcessCmdKey(ref msg, keyData);
		}

		/// <summary>
		/// Same Enter value combined with Alt, for platforms where the Ctrl form does not arrive
		/// here.
		/// </summary>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// This the shortcut for saving without 'clicking'.
			// This should result in no loss of data, even if another part of the program fails.
			// And with alt instead of ctrl for mac.
			if (keyData == (Keys.LButton | Keys.MButton | Keys.Back | Keys.Alt))
			{
				this.uiOK.PerformClick();
				return true;
			}
			return base.ProcessDialogKey(keyData);
		}

		public SelectionRestorer CreateSelectionRestorer()
		{
			return new TextSelectionRestorer(this.editorControl);
		}

		/// <summary>
		/// Returning 1 (S_FALSE) lets the editor handle every event itself.
		/// </summary>
		public int PreHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj)
		{
			return 1;
		}

		public int PostHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj)
		{
			return 1;
		}

		/// <summary>
		/// When Ctrl is held without Alt, the two key codes checked here call the form's own undo
		/// and redo, and returning 0 (S_OK) keeps the editor from handling the key. All other keys
		/// return 1.
		/// </summary>
		public int TranslateAccelerator(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType == "keydown")
			{
				if (e.keyCode == 90 && e.CtrlKey && !e.AltKey)
				{
					this.uiUndo_Click(null, null);
					return 0;
				}
				if (e.keyCode == 89 && e.CtrlKey && !e.AltKey)
				{
					this.uiRedo_Click(null, null);
					return 0;
				}
			}

			return 1;
		}

		public int PostEditorEventNotify(int inEvtDispId, IHTMLEventObj e)
		{
			return 1;
		}

		void undoRedoHelper_UndoStackChanged(object sender, EventArgs e)
		{
			this.UpdateState();
		}

		/// <summary>
		/// Restarting the 500 ms timer on every change means a snapshot is recorded only after half
		/// a second without changes. Example: five keystrokes 100 ms apart give one undo state, 500
		/// ms after the last one.
		/// </summary>
		void editorControl_ContentChanged(object sender, EventArgs e)
		{
			this.storeUndoStateTimer.Stop();
			this.storeUndoStateTimer.Start();
			this.undoRedoHelper.LockSelection();
			this.UpdateState();
		}

		#region Context Menu

		/// <summary>
		/// Cut and Paste are enabled only when the caret is in an editable comment, while Copy only
		/// needs selected text. Holding Shift when the menu opens adds an item that opens the whole
		/// page's HTML in the system browser.
		/// </summary>
		void AddStandardContextMenuItems(object sender, CreateContextMenuEventArgs e)
		{
			var contextMenu = e.ContextMenuStrip;

			contextMenu.Items.Add(new ToolStripSeparator { Name = "PreStandardSeparator" });

			ToolStripMenuItem cutMenuItem = new ToolStripMenuItem(Localizer.Str("Cut"),
				null,
				(o, ea) => Cut(),
				Keys.Control | Keys.X);
			cutMenuItem.Enabled = IsTextSelected() && this.InEditableComment();
			cutMenuItem.Name = "ContextMenuCut";
			contextMenu.Items.Add(cutMenuItem);

			ToolStripMenuItem copyMenuItem = new ToolStripMenuItem(Localizer.Str("Copy"),
				null,
				(o, ea) => this.editorControl.Copy(),
				Keys.Control | Keys.C);
			copyMenuItem.Enabled = IsTextSelected();
			copyMenuItem.Name = "ContextMenuCopy";
			contextMenu.Items.Add(copyMenuItem);

			ToolStripMenuItem pasteMenuItem = new ToolStripMenuItem(Localizer.Str("Paste"),
				null,
				(o, ea) => Paste(),
				Keys.Control | Keys.V);
			pasteMenuItem.Enabled = ClipboardEx.ContainsText() && this.InEditableComment();
			contextMenu.Items.Add(pasteMenuItem);
			pasteMenuItem.Name = "ContextMenuPaste";
			contextMenu.Items.Add(new ToolStripSeparator { Name = "PostStandardSeparator" });
			if (e.HtmlEvent.ShiftKey)
			{
				e.ContextMenuStrip.Items.Add(new ToolStripMenuItem(
					Localizer.Str("Open In System Browser"),
					null,
					(a, b) => SystemTools.OpenInSystemBrowser(this.editorControl.HtmlDocument2.GetBody().parentElement.outerHTML)));
			}
		}

		#endregion

		/// <summary>
		/// Unhooks the static settings event before the form goes away.
		/// </summary>
		void CommentEditorForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			Settings.Default.PropertyChanged -= Default_PropertyChanged;
			// Marking the thread read is not undone by Cancel, so listeners still hear that
			// annotations changed.
			if (this.threadHasChangedToRead && this.DialogResult != DialogResult.OK)
			{
				// We don't cancel changes to read threads
				commentManager.OnAnnotationsChanged();
			}
		}

		#region Event handling

		/// <summary>
		/// Conflict notes carry a diff of a fixed style inside their HTML, so they are rebuilt from
		/// DialogState; the diff panel is then refreshed for every note type.
		/// </summary>
		void styleChoiceHelper_DiffStyleChanged(DiffChangeStyle newStyle)
		{
			if (this.thread.Type == NoteType.Conflict)
			{
				// Because we don't retain diff states on both sides we can't simply update the Diff
				// on the conflict child direcly if we move from Icon to show Diff with the ones displayed
				// on the other conflict child.
				//
				// Conflict notes already has a diff of fixed style in them - we need to regenerate the whole
				// note in order to update it.
				DisplayThread(editedContent: DialogState);
			}
			// Conflict notes has the same diff in both conflict-children
			// so just changing the style is enough. (The HTML is generated by DiffViewSource
			// although it is a fixed style variant.)
			RefreshDiffView();
		}

		/// <summary>
		/// A confirmed reattach stores the new selection and redraws, keeping typed content, so the
		/// page reflects the new anchor.
		/// </summary>
		private void uiReattachNote_Click(object sender, EventArgs e)
		{
			using (ReattachNoteForm form = new ReattachNoteForm(scrText, thread.VerseRef))
			{
				if (form.ShowDialog(this) == DialogResult.OK)
				{
					this.newSelectedText = form.Selection;
					DisplayThread(editedContent: DialogState);
				}
			}
		}

		/// <summary>
		/// Remembers the assignee only for new threads, keyed by scrText's Guid; it reaches the
		/// settings through SetMementoState when OK succeeds.
		/// </summary>
		private void uiAssignedTo_SelectedIndexChanged(object sender, EventArgs e)
		{
			//Remember the state of "send to"
			//As the user probably do both at once
			string username = AssignToUser;
			if (threadIsNew)
				projectAssignments[scrText.Guid] = username;
		}

		/// <summary>
		/// One-shot: the timer stops itself, then the current entry HTML is pushed as an undo
		/// state.
		/// </summary>
		private void storeUndoStateTimer_Tick(object sender, EventArgs e)
		{
			this.storeUndoStateTimer.Stop();
			this.undoRedoHelper.RecordUndoState(this.DialogState.ContentsHtml);
		}

		/// <summary>
		/// Checks exactly the drop-down item whose Tag equals the current tag before the list
		/// opens.
		/// </summary>
		private void uiTodo_DropDownOpening(object sender, EventArgs e)
		{
			foreach (ToolStripMenuItem item in this.uiTodo.DropDownItems)
			{
				item.Checked = item.Tag.Equals(CurrentTag);
			}
		}

		/// <summary>
		/// Picking the same tag, or an item with no tag, does nothing.
		/// </summary>
		private void tagItem_Click(object sender, EventArgs e)
		{
			CommentTag newTag = (CommentTag)((ToolStripItem)sender).Tag;
			if (newTag == null || this.CurrentTag.Id == newTag.Id)
			{
				return;
			}
			// Creator-only-resolve tags: if the current tag has that rule and the user did not
			// write the first comment, the user must confirm the override; otherwise moving to
			// such a tag asks for confirmation. Declining returns with nothing changed.
			if (CurrentTag.CreatorResolve && scrText.User.Name != thread.Comments[0].User)
			{
				// CA-245516 - Allow the admin to override the change if he has to - this is just to help him
				if (Alert.Show(this, string.Format(Localizer.Str("Normally, only the person who created this note can change its tag because this note is tagged as '{0}'. As administrator of this project you have the ability to override this behavior.\nDo you want to do so?"), CurrentTag.Name),
					Localizer.Str("Paratext"), AlertButtons.YesNo, AlertLevel.Warning) != AlertResult.Yes)
				{
					// If they are overriding, then skip this next alert - they know what they are doing.
					return;
				}
			}
			else if (newTag.CreatorResolve && scrText.User.Name != thread.Comments[0].User)
			{
				if (Alert.Show(this, string.Format(Localizer.Str("If you change the tag for this note to '{0}', you will not be able to resolve the note since you did not create it.\nDo you want to continue?"), newTag.Name),
					Localizer.Str("Paratext"), AlertButtons.YesNo, AlertLevel.Warning) != AlertResult.Yes)
				{
					return;
				}
			}
			CommentTag oldTag = this.CurrentTag;

			// Swaps the old tag's template text for the new one's inside the current state; when a
			// state comes back, the entry area's HTML is replaced, the caret moves to the end of
			// its last paragraph, and ContentChanged records undo and refreshes buttons.
			ThreadEditState state = CommentEditHelperUI.GetEditStateForTemplate(this.DialogState,
				newTag.Template, oldTag.Template);
			if (state != null)
			{
				var textArea = CommentEditHelperUI.GetTextArea(this.editorControl, this.thread.Id);
				if (textArea != null)
				{
					textArea.innerHTML = state.ContentsHtml;
					IHTMLElement newTextBox = ((IHTMLElement2)textArea).GetElementsByTagName("p")
						.OfType<IHTMLElement>()
						.LastOrDefault();
					if (newTextBox != null)
					{
						textArea = newTextBox;
					}
					CommentEditHelperUI.MoveToEnd(this.editorControl, textArea);
				}
				this.editorControl_ContentChanged(null, null);

			}

			// The tag button icon depends on the note status and the chosen assignee.
			ITagIcon tagIcon = TagIconManager.GetIcon(newTag.Icon, scrText);
			this.uiTodo.Image = (Image)tagIcon.GetIcon(thread.Status.GetIconType(AssignToUser, scrText));
			this.uiTodo.Tag = newTag;

			// Repaints the tag icons already in the page without a full rebuild.
			UpdateTagInHtml(newTag);

			// If the new tag is the dravilixl term tag, continue with an existing thread for the same selected text
			if (newTag.Id == dravilixlTermTagId)
			{
				// The tag is different so we need to change what we are editing.
				CommentThread cnote = commentManager.FindThread(scrText.Name + "_" + scrText.CharacterCategorizer.ToLower(thread.ScriptureSelection.SelectedText));

				if (cnote != null)
				{
					// Read before thread is replaced, so the state still comes from the page as it
					// was shown.
					ThreadEditState oldState = DialogState;
					// We take the original note here.
					this.newSelectedText = thread.ScriptureSelection;

					thread = cnote;
					threadIsNew = false;
					editingLastComment = false;

					DisplayThread(editedContent: oldState);
				}
			}
		}

		private void uiBold_Click(object sender, EventArgs e)
		{
			this.ToggleBold();
		}

		/// <summary>
		/// Toggles the formatting in the editor and flips the button; UpdateBoldItalicState later
		/// re-syncs the button with the real selection font.
		/// </summary>
		private void ToggleBold()
		{
			this.editorControl.SetSelectionBold();
			this.uiBold.Checked = !this.uiBold.Checked;
		}

		private void uiItalic_Click(object sender, EventArgs e)
		{
			this.ToggleItalic();
		}

		private void ToggleItalic()
		{
			this.editorControl.SetSelectionItalic();
			this.uiItalic.Checked = !this.uiItalic.Checked;
		}

		private void uiMulti_Click(object sender, EventArgs e)
		{
			// Multiple projects take only the first comment, so the user is warned when the thread
			// has replies or when an earlier comment is being edited.
			if (this.thread.Comments.Count > 1 || !editingLastComment)
			{
				if (Alert.Show(this, Localizer.Str("Only first comment in note will be added to the selected projects.\nProceed?"),
					Localizer.Str("Warning"), AlertButtons.YesNo, AlertLevel.Warning) != AlertResult.Yes)
				{
					return;
				}
			}
			if (Settings.Default.CommentEditorForm_MultiTexts == null)
			{
				Settings.Default.CommentEditorForm_MultiTexts = new System.Collections.Specialized.StringCollection();
			}
			// Default selection: the current multi-project list if there is one; otherwise the
			// names saved from last time, but only when a single-comment thread is being written.
			// Saved names with no matching project are skipped.
			List<ScrText> defaultMultiTexts;
			if (this.multiTexts.Count > 0)
			{
				defaultMultiTexts = multiTexts;
			}
			else
			{
				defaultMultiTexts = new List<ScrText>();
				if (thread.Comments.Count == 1 && editingLastComment)
				{
					foreach (string name in Settings.Default.CommentEditorForm_MultiTexts)
					{
						ScrText text = ScrTextCollection.Find(name);
						if (text != null)
						{
							defaultMultiTexts.Add(text);
						}
					}
				}
			}
			// The current project is left out of the defaults because it is added back after the
			// selection is confirmed.
			defaultMultiTexts.RemoveAll(item => item == this.scrText);
			using (ScrTextListSelectionForm form = new ScrTextListSelectionForm("",
				ScrTextCollection.ScrTexts().Where(scr => scr.Permissions.HaveRoleNotObserver),
				defaultSelection: defaultMultiTexts))
			{
				if (form.ShowDialog(this) == DialogResult.OK)
				{
					// Confirmed selections are saved by project name for next time; a cancelled
					// dialog leaves multiTexts as it was.
					this.multiTexts = form.Selections;
					if (!multiTexts.Contains(this.scrText))
					{
						multiTexts.Add(this.scrText);
					}
					Settings.Default.CommentEditorForm_MultiTexts.Clear();
					foreach (ScrText text in this.multiTexts)
					{
						Settings.Default.CommentEditorForm_MultiTexts.Add(text.Name);
					}
					Settings.Default.SafeSave();
				}
			}
			// If there is only one, we assume they choose the current translation
			if (multiTexts.Count == 1 && multiTexts[0] == this.scrText)
			{
				multiTexts.Clear();
			}
			this.uiMulti.Checked = multiTexts.Count > 0;
			this.UpdateCaption();
			this.UpdateState();
		}

		private void uiHide_Click(object sender, EventArgs e)
		{
			if (this.threadUnresolved || this.thread.Status != NoteStatus.Resolved)
			{
				ThreadEditState state = DialogState;
				state.Status = NoteStatus.Resolved;
				if (CommentEditHelperUI.SaveEdits(this, commentManager, thread, state))
				{
					this.DialogResult = DialogResult.OK;
					Close();
				}
			}
			else
			{
				this.threadUnresolved = true;
				this.UpdateState();
			}
		}

		/// <summary>
		/// OK is disabled during the save; if SaveEdits fails the dialog stays open, and the button
		/// comes back at the next UpdateState. The memento is written only after a successful save.
		/// </summary>
		private void uiOK_Click(object sender, EventArgs e)
		{
			uiOK.Enabled = false;
			if (CommentEditHelperUI.SaveEdits(this, commentManager, thread, DialogState))
			{
				SetMementoState();
				Close();
			}
		}

		private void uiCancel_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void uiUndo_Click(object sender, EventArgs e)
		{
			this.HandleUndoRedo(this.undoRedoHelper.Undo());
		}

		private void uiRedo_Click(object sender, EventArgs e)
		{
			this.HandleUndoRedo(this.undoRedoHelper.Redo());
		}

		/// <summary>
		/// Opening the panel redraws the diff for the current style and scrolls the edited comment
		/// into view.
		/// </summary>
		private void changeStyleDropdown_CheckedChanged(object sender, EventArgs e)
		{
			splitContainer.Panel2Collapsed = !changeStyleDropdown.Checked;
			if (!splitContainer.Panel2Collapsed)
			{
				RefreshDiffView();
				ScrollEditedCommentIntoView();
			}
		}

		/// <summary>
		/// Only flips the local flag; the change reaches the thread through DialogState when the
		/// note is saved.
		/// </summary>
		private void uiShareNote_Click(object sender, EventArgs e)
		{
			this.noteSubmittedForSharing = !this.noteSubmittedForSharing;
			this.UpdateState();
		}

		/// <summary>
		/// Applies the chosen language to the selection, or removes it. The guard flag stays raised
		/// until the finally block, so the SelectedIndex changes made here do not call back in.
		/// </summary>
		private void uiLanguage_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (ignoreLanguageChange) // Avoids event firing multiple times
				return;

			try
			{
				ignoreLanguageChange = true;

				// Outside an editable comment no language can be set, so the combo is cleared.
				if (!InEditableComment())
				{
					uiLanguage.SelectedIndex = -1;
					return;
				}

				IHTMLTxtRange range = HtmlUtilities.GetSelection(this.editorControl.HtmlDocument2);
				if (range == null)
					return;
				IHTMLElement element = GetLanguageElement(range);
				IHTMLElement contentElement = GetContentsElement(range);

				// A missing content element, or index 0 or no selection, means "none": the nearest
				// element with a lang attribute loses it, and if there is none the content element
				// gets the project's own language id.
				if (contentElement == null || uiLanguage.SelectedIndex < 1)
				{
					if (element != null)
						element.RemoveAttribute(langAttribute);
					else if (contentElement != null)
						contentElement.SetAttribute(langAttribute, scrText.Settings.LanguageID.Id);

					uiLanguage.SelectedIndex = -1;
				}
				else
				{
					ILanguage lang = uiLanguage.SelectedItem as ILanguage;
					if (lang != null)
					{
						// A language chosen for this note may have been removed from the project's
						// note languages since, so it is added back before use.
						NoteLanguages noteLanguages = NoteLanguages.Get(this.scrText);

						// Note language could have been modified in the project since the last time this
						// comment note was open.
						if (!noteLanguages.IsKnownLanguage(lang.Id))
						{
							noteLanguages.AddLanguage(lang.Id, lang.DisplayName, lang.FontName, lang.FontSize, lang.FontFeatures, lang.HtmlLang, lang.RightToLeft);
						}

						// For now, we only save the preferred language if we are starting a thread
						// Later we may allow language changes for the replies
						string text = contentElement.innerTextLegacy;
						if (text != null)
						{
							// Stripping zero-width no-break spaces means an entry area holding
							// only those still counts as empty.
							text = text.Trim( '\uFEFF' );
						}
						// Empty content: the language applies to the whole entry, is remembered
						// for this project, and is copied to the enclosing table row as
						// data-language.
						if (string.IsNullOrEmpty(text))
						{
							this.projectLangs[this.scrText.Guid] = lang.Id;
							contentElement.SetAttribute(langAttribute, lang.Id);
							var tr = contentElement.Ancestors(false).FirstOrDefault(elm => elm.tagName == "tr");
							if (tr != null)
								tr.SetAttribute("data-language", lang.Id);
						}
						else if (element != null)
						{
							// Inside an existing language span, that span's language is changed.
							element.SetAttribute(langAttribute, lang.Id);
						}
						else if (!string.IsNullOrEmpty(range.text))
						{
							// Selected text is wrapped in a new language span.
							AddLanguageSpan(range, range.htmlText, lang.Id, false);
						}
						else
						{
							// With only a caret, a span holding two quote entities is inserted and
							// the caret is placed inside it, so new typing takes the language.
							AddLanguageSpan(range, "&quot;&quot;", lang.Id, true);
						}
					}
				}

				editorControl.Focus();
			}
			finally
			{
				ignoreLanguageChange = false;
			}

		}

		/// <summary>
		/// Fires when links or the mouse cursor triggers any DOM-events.
		/// Allowed values for the keys are given here:
		/// http://www.w3.org/TR/WAI-ARIA/roles#widget_roles
		/// 
		/// Other DOM-events eg. MouseDown, can be listend for,
		/// as event.EventType == "mousedown".
		/// Allowed values for DOM-events are given here:
		/// http://www.w3.org/TR/DOM-Level-3-Events/#event-types-list
		/// </summary>
		/// <param name="s"></param>
		/// <param name="e"></param>
		private void HtmlEditor_HtmlEvent( object s, HtmlEventArgs e )
		{
			// On selection change, Bold and Italic are re-synced, and the combo shows the language
			// of the nearest lang element, or of the content element. The guard flag stops those
			// SelectedIndex changes from editing the HTML.
			if( e.Event.EventType == "selectionchange" )
			{
				UpdateBoldItalicState();

				ignoreLanguageChange = true;

				if (!InEditableComment())
				{
					uiLanguage.Enabled = false;
					uiLanguage.SelectedIndex = -1;
					ignoreLanguageChange = false;
					return;
				}
				uiLanguage.Enabled = true;
				IHTMLTxtRange range = HtmlUtilities.GetSelection(this.editorControl.HtmlDocument2);
				IHTMLElement element = GetLanguageElement(range);
				string language = "";
				if (element != null)
				{
					// A missing lang attribute gives null, which clears the combo below.
					language = element.GetAttribute(langAttribute) != null ? element.GetAttribute(langAttribute).ToString() : null;
				}
				else
				{
					IHTMLElement contentElement = GetContentsElement(range);
					if (contentElement != null && contentElement.GetAttribute(langAttribute) != null)
					{
						language = contentElement.GetAttribute(langAttribute).ToString();
					}
				}
				if (string.IsNullOrEmpty(language))
				{
					uiLanguage.SelectedIndex = -1;
				}
				else
				{
					// No matching language id leaves the previous selection in place.
					for (int i = 0; i < uiLanguage.Items.Count; ++i)
					{
						ILanguage lang = uiLanguage.Items[i] as ILanguage;
						if (lang != null && lang.Id == language)
						{
							uiLanguage.SelectedIndex = i;
							break;
						}
					}
				}
				ignoreLanguageChange = false;
			}

			// WS-19101: If the user presses a key when the selection is before
			// the entry box, then select the entry box so the characters won't
			// be entered in the wrong place.
			else if (e.Event.EventType == "keydown")
			{
				// A non-movement key pressed while the caret is outside the entry box moves the
				// caret into it first, so the typed characters land in the box.
				if (!inTextBox && !IsMovementKey(e.Event))
				{
					// Don't move if they've just made the text box read-only
					MoveSelectionIntoTextbox();
				}
			}
			else if (e.Event.EventType == "keypress")
			{
				// Typing can change whether a new note has text, so OK and Resolve are
				// re-evaluated.
				UpdateBoldItalicState();
				UpdateState();
			}
			else if (e.Event.EventType == "focusin")
			{
				// Activates the project's keyboard when it differs from the last one used anywhere
				// or from the one this form last activated.
				var keyboard = KeyboardHelper.GetKeyboard(this.scrText, true);
				if (keyboard != null )
				{
					if (!keyboard.Equals(KeyboardHelper.LastActiveKeyboard) || !keyboard.Equals(this.lastActiveKeyboard)) // prioritize keyboard of current scrText, but only activate OnDemand keyboards after focus
						KeyboardHelper.ActivateKeyboard(keyboard);
				}
				this.lastActiveKeyboard = keyboard;
			}
			else if (e.Event.EventType == "focusout")
			{
				this.inTextBox = false;
			}
			// On Linux, Alt+Enter on keypress presses OK, posted to the UI thread.
			if (Platform.IsLinux && e.Event.EventType == "keypress" && e.Event.AltKey && e.Event.keyCode == ( int )Keys.Enter)
			{
				ProgressUtils.InvokeOnUIThread((ThreadStart)delegate
				 {
					 uiOK.PerformClick();
				 });
			}
		}

		/// <summary>
		/// Every navigation is cancelled; links in the page carry actions in the form
		/// "action:argument". Example: "delete:..." gives action "delete", and a link with no colon
		/// gives "".
		/// </summary>
		void HtmlEditor_BeforeNavigate(object s, BeforeNavigateEventArgs e)
		{
			string link = Uri.UnescapeDataString(e.Target);
			Trace.TraceInformation("CommentEditorForm.BeforeNavigate Raw link: {0}, Unescaped link: {1}",
				e.Target, link);
			e.Cancel = true;
			// Links that InternetAccess does not allow show a notice and do nothing else.
			if (!InternetAccess.IsLinkSafe(link))
			{
				Alert.Show(this, Localizer.Str("Internet access is disabled via 'Paratext > Paratext settings'"),
				Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Info);
				return;
			}
			string newLink;
			// When the link matches the actionchanged.php form, ParseUrl supplies the link to act
			// on instead.
			if (StringUtils.ParseUrl(link, "actionchanged.php", out newLink))
			{
				link = newLink;
			}
			int pos = link.IndexOf(':');
			string action = pos >= 0 ? link.Substring(0, pos) : "";
			// We need to delete or edit the thread
			if (action == "delete")
			{
				// Edit the right item
				DeleteCommentStatus result = CommentEditHelperUI.DeleteComment(thread, commentManager, this);
				// Deleting the only comment closes the dialog; any other successful delete redraws
				// the thread.
				if (result == DeleteCommentStatus.LastCommentDeleted)
				{
					Close();
				}
				else if (result == DeleteCommentStatus.Success)
				{
					DisplayThread();
				}
			}
			else if (action == "edit")
			{
				// Switches the entry area to editing the last comment when the helper allows it,
				// without moving focus.
				ThreadEditState newEditState = CommentEditHelperUI.BeginEditLastComment(this.editorControl, this.thread, this);
				if (newEditState != null)
				{
					editingLastComment = true;
					DisplayThread(false, newEditState);
				}

			}
			else if (action == "history")
			{
				// CA-7473 - Ability to see the verse history from the note
				RequestVerseHistory.Invoke(this.thread.VerseRef, this.baseText);
			}
			else if (action == "goto")
			{
				// Parses the raw target. Example: "goto:MAT%205:3|x" becomes "MAT%205:3|x", whose
				// first part turns into "MAT 5:3" in the project's versification.
				string[] parts = e.Target.Substring(5).Split('|'); // Strip off "goto:", parse out the text
				VerseRef vr = new VerseRef(parts[0].Replace("%20", " "), scrText.Settings.Versification);

				// Shift opens the verse in a separate edit dialog; otherwise the main window
				// navigates there.
				if (ControlExtensions.PortableModifierKeys == Keys.Shift)
				{
					using (EditScrTextForm ef = new EditScrTextForm(scrText, vr, false, false))
					{
						ef.ShowDialog(this);
					}
				}
				else
				{
					MainWindow.DisplayReference(null, scrText, vr, true);
				}
			}
			else if (action == "accept")
			{
				// Conflict choices only record the resolution and redraw; nothing is saved until
				// OK.
				this.conflictNoteResolution = null;
				DisplayThread(editedContent: DialogState);
			}
			else if (action == "replace")
			{
				this.conflictNoteResolution = "replaced";
				DisplayThread(editedContent: DialogState);
			}
			else if (action == "merge")
			{
				this.conflictNoteResolution = "merged";
				DisplayThread(editedContent: DialogState);
			}
			else if (action == "openbrowser")
			{
				// Opens what follows "openbrowser:" in the raw target.
				ProcessExtensions.OpenLinkInSystemBrowser(
					e.Target.Substring("openbrowser".Length + 1));
			}
		}

		private void uiNoteScrTextSelector_SelectedIndexChanged(object sender, EventArgs e)
		{
			ScrText newText = (ScrText)uiNoteScrTextSelector.SelectedItem;
			this.ChangeScrTextTo(newText);
		}

		/// <summary>
		/// A username for "replying to" may have been removed from the projects access
		/// tab or the enable notification settings may have changed.  If so, we need to
		/// change whether we send selected text or assigned to.
		/// </summary>
		private void Default_PropertyChanged( object sender, PropertyChangedEventArgs e )
		{
			// Only a change in the reply-to setting refreshes the buttons.
			if (this.replyToEnabled != Settings.Default.ReplyToNotesEnabled)
			{
				this.replyToEnabled = Settings.Default.ReplyToNotesEnabled;
				UpdateState();
			}
		}
		#endregion

		/// <summary>
		/// Clears first so that calling it again after a project switch does not stack handlers;
		/// the autocorrect handler depends on scrText, so it must be rebuilt.
		/// </summary>
		private void AddEditHandlers()
		{
			editHandlerManager.Clear();
			editHandlerManager.Add(new TabToNextControlEditHandler(this.editorControl, this.editorControl));
			editHandlerManager.Add(new AutoCorrectEditHandler(this.editorControl, this.scrText));
			editHandlerManager.Add(new BoldItalicsEditHandler(this.editorControl, this.ToggleBold, this.ToggleItalic));
			editHandlerManager.Add(new MakeLastSpaceANonBreakingSpaceHandler(this.editorControl));
			editHandlerManager.Add(this.contextMenuEditHandler);
		}


		/// <summary>
		/// Runs after the editor goes idle, so the selection font is read once the current event
		/// has been processed. The IsDisposed check covers callbacks that arrive while the form is
		/// being disposed.
		/// </summary>
		private void UpdateBoldItalicState()
		{
			ThreadStart getStateFromEditor = () =>
			{
				//HC-156: Sometimes invoked while disposing. Bail if dispose already started.
				if (IsDisposed)
					return;

				if (InEditableComment())
				{
					var font = editorControl.SelectionFont;
					this.uiBold.Enabled = true;
					this.uiBold.Checked = font != null && font.Bold;
					this.uiItalic.Enabled = true;
					this.uiItalic.Checked = font != null && font.Italic;
				}
				else
				{
					this.uiBold.Enabled = this.uiBold.Checked = false;
					this.uiItalic.Enabled = this.uiItalic.Checked = false;

				}
			};

			PtxUtils.Progress.ProgressUtils.InvokeLaterOnIdle(getStateFromEditor);
		}

		/// <summary>
		/// Visibility and enablement that depend on project type and note kind rather than on the
		/// edit; the constructor calls it once.
		/// </summary>
		private void UpdateStateNonContextReleated()
		{
			var projType = scrText.Settings.TranslationInfo.Type;
			bool hasGlobalRepository = scrText.CanAddNotes();
			uiAssignToCbx.Visible = !projType.IsNoteType();
			uiAssignToLabel.Visible = !projType.IsNoteType();
			uiReattachNote.Visible = !projType.IsNoteType();
			// show only if a user changed content is exposed, otherwise the buttons has no
			// effect and their because they are hidden Html elements to the object
			bool showButtons = this.ShowInteractiveArea() != InteractiveMode.Hide;
			this.uiBold.Enabled = showButtons;
			this.uiItalic.Enabled = showButtons;
			uiGlobalRepositoryStatus.Enabled = hasGlobalRepository;
			uiAssignToCbx.Enabled = hasGlobalRepository;
			bool showGlobalRepo = projType == ProjectType.GlobalConsultantNotes && hasGlobalRepository;
			this.lblStatus.Visible = showGlobalRepo;
			this.uiGlobalRepositoryStatus.Visible = showGlobalRepo;
			// With the status label and combo hidden, Resolve spans three columns and takes over
			// their cells.
			if(!showGlobalRepo)
				tableLayoutPanel1.SetColumnSpan(uiHide, 3);

			this.uiHide.Visible = !projType.IsNoteType() && !this.viewReadOnly;
			this.uiNoteScrTextSelector.Visible = this.threadIsNew && projType == ProjectType.ConsultantNotes;
			this.uiShareNote.Visible = projType == ProjectType.ConsultantNotes &&
				this.scrText.Permissions.AmAdministratorOrTeamMember && !this.viewReadOnly;
			// Dravilixl-term notes hide assignment, Multi, diff, reattach and three separators;
			// spelling notes hide assignment and reattach.
			if (thread.IsBTNote)
			{
				uiAssignToCbx.Visible = false;
				uiAssignToLabel.Visible = false;
				uiMulti.Visible = false;
				changeStyleDropdown.Visible = false;
				uiReattachNote.Visible = false;
				toolStripSeparator3.Visible = false;
				toolStripSeparator4.Visible = false;
				toolStripSeparator5.Visible = false;
			}
			else if (thread.IsSpellingNote)
			{
				uiAssignToCbx.Visible = false;
				uiAssignToLabel.Visible = false;
				uiReattachNote.Visible = false;
				toolStripSeparator5.Visible = false;
			}
			this.UpdateCaption();
		}

		/// <summary>
		/// A null state means there is nothing to undo or redo. Otherwise the entry area's HTML is
		/// replaced and any saved selection is restored.
		/// </summary>
		private void HandleUndoRedo(UndoState newState)
		{
			if (newState == null)
				return;
			var container = CommentEditHelperUI.GetTextArea(this.editorControl, this.thread.Id);
			if (container == null)
			{
				return;
			}
			container.innerHTML = (string)newState.Source;
			if (newState.Selection != null)
			{
				newState.Selection.Restore(this.editorControl);
			}
			this.UpdateState();
		}

		/// <summary>
		/// Lists scrText first, then the other multi-project names. Right-to-left UI swaps the
		/// argument order, putting the verse reference before the project names.
		/// </summary>
		private void UpdateCaption()
		{
			string textsString = scrText.Name;
			if (multiTexts.Count > 0)
			{
				textsString += ", " + string.Join(", ", multiTexts.Where(s => s != scrText));
			}
			bool isConsult = scrText.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes;
			if (rtl)
				this.Text = string.Format(isConsult ? Localizer.Str("Consultant Note - {0} {1}") : Localizer.Str("Note - {0} {1}"), verseRef, textsString);
			else
				this.Text = string.Format(isConsult ? Localizer.Str("Consultant Note - {0} {1}") : Localizer.Str("Note - {0} {1}"), textsString, verseRef);
		}

		/// <summary>
		/// Builds a new memento each time. Consultant notes projects store the current project as
		/// the last one used, and note-type projects keep the diff settings that were loaded.
		/// </summary>
		private void SetMementoState()
		{
			var isCN = scrText.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes;
			var noteType = scrText.Settings.TranslationInfo.Type.IsNoteType();
			CommentEditorFormMemento memento = new CommentEditorFormMemento
			{
				ProjectLanguageChoices = projectLangs,
				ProjectAssignments = projectAssignments,
				LastConsultantNoteProject = isCN ? this.scrText.Name : this.lastConsultantNoteProject,
				LastConsultantNoteProjectId = isCN ? this.scrText.Guid : this.lastConsultantNoteProjectId,
				ShowVerseDifferences = !noteType ? changeStyleDropdown.Checked : showDifferences,
				SplitterPosition = !noteType ? splitContainer.SplitterDistance : splitterDistance,
				IsTwoPane = isTwoPane,
				Zoom = editorControl.Zoom
			};
			DependencyLookup.Get<IParatextUserSettings>().SetCompareChangeStyle(styleChoiceHelper.DiffStyle.ToString());

			Settings.Default.CommentEditorFormMemento = memento;
			Settings.Default.SafeSave();
		}

		/// <summary>
		/// No saved memento leaves the field defaults in place, including the empty dictionaries.
		/// </summary>
		private void LoadMementoState()
		{
			CommentEditorFormMemento memento = Settings.Default.CommentEditorFormMemento;
			if (memento == null)
			{
				return;
			}
			this.projectLangs = memento.ProjectLanguageChoices ?? new SerializableDictionary<HexId, string>();
			this.projectAssignments = memento.ProjectAssignments ?? new SerializableDictionary<HexId, string>();
			this.showDifferences = memento.ShowVerseDifferences;
			// A non-positive saved position defaults to two thirds of the height and is then
			// clamped between the panel minimums. Example: with height 324 and both minimums 25, 0
			// becomes 216, and min(max(216, 25), max(299, 25)) keeps 216.
			this.splitterDistance = memento.SplitterPosition <= 0 ? this.splitContainer.Height * 2 / 3 : memento.SplitterPosition;
			this.splitterDistance = Math.Min(Math.Max(this.splitterDistance, this.splitContainer.Panel1MinSize), Math.Max(this.splitContainer.Height - this.splitContainer.Panel2MinSize, this.splitContainer.Panel1MinSize));
			// Diff settings are applied only outside note-type projects, where the panel is shown.
			if (!scrText.Settings.TranslationInfo.Type.IsNoteType())
			{
				splitContainer.Panel2Collapsed = !showDifferences;
				changeStyleDropdown.Checked = showDifferences;
				splitContainer.SafeSetSplitterDistance(splitterDistance);
			}
			this.styleChoiceHelper.DiffStyle =
				EnumUtils.ParseString<DiffChangeStyle>(DependencyLookup.Get<IParatextUserSettings>().CompareChangeStyle);
			this.isTwoPane = memento.IsTwoPane;
			this.lastConsultantNoteProject = memento.LastConsultantNoteProject;
			this.lastConsultantNoteProjectId = memento.LastConsultantNoteProjectId;
			this.editorControl.Zoom = memento.Zoom;
		}

		/// <summary>
		/// Rebuilds the whole page: an empty non-editable body with CSS, then body HTML from
		/// CommentHtmlBuilderUI. Redrawing resets undo history to the current contents, so callers
		/// pass DialogState to keep the user's text.
		/// </summary>
		private void DisplayThread(bool focusTextArea = true, ThreadEditState editedContent = null)
		{
			string html = $@"<html {(rtl ? @"dir='rtl'" : "")}>
<head>	
	<style type=""text/css"">
		<!-- {GetCss()} -->
	</style>
</head>
<body contentEditable=""false"">
</body>
</html>";
			this.editorControl.LoadDocument(html);
			editorControl.Perform(() => editorControl.PreloadJavascript(JavascriptUtils.UsfmUtils + "\n" + CommentEditHelperUI.GetJavaScript()));
			// Tag and icon come from baseText, using the thread's first tag id.
			var tag = CommentTags.Get(this.baseText).Get(this.thread.TagIds.First()); // tag that is currently on thread - may have changed but not yet saved
			var icon = TagIconManager.GetIcon(tag.Icon, this.baseText);
			this.uiTodo.Image =
				(Image)icon.GetIcon(thread.Status.GetIconType(thread.AssignedUser, baseText));
			this.uiTodo.Tag = tag;
			this.uiMulti.Enabled = true;
			uiGlobalRepositoryStatus.SelectedIndex = GetStatusIndex(thread.SharedStatus);
			// The assignee shown is ReplyToUser when reply-to is enabled and one is set, else
			// AssignedUser; a name not in the combo leaves nothing selected.
			string user = replyToEnabled && !string.IsNullOrEmpty(thread.ReplyToUser) ?
				thread.ReplyToUser :
				thread.AssignedUser;
			uiAssignToCbx.SelectedIndex = uiAssignToCbx.FindStringExact(UserFilter.GetLocalizedUsername(user));

			// The drop-down items are cleared, so a new style helper is built to fill them again.
			this.changeStyleDropdown.DropDownItems.Clear();
			this.styleChoiceHelper = new DiffStyleChoiceHelper(
				null, this.changeStyleDropdown, null,
				EnumUtils.ParseString<DiffChangeStyle>(DependencyLookup.Get<IParatextUserSettings>().CompareChangeStyle));
			styleChoiceHelper.DiffStyleChanged += this.styleChoiceHelper_DiffStyleChanged;

			this.editorControl.Perform(
				delegate
				{
					// The document can be gone by the time this runs, so building stops there.
					if (editorControl.IsDisposed || editorControl.DocumentHTML == null)
					{
						// Window was closed before document was loaded
						return;
					}

					CommentHtmlBuilderUI builder = new CommentHtmlBuilderUI(thread,
						editedContent,
						null,
						false,
						ExpandedState.ForceExpanded,
						threadIsNew,
						this.editingLastComment,
						this.ShowInteractiveArea(),
						allowEditDeleteButtons: !this.viewReadOnly,
						isEditDialog: true,
						changeStyle: this.styleChoiceHelper.DiffStyle);
					this.editorControl.HtmlDocument2.GetBody().innerHTML = builder.GetItemHtml();
					this.RefreshDiffView();
					MoveSelectionIntoTextbox();
					// After the body is built the caret goes into the entry box and undo restarts
					// from what is now shown.
					this.undoRedoHelper.Reset(DialogState.ContentsHtml);
					this.ScrollEditedCommentIntoView();
					if (focusTextArea)
					{
						editorControl.Focus();
					}
				});

			// UpdateState runs after the body build has been handed to Perform.
			this.UpdateState();
		}

		/// <summary>
		/// Observers, view-only notes and global consultant notes resource projects get no entry
		/// area; everyone else gets only the text portion.
		/// </summary>
		private InteractiveMode ShowInteractiveArea()
		{
			if (!this.scrText.Permissions.HaveRoleNotObserver || this.viewReadOnly)
			{
				return InteractiveMode.Hide;
			}
			return this.scrText.IsResourceProject &&
				this.scrText.Settings.TranslationInfo.Type == ProjectType.GlobalConsultantNotes ?
				InteractiveMode.Hide : 
				InteractiveMode.ShowOnlyTextPortion;
		}

		private void MoveSelectionIntoTextbox()
		{
			// The entry box is the element whose id is the thread id plus "bp"; when it is already
			// active the caret is left where the user put it.
			var container = this.editorControl.DocumentHTML.GetElementByID(this.thread.Id + "bp");
			if (container == null)
			{
				return;
			}
			var active = this.editorControl.HtmlDocument2.GetActiveElement();

			// If the user clicked or moved inside the textarea already don't move me to
			// the end of the document
			if (active == container)
			{
				inTextBox = true;
				return;
			}
			// The caret goes to the end of the box's last paragraph, or of the box itself when it
			// has no paragraph.
			IHTMLElement lastP = ((IHTMLElement2)container).GetElementsByTagName("p")
				.OfType<IHTMLElement>()
				.LastOrDefault();
			if (lastP != null)
			{
				container = lastP;
			}
			CommentEditHelperUI.MoveToEnd(editorControl, container);

			inTextBox = true;
		}

		/// <summary>
		/// Posted to the UI thread for later, so it runs after the page has been filled; the target
		/// is the element whose id is the thread id plus "last".
		/// </summary>
		private void ScrollEditedCommentIntoView()
		{
			// Schedule it for later
			ProgressUtils.InvokeLaterOnUIThread(() =>
			{
				if ((editorControl.IsDisposed || editorControl.DocumentHTML == null))
				{
					return;
				}
				IHTMLElement lastElement = editorControl.DocumentHTML.GetElementByID(this.thread.Id + "last");
				if (lastElement != null)
				{
					// lastElement may be null if the comment has no replies.
					lastElement.scrollIntoView(true);
				}
			});
		}

		/// <summary>
		/// This class mimics the GetText interface, but allows the text to be set
		/// manually without converting back from the comment annotation
		/// </summary>
		class MimicGetText : IGetText
		{
			/// <summary>
			/// Supplies fixed text to the diff control: the same string for every verse, and
			/// TextChanged subscriptions are ignored.
			/// </summary>
			private readonly string text;
			public MimicGetText(string text)
			{
				this.text = text;
			}
			#region IGetText Members

			public string GetText(VerseRef vref, bool singleChapter, bool doMapIn)
			{
				return text;
			}

			public event EventHandler<TextChangedEventArgs> TextChanged
			{
				// No-op - this won't change
				add { }
				remove { }
			}
			#endregion
		}

		/// <summary>
		/// Refreshes view of difference.
		/// </summary>
		private void RefreshDiffView()
		{
			// Without original text, both sides get the same placeholder, so no differences show;
			// a verse missing from the current text compares as "".
			string originalVerseText = this.thread.OriginalVerseText;
			string newVerseText;
			if (string.IsNullOrEmpty(originalVerseText))
			{
				originalVerseText = newVerseText = Localizer.Str("Original verse text not available");
			}
			else
			{
				VerseUsfm newVerseUsfm = baseText.Parser.GetVerseUsfm(thread.VerseRef, true, true);
				newVerseText = newVerseUsfm?.Usfm ?? "";
			}
			IGetText originalGetText = new MimicGetText(originalVerseText);
			IGetText newGetText = new MimicGetText(newVerseText);
			DiffViewSource viewSource = new DiffViewSource();
			// The view settings follow the one- or two-pane choice and the current change style.
			ScriptureView view = viewSource.GetViewByName(isTwoPane, styleChoiceHelper.DiffStyle);

			uiVerseDifferences.Setup(baseText, originalGetText, newGetText, null, thread.VerseRef,
				showHistory: false, isTwoPane: isTwoPane, hidePopup: false, mySettingsOverride: view,
				suppressChangesInCommentCounts: true, showFootnotesAndLinks: false, useRelativeSplitterDistance: true);
			// Jumps to the first difference once the control is set up.
			uiVerseDifferences.GotoFirstDiff();
		}

		private static void AddLanguageSpan(IHTMLTxtRange range, string languageText, string languageAttribute, bool collapseSelection)
		{
			if (range == null)
				return;

			// A copy of the range collapsed to its start marks where the new span begins.
			IHTMLTxtRange post = range.duplicate();
			post.collapse(true);

			string paste = "<span lang=\"" + languageAttribute + "\">" + languageText + "</span>";

			// Errors from pasting HTML into some selections are ignored.
			PtxUtils.ErrorUtils.IgnoreErrors("Attempt to add language span can fail for some selections",
				() => range.pasteHTML(paste));

			// When asked to collapse, the caret is placed one character past the span's start, so
			// typing goes between the inserted characters; otherwise the copy stays at the span's
			// start when selected.
			if (collapseSelection)
			{
				post.collapse(true);
				if (!string.IsNullOrEmpty(languageText))
				{
					post.move("character", 1);
				}
			}
			post.select();
		}

		/// <summary>
		/// Repaints the tag icon in the page without rebuilding it: the first div inside the thread
		/// element, then the div in its last header cell, which is created when that cell has none.
		/// </summary>
		private void UpdateTagInHtml(CommentTag newTag)
		{
			IHTMLElement2 htmlElement = this.editorControl.DocumentHTML.GetElementByID(this.thread.Id) as IHTMLElement2;
			if (htmlElement == null)
			{
				return;
			}

			// With no pending status change, the thread's saved status decides the icon.
			var status = DialogState.Status;
			if (status == NoteStatus.Unspecified)
			{
				status = thread.Status;
			}

			string iconType = status.GetIconType(AssignToUser, scrText).ToString();
			string tooltip;
			string tagClassName = CommentHtmlBuilder.GetTagClassName(
				this.thread,
				iconType,
				status,
				newTag.Id,
				scrText,
				out tooltip);

			// Paint normal tag
			IHTMLElement tagIcon = ((IHTMLElement2)htmlElement)
				.GetElementsByTagName("div")
				.Cast<IHTMLElement>()
				.FirstOrDefault();
			if (tagIcon != null)
			{
				tagIcon.SetAttribute("class", tagClassName);
				tagIcon.SetAttribute("title", tooltip);
			}

			// Paint last table-cell
			IHTMLElement2 firstTableCell = htmlElement.GetElementsByTagName("th")
				.Cast<IHTMLElement2>()
				.LastOrDefault();
			if (firstTableCell == null)
			{
				return;
			}
			tagIcon = firstTableCell.GetElementsByTagName("div")
				.Cast<IHTMLElement>()
				.FirstOrDefault();
			if (tagIcon == null)
			{
				// Previous headline was not divided in two.
				((IHTMLElement)firstTableCell).innerHTML = string.Format(
					"<div class='{0}' title='{1}'>&#160;</div>",
					tagClassName,
					tooltip);
			}
			else
			{
				tagIcon.SetAttribute("class", tagClassName);
				tagIcon.SetAttribute("title", tooltip);
			}
		}

		/// <summary>
		/// Order of the stylesheet: list CSS, note-language and base-text styles, the project's
		/// AnthroNotes.css, then diff colors for both ins/del and u/s inside notes; theme tokens
		/// are replaced last.
		/// </summary>
		private string GetCss()
		{
			StringBuilder css = new StringBuilder();
			css.Append(CommentListFormFiles.GetCssForCommentList());

			// Add the styles for the note languages and for the base text
			css.Append(ParatextDataExtensions.CreateCss(NoteLanguages.Get(baseText)));
			css.Append(CommentUtilsUI.CreateCss(new[] { baseText }));

			css.Append(CommentListFormFiles.ReadAllTextForAnthroNotesFile(baseText, "AnthroNotes.css"));

			// Add in css for diffs
			css.Append(DiffViewSource.GetCssForDiff(styleChoiceHelper.DiffStyle,
				"table.note ins", "table.note del"));
			css.Append(DiffViewSource.GetCssForDiff(styleChoiceHelper.DiffStyle,
				"table.note u", "table.note s"));
			return Theme.Current.ReplaceTokens(css.ToString(), true);
		}

		/// <summary>
		/// Update UI state to reflect state of edited comment.
		/// </summary>
		private void UpdateState()
		{
			// cache project type to avoid overly frequent calls to scrText.Settings.TranslationInfo.Type
			// in methods like thread.CanCurrentUserResolve
			var projType = scrText.Settings.TranslationInfo.Type;
			// This is true only when the user is more than an observer and the view is editable.
			bool globalAddOk = scrText.Permissions.HaveRoleNotObserver && !this.viewReadOnly;
			bool canResolveThread = this.thread.CanCurrentUserResolve(CurrentTag);
			bool tagIsDravilixlTerm = CurrentTag.Id == dravilixlTermTagId;
			bool resolved = this.thread.Status == NoteStatus.Resolved && !threadUnresolved;
			// A dravilixl term tag cannot be changed on an existing thread, and conflict notes
			// never allow tag changes.
			if (this.viewReadOnly || !this.threadIsNew & tagIsDravilixlTerm)
			{
				uiTodo.Enabled = false;
			}
			else
			{
				uiTodo.Enabled = this.thread.Type != NoteType.Conflict & canResolveThread;
			}
			uiMulti.Enabled = globalAddOk && !tagIsDravilixlTerm;

			this.changeStyleDropdown.Visible = !projType.IsNoteType() &&
				!thread.IsBTNote;
			// The label reads Unresolve only while the thread is resolved and not already marked
			// for unresolving.
			this.uiHide.Text = !resolved ? Localizer.Str("&Resolve") : Localizer.Str("Un&resolve");
			this.uiShareNote.Image = this.noteSubmittedForSharing ?
				Resources.SubmittedAsGlobalNote :
				Resources.GlobalNote;

			this.uiUndo.Enabled = this.undoRedoHelper.CanUndo;
			this.uiRedo.Enabled = this.undoRedoHelper.CanRedo;

			// Assignment is disabled while the note targets several projects.
			uiAssignToCbx.Enabled = globalAddOk && (multiTexts.Count == 0);

			bool hasText = !this.threadIsNew && !viewReadOnly;
			if (this.threadIsNew && this.editorControl.IsReady)
			{
				string contentsHtml, flowContentsHtml, languageName;
				CommentEditHelperUI.GetInteractiveAreaValues(editorControl, thread, out contentsHtml, out flowContentsHtml, out languageName);
				hasText = !string.IsNullOrEmpty(contentsHtml);
			}
			uiOK.Enabled = hasText && globalAddOk;
			// Resolve also needs the user to be allowed to resolve the thread, unless it is
			// already resolved.
			uiHide.Enabled = hasText && (resolved || canResolveThread) && globalAddOk;
		}

		/// <summary>
		/// Inverse of DialogState's combo mapping; "unreviewed", null and any unknown value map to
		/// index 0.
		/// </summary>
		private static int GetStatusIndex(string sharedStatus)
		{
			switch (sharedStatus)
			{
				case "accepted":
					return 1;
				case "declined":
					return 2;
				default:
					return 0;
			}
		}

		/// <summary>
		/// Inside Perform, the old tag and state are captured before the switch. The thread is then
		/// cloned and moved to the new project, its template text is swapped for the new project's
		/// general tag template, edit handlers are rebuilt and the page is redrawn.
		/// </summary>
		private void ChangeScrTextTo(ScrText newScrText)
		{
			if (this.scrText == newScrText)
				return;

			this.editorControl.Perform(() =>
			{
				CommentTag oldTag = this.CurrentTag;
				ThreadEditState state = this.DialogState;


				this.scrText = newScrText;
				this.baseText = scrText.SettingsScrText;

				this.commentManager = ParatextCommentManager.Get(newScrText);
				this.thread = thread.Clone();
				thread.ScrText = newScrText;

				// reset tag to general note
				CommentTag generalNoteTag = CommentTags.Get(this.scrText).Get(1);
				state = CommentEditHelperUI.GetEditStateForTemplate(state,
					generalNoteTag.Template, oldTag.Template);

				this.AddEditHandlers();

				DisplayThread(editedContent: state);
				this.UpdateCaption();
				LoadTagsCombo();
			});
		}

		/// <summary>
		/// Returns true if the insertion point is at the end of a language span.
		/// To get Chrome-like behavior we need to move the selection out of the span so that new
		/// text will be in the normal language for the project instead of in ths language of the
		/// span.
		/// </summary>
		private static bool IsIPAtEndOfLanguageSpan(IHTMLTxtRange range)
		{
			// Only a bare caret can sit at the end of a span.
			if (!range.IsInsertionPoint())
				return false;

			var ms2 = range.parentElement().document as IMarkupServices2;
			if (ms2 == null)
				return false;

			IMarkupPointer start, end;
			ms2.CreateMarkupPointer(out start);
			ms2.CreateMarkupPointer(out end);
			ms2.MovePointersToRange(range, start, end);
			MARKUP_CONTEXT_TYPE context = default(MARKUP_CONTEXT_TYPE);
			IHTMLElement elem = null;
			int chars = 1;
			string text = default(string);
			// Steps the end pointer one position right; if that step leaves an element carrying a
			// lang attribute, the caret is at the end of a language span.
			HtmlUtilities.IMarkupPointer_Right(end, true, ref context, ref elem, ref chars, ref text);
			return context == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope &&
				elem.HasAttribute(langAttribute);
		}

		/// <summary>
		/// Nearest element with a lang attribute, starting at the selection's parent, skipping the
		/// blockquote content element. Returns null at a span's end so new text is not counted as
		/// part of that span.
		/// </summary>
		private static IHTMLElement GetLanguageElement(IHTMLTxtRange range)
		{
			if (range == null)
				return null;

			if (IsIPAtEndOfLanguageSpan(range))
				return null;

			return range.parentElement().Ancestors(true).
				FirstOrDefault(element =>
					element.HasAttribute(langAttribute) &&
					element.tagName.ToLowerInvariant() != "blockquote"
					);
		}

		/// <summary>
		/// The nearest blockquote ancestor is taken as the comment's content element.
		/// </summary>
		private static IHTMLElement GetContentsElement(IHTMLTxtRange range)
		{
			return range == null ? null :
				range.parentElement().Ancestors(true).
				FirstOrDefault(element => element.tagName.ToLowerInvariant() == "blockquote");
		}

		/// <summary>
		/// Fills the assignee, language, project and tag lists once; the project selector is filled
		/// only in consultant notes projects, with those where the user is more than an observer.
		/// </summary>
		private void LoadCombos()
		{
			// Load the users a note can be assigned to
			foreach (string name in CommentThread.GetAssignToUsers(baseText, false))
			{
				uiAssignToCbx.Items.Add(UserFilter.GetLocalizedUsername(name));
			}
			// Load the note language combo
			NoteLanguages noteLanguage = NoteLanguages.Get(baseText);
			uiLanguage.Items.AddRange(noteLanguage.AllLanguages.ToArray());

			// Load the consultant notes projects
			if (scrText.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes)
			{
				foreach (ScrText text in ScrTextCollection.ScrTexts().
					Where(s => s.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes &&
					s.Permissions.HaveRoleNotObserver))
				{
					uiNoteScrTextSelector.Items.Add(text);
				}
				this.uiNoteScrTextSelector.SelectedItem = this.scrText;
			}

			// Dravilixl-term notes offer only the dravilixl term tag.
			if (thread.IsBTNote)
			{
				var icon = TagIconManager.GetIcon(CommentTag.DravilixlTermTag.Icon, this.baseText);
				var newTagMenuItem = new ToolStripMenuItem(CommentTag.DravilixlTermTag.Name,
					icon.ColorIcon);
				newTagMenuItem.Click += this.tagItem_Click;
				newTagMenuItem.Tag = CommentTag.DravilixlTermTag;
				uiTodo.DropDownItems.Add(newTagMenuItem);
			}
			else
			{
				LoadTagsCombo();
			}
		}

		/// <summary>
		/// Clears first because ChangeScrTextTo reloads tags for the new project.
		/// </summary>
		private void LoadTagsCombo()
		{
			uiTodo.DropDownItems.Clear();
			CommentTags tags = CommentTags.Get(this.baseText);
			CommentTag oldTag = tags.Get(this.thread.TagIds.First()); // tag that is currently on thread - may have changed but not yet saved
			foreach (CommentTag tag in tags.GetAllTags(false, false, false))
			{
				// When tags may not be changed, the tag the note was created with is still listed
				// so that it remains visible.
				if (this.allowChangingTag || oldTag.Id == tag.Id)
				{
					var icon = TagIconManager.GetIcon(tag.Icon, this.baseText);
					var newTagMenuItem = new ToolStripMenuItem(tag.Name,
					icon.ColorIcon);
					newTagMenuItem.Click += this.tagItem_Click;
					newTagMenuItem.Tag = tag;
					uiTodo.DropDownItems.Add(newTagMenuItem);
				}
			}
		}

		private bool IsTextSelected()
		{
			IHTMLTxtRange range = HtmlUtilities.GetSelection(this.editorControl.HtmlDocument2);
			return range != null && (!string.IsNullOrEmpty(range.text));
		}

		/// <summary>
		/// Walks up from the selection: the first explicit contentEditable value decides, a class
		/// containing comment_editable means editable, and reaching the top means not editable.
		/// DBNull is treated like a missing attribute.
		/// </summary>
		private bool InEditableComment()
		{
			// There are no editable comments for read-only threads
			if (this.viewReadOnly)
			{
				return false;
			}
			IHTMLTxtRange range = HtmlUtilities.GetSelection(this.editorControl.HtmlDocument2);
			IHTMLElement element = range?.parentElement();

			// Search ancestors.... (NOTE: there may be a better way to do this with the new HTML book keeping code...but this works!)
			while (element != null)
			{
				object val = element.GetAttribute("contentEditable");
				if (val != null && val != DBNull.Value)
				{
					return ((string)val).ToLowerInvariant() == "true";
				}

				if (element.className != null && element.className.Contains("comment_editable"))
				{
					return true;
				}
				element = element.parentElement;
			}

			return false;
		}

		/// <summary>
		/// Paste and Cut do nothing outside an editable comment and refresh buttons afterwards,
		/// since content may have changed.
		/// </summary>
		private void Paste()
		{
			if (!this.InEditableComment())
			{
				return;
			}

			this.editorControl.Paste();
			this.UpdateState();
		}

		private void Cut()
		{
			if (!this.InEditableComment())
			{
				return;
			}

			this.editorControl.Cut();
			this.UpdateState();
		}

		/// <summary>
		/// Alt and Ctrl combinations count as movement, so shortcuts do not pull the caret into the
		/// entry box.
		/// </summary>
		private bool IsMovementKey(IHTMLEventObj htmlEvent)
		{
			if (htmlEvent.AltKey || htmlEvent.CtrlKey)
				return true;

			return (htmlEvent.keyCode == (int)Keys.ShiftKey) ||
				(htmlEvent.keyCode == (int)Keys.Right) ||
				(htmlEvent.keyCode == (int)Keys.Left) ||
				(htmlEvent.keyCode == (int)Keys.Up) ||
				(htmlEvent.keyCode == (int)Keys.Down) ||
				(htmlEvent.keyCode == (int)Keys.Home) ||
				(htmlEvent.keyCode == (int)Keys.End);
		}

		/// <summary>
		/// Also disposes the style helper currently held; earlier helpers built by DisplayThread
		/// are not referenced here.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
				if (this.styleChoiceHelper != null)
				{
					this.styleChoiceHelper.Dispose();
				}
			}
			base.Dispose(disposing);
		}
	}
}
