// Stand-in for the host program's multi-pane Scripture editor: one pane, no secondary panes.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Adaptor;
using Paratext.Data;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;
using quavitra;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// The panes of the Scripture editor. Stand-in for the host's multi-pane editor: one pane shows the text
	/// in the view; the secondary panes of the host (notes, sidebars) are not rebuilt, so no view offers one.
	/// </summary>
	public class UsfmMultiPaneControl : UserControl, UsfmPane
	{
		private readonly UsfmSinglePaneControl primaryPane;
		private readonly Button taskButton = new Button { Visible = false, AutoSize = true, Text = "…", Dock = DockStyle.Top };
		private readonly List<AnnotationSource> annotationSources = new List<AnnotationSource>();
		private ScriptureEditorControl editor;
		private double zoom = 1;

		public UsfmMultiPaneControl()
		{
			primaryPane = new UsfmSinglePaneControl(this) { Dock = DockStyle.Fill };
			Controls.Add(primaryPane);
			// The button is added after the pane, so WinForms docks it first: it takes the top
			// edge and the filling pane gets the rest of the control.
			Controls.Add(taskButton);
			// Each pane event is raised again with this control as the sender, so listeners never
			// see the inner pane as the source.
			taskButton.Click += (s, e) => TaskButtonClicked?.Invoke(this, e);
			primaryPane.ReferenceChanged += (s, e) => ReferenceChanged?.Invoke(this, e);
			primaryPane.SelectionChanged += (s, e) => SelectionChanged?.Invoke(this, e);
			primaryPane.UsfmChanged += (s, e) => UsfmChanged?.Invoke(this, e);
			primaryPane.FocusNotify += (s, e) => FocusNotify?.Invoke(this, e);
			primaryPane.CreateContextMenu += (s, e) => CreateContextMenu?.Invoke(this, e);
			primaryPane.LinkClicked += (s, e) => LinkClicked?.Invoke(this, e);
			// Only Ctrl+C, Ctrl+X and Ctrl+V keydowns are acted on (see HtmlEditor_HtmlEvent); the
			// pane handles all other page events itself.
			primaryPane.HtmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;
		}

		/// <summary>Shows the project's text in the view from now on.</summary>
		public void Setup(ScriptureEditorControl scriptureEditor, ScrText scrText, ScriptureView view)
		{
			editor = scriptureEditor;
			// The pane is given this control's own list object, so later inserts and removals here
			// change the pane's list directly. ShowNotes reads back from the pane, so the pane
			// keeps its current note setting.
			primaryPane.Setup(scrText, view, annotationSources, ShowNotes);
			// Raised because UserCanEdit depends on the view's Editable flag, which the new view
			// may change.
			EditableChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>Sets the text the loader has loaded: where it starts and whether it may be changed.</summary>
		internal void SetLoadedText(VerseRef baseReference, bool editable, string usfm)
		{
			// BaseReference and TextEditable must be set before SetSource, because SetSource
			// rebuilds the page at once and sets design mode from UserCanEdit, which reads
			// TextEditable.
			primaryPane.BaseReference = baseReference;
			primaryPane.TextEditable = editable;
			primaryPane.SetSource(usfm, FormattedEditorControl.SetSourceProperties.None);
			// Needed even after SetSource: SetSource keeps Edited true when it was already true
			// and the new source is non-null, so a reload after typing would still count as
			// edited.
			primaryPane.ClearEdited();
			EditableChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>Whether the text was typed into since it was loaded or saved.</summary>
		internal bool Edited => primaryPane.Edited;

		internal void ClearEdited() => primaryPane.ClearEdited();

		#region Panes

		/// <summary>
		/// With a single pane, the active, primary and focused panes are all the same object.
		/// </summary>
		public UsfmSinglePaneControl ActivePaneControl => primaryPane;

		public UsfmSinglePaneControl GetPrimaryView() => primaryPane;

		public ScriptureView View => primaryPane.View;

		public ScriptureView FocusedPaneView => primaryPane.View;

		/// <summary>
		/// Returns false for every category, so callers never find a secondary pane.
		/// </summary>
		public bool HasSecondaryView(SecondaryViewCategories category) => false;

		public bool IsSecondaryViewShowing(SecondaryViewCategories category) => false;

		/// <summary>
		/// Since nothing is ever showing, this always asks SetSecondaryView to show the pane, and
		/// that method does nothing.
		/// </summary>
		public void ToggleSecondaryView(SecondaryViewCategories category) => SetSecondaryView(category, !IsSecondaryViewShowing(category));

		/// <summary>No view offers a secondary pane, so there is none to show.</summary>
		public void SetSecondaryView(SecondaryViewCategories category, bool shown)
		{
		}

		/// <summary>
		/// Null and the index -1 below are what callers get for a pane that is not there.
		/// </summary>
		public UsfmSinglePaneControl GetSecondaryView(SecondaryViewCategories category) => null;

		public int GetSecondaryViewIndex(SecondaryViewCategories category) => -1;

		public void ReloadSecondaryPane(SecondaryViewCategories category)
		{
		}

		/// <summary>
		/// These arrays start empty and are only stored; no shown member reads them.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double[] SecondaryViewZooms { get; set; } = new double[0];

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool[] SecondaryViewCollapsed { get; set; } = new bool[0];

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double[] SecondaryViewProportions { get; set; } = new double[0];

		/// <summary>Share of the width (height) a secondary pane beside (below) the primary pane gets.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double DefaultVerticalSplitterRatio { get; set; } = 0.5;

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double DefaultHorizontalSplitterRatio { get; set; } = 0.5;

		/// <summary>
		/// The button is hidden when the control is built, so it appears only after a call with
		/// visible set to true.
		/// </summary>
		public void SetTaskButtonState(bool visible, bool rightToLeft)
		{
			taskButton.Visible = visible;
			taskButton.RightToLeft = rightToLeft ? RightToLeft.Yes : RightToLeft.No;
		}

		#endregion

		#region Display settings

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double Zoom
		{
			get => zoom;
			set
			{
				zoom = value;
				// The value goes to the pane's editor. The pane builds its page CSS from the
				// editor's zoom and uses 1 when that zoom is zero or less.
				primaryPane.HtmlEditor.Zoom = value;
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double FocusedPaneZoom
		{
			// Reads and writes the editor directly and skips the zoom field, so after a set here
			// Zoom can return an older value.
			get => primaryPane.HtmlEditor.Zoom;
			set => primaryPane.HtmlEditor.Zoom = value;
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ShowNotes ShowNotes
		{
			get => primaryPane.ShowNotes;
			// The pane's setter drops its cached converter and schedules a rebuild, so the new
			// note setting shows on the next timer tick.
			set => primaryPane.ShowNotes = value;
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool KeyboardZoomEnabled { get; set; } = true;

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool EnableDragAndDrop { get; set; }

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool UseMarkerPopup { get; set; }

		/// <summary>
		/// True only when the loaded text is editable, a view is set and that view is editable.
		/// </summary>
		public bool UserCanEdit => primaryPane.UserCanEdit;

		/// <summary>Whether the editor holds the write lock of the text shown.</summary>
		public bool LockHeld { get; internal set; } = true;

		/// <summary>
		/// A new wrapper is returned on each read, and null until Setup has supplied a view.
		/// </summary>
		public EditOps EditOps => primaryPane.View == null ? null : new PaneEditOps(primaryPane);

		public SelectionStyleTags SelectionStyleTags => primaryPane.SelectionStyleTags;

		#endregion

		#region Annotations

		public void AddAnnotationSource(AnnotationSource annotationSource) => InsertAnnotationSource(annotationSource, annotationSources.Count);

		public void InsertAnnotationSource(AnnotationSource annotationSource, int index)
		{
			// An index past the end is clamped to an append: with 2 sources, index 5 inserts at 2.
			// A negative index reaches List.Insert unchanged, and that throws
			// ArgumentOutOfRangeException.
			annotationSources.Insert(Math.Min(index, annotationSources.Count), annotationSource);
			// Setup is rerun with the pane's own text and view. This clears the cached converter,
			// so the next rebuild uses the new list. It also rebuilds the edit handlers.
			primaryPane.Setup(primaryPane.ScriptureText, primaryPane.View, annotationSources, ShowNotes);
		}

		public void RemoveAnnotationSource(AnnotationSource annotationSource)
		{
			// The pane shares this list, so its own Remove finds nothing left to remove. The
			// pane's call still drops its cached converter.
			annotationSources.Remove(annotationSource);
			primaryPane.RemoveAnnotationSource(annotationSource);
		}

		/// <summary>
		/// A delay of 0 becomes a 1 ms timer interval, so the page is rebuilt on the next tick and
		/// not inside this call.
		/// </summary>
		public void RefreshAnnotations() => primaryPane.ReformatLater();

		#endregion

		#region UsfmPane

		public VerseRef BaseReference => primaryPane.BaseReference;

		public VerseRef Reference
		{
			// With no view this returns an empty VerseRef, not BaseReference.
			get => primaryPane.View == null ? new VerseRef() : primaryPane.Reference;
			// Moves the caret to the start of the verse, with nothing selected and without taking
			// focus.
			set => SetSelection(value, 0, 0, false, true);
		}

		public bool ReformattingInProgress => primaryPane.ReformattingInProgress;

		public object Usfm
		{
			get => primaryPane.Usfm;
			set => primaryPane.Usfm = value;
		}

		public XmlDocument LoadedUsx
		{
			get => primaryPane.LoadedUsx;
			set => primaryPane.LoadedUsx = value;
		}

		public Dictionary<string, Annotation> LastAnnotationsMap
		{
			get => primaryPane.LastAnnotationsMap;
			set => primaryPane.LastAnnotationsMap = value;
		}

		public void SetSource(object source, FormattedEditorControl.SetSourceProperties properties, XmlDocument convertedUsx = null,
			Dictionary<string, Annotation> annotationsMap = null)
		{
			primaryPane.SetSource(source, properties, convertedUsx, annotationsMap);
		}

		public ScriptureSelection Selection => primaryPane.Selection;

		public bool SetSelection(VerseRef verseRef, int offset, int length, bool allowPaneFocus, bool scrollIntoView)
		{
			// The result says whether the verse was found and its position matched exactly.
			// scrollIntoView is not used.
			bool selected = primaryPane.SetSelection(verseRef, offset, length);
			if (allowPaneFocus)
				primaryPane.Focus();
			return selected;
		}

		/// <summary>The page is not laid out, so there is nothing to scroll.</summary>
		public void ScrollSelectionIntoView()
		{
		}

		public bool SelectItemByGuid(Guid guid, bool atStart = true) => primaryPane.SelectItemByGuid(guid, atStart);

		public void SetFocus() => primaryPane.Focus();

		/// <summary>Runs the action once the text is shown.</summary>
		public void Perform(ThreadStart action) => primaryPane.Perform(() => action());

		/// <summary>Asks the editor to go to the selection (it may have to load another chapter).</summary>
		internal void GotoScriptureSelection(ScriptureSelection selection)
		{
			// The pane calls this when it has an owner, so the listener can load another chapter
			// before the selection is set.
			ScriptureSelectionGoto?.Invoke(this, new ScriptureSelectionGotoEventArgs(selection));
		}

		#endregion

		private void HtmlEditor_HtmlEvent(object sender, HtmlEventArgs e)
		{
			// Only keydowns with Ctrl held go on; every other event and unmodified key returns at
			// once.
			if (e.Event.EventType != "keydown" || !e.Event.CtrlKey)
				return;
			var args = new HandledEventArgs();
			if (e.Event.keyCode == 'C')
				BeforeCopy?.Invoke(this, args);
			else if (e.Event.keyCode == 'X')
				BeforeCut?.Invoke(this, args);
			else if (e.Event.keyCode == 'V')
				BeforePaste?.Invoke(this, args);
			// A listener that sets Handled stops the event from bubbling further in the page.
			if (args.Handled)
				e.Event.CancelBubble = true;
		}

		/// <summary>Cut, copy, paste and hex toggling in the pane; undo is the page's own.</summary>
		private sealed class PaneEditOps : EditOps
		{
			private readonly UsfmSinglePaneControl pane;

			public PaneEditOps(UsfmSinglePaneControl pane)
			{
				this.pane = pane;
			}

			/// <summary>
			/// False before a document has loaded, so cut and copy stay off while the page is
			/// empty.
			/// </summary>
			private bool HasSelection => pane.HtmlEditor.IsDocumentLoaded && pane.HtmlEditor.GetSelectionDetails().DoesSelectionRangeExist();

			public bool CanUndo => false;
			public bool CanRedo => false;
			public bool CanCut => pane.UserCanEdit && HasSelection;
			public bool CanCopy => HasSelection;
			/// <summary>
			/// Needs only some text on the clipboard; the pane's Paste decides how that text is
			/// inserted.
			/// </summary>
			public bool CanPaste => pane.UserCanEdit && Clipboard.ContainsText();

			public void Undo()
			{
			}

			public void Redo()
			{
			}

			public void Cut() => pane.HtmlEditor.Cut();
			public void Copy() => pane.HtmlEditor.Copy();
			public void Paste() => pane.Paste();
			/// <summary>
			/// Works on the pane's current selection through AltXHandler.
			/// </summary>
			public void ToggleHexValue() => AltXHandler.Handle(pane).ToggleHexValue();
		}

		public event EventHandler ReferenceChanged;
		public event EventHandler UsfmChanged;
		public event EventHandler SelectionChanged;
		public event EventHandler EditableChanged;
		public event EventHandler<FocusNotifyEventArgs> FocusNotify;
		public event EventHandler<CreateContextMenuEventArgs> CreateContextMenu;
		public event EventHandler<LinkClickedEventArgs> LinkClicked;
		public event EventHandler<ScriptureSelectionGotoEventArgs> ScriptureSelectionGoto;
		public event EventHandler<Guid> OpenSidebar;
		public event EventHandler TaskButtonClicked;
		/// <summary>
		/// BeforeCopy, BeforeCut and BeforePaste are raised only from Ctrl+C, Ctrl+X and Ctrl+V
		/// keydowns in the page, each with a fresh HandledEventArgs.
		/// </summary>
		public event HandledEventHandler BeforeCopy;
		public event HandledEventHandler BeforeCut;
		public event HandledEventHandler BeforePaste;
	}
}
