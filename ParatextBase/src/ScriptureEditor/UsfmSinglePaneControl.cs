// Stand-in for the host program's formatted Scripture editor (a whole editing engine, not rebuilt): a pane shows
// its USFM as simple XHTML paragraphs in the HTML editor, through the view converters; nothing is laid out or drawn.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Adaptor;
using Paratext.Base.ScriptureEditor.EditHandlers;
using Paratext.Base.StudyBible;
using Paratext.Data;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;
using quavitra;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// A pane of the Scripture editor. Stand-in for the host's formatted Scripture editor: the pane's USFM is
	/// shown as the XHTML its view gives (<see cref="ViewUsfmXhtmlConverter"/>) in the HTML editor the control
	/// hosts, and what is typed there is read back to USFM with the same converter. Selections are found in the
	/// page with markup pointers (<see cref="UsfmHtmlUtilitiesUI"/>). Nothing is laid out or drawn.
	/// </summary>
	public class UsfmSinglePaneControl : FormattedEditorControl, UsfmSelectable, EditHandlerContext
	{
		private readonly UsfmMultiPaneControl owner;
		private readonly Timer reformatTimer = new Timer();
		private readonly EditHandlerManager editHandlers;
		private List<AnnotationSource> annotationSources = new List<AnnotationSource>();
		private ScrText scrText;
		private ScriptureView view;
		private ShowNotes showNotes = ShowNotes.All;
		private UsfmXhtmlConverter converter;
		private object usfm;
		private bool pageEdited;
		private VerseRef lastReference;

		public UsfmSinglePaneControl(UsfmMultiPaneControl owner)
		{
			this.owner = owner;
			editHandlers = new EditHandlerManager(HtmlEditor);
			reformatTimer.Tick += (s, e) =>
			{
				reformatTimer.Stop();
				ReformatNow();
			};
			HtmlEditor.ContentChanged += (s, e) =>
			{
				if (ReformattingInProgress)
					return;
				pageEdited = true;
				UsfmChanged?.Invoke(this, EventArgs.Empty);
			};
			HtmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;
			HtmlEditor.BeforeNavigate += HtmlEditor_BeforeNavigate;
		}

		protected override HtmlEditorAdaptor CreateHtmlEditor() =>
			new HtmlEditorAdaptor(new HtmlEditorAdaptorOptions { FirefoxOptions = FirefoxOptions });

		/// <summary>Options of the editor the pane creates (null: the defaults).</summary>
		protected virtual FirefoxHtmlEditorOptions FirefoxOptions => null;

		/// <summary>Whether commands reach the pane only while it has the focus.</summary>
		public virtual bool CheckFocusOnPane => ContainsFocus;

		#region Setup and source

		/// <summary>Shows the project's text in the view from now on.</summary>
		public void Setup(ScrText scrText, ScriptureView view, List<AnnotationSource> annotationSources, ShowNotes showNotes)
		{
			this.scrText = scrText;
			this.view = view;
			this.annotationSources = annotationSources ?? new List<AnnotationSource>();
			this.showNotes = showNotes;
			converter = null;
			editHandlers.Clear();
			var markerDropdown = new MarkerDropdownEditHandler(this, HtmlEditor);
			editHandlers.Add(markerDropdown);
			if (scrText.Settings.IsStudyBibleAdditions)
				editHandlers.Add(StudyBibleEditHandler = new StudyBibleEditHandler(this, HtmlEditor, scrText, markerDropdown, this));
		}

		public ScrText ScriptureText => scrText;

		public ScriptureView View => view;

		/// <summary>The handler of study-Bible additions (in a study-Bible additions project only).</summary>
		internal StudyBibleEditHandler StudyBibleEditHandler { get; private set; }

		public ShowNotes ShowNotes
		{
			get => showNotes;
			set
			{
				showNotes = value;
				converter = null;
				ReformatLater();
			}
		}

		/// <summary>The reference the text shown starts at (the chapter loaded).</summary>
		public VerseRef BaseReference { get; set; }

		public ScrStylesheet ScrStylesheet => scrText?.ScrStylesheet(BaseReference.BookNum);

		/// <summary>Whether the text shown may be changed (the view and the loaded text allow it).</summary>
		internal bool TextEditable { get; set; }

		public override bool UserCanEdit => TextEditable && view != null && view.Editable;

		public override bool LockHeld => owner?.LockHeld ?? true;

		/// <summary>The USFM shown (or the study-Bible source object); what was typed in the page is included.</summary>
		public object Usfm
		{
			get
			{
				if (pageEdited && usfm is string && Converter != null && Converter.Reversible)
				{
					usfm = Converter.XhtmlToUsfm(HtmlEditor.GetDocumentSource(), usfm)?.ToString();
					pageEdited = false;
				}
				return usfm;
			}
			set => SetSource(value, SetSourceProperties.None);
		}

		/// <summary>Whether the text was typed into since it was last set.</summary>
		internal bool Edited { get; private set; }

		public void SetSource(object source, SetSourceProperties properties, XmlDocument convertedUsx = null, Dictionary<string, Annotation> annotationsMap = null)
		{
			usfm = source;
			pageEdited = false;
			Edited = (properties & SetSourceProperties.IsUserEdit) != 0 || (Edited && source != null);
			if (annotationsMap != null && Converter != null)
				Converter.LastAnnotationsMap = annotationsMap;
			ReformatNow();
			SourceChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>The text is as loaded again.</summary>
		internal void ClearEdited() => Edited = false;

		public XmlDocument LoadedUsx
		{
			get => Converter?.LastUsx;
			set
			{
				if (Converter != null)
					Converter.LastUsx = value;
			}
		}

		public Dictionary<string, Annotation> LastAnnotationsMap
		{
			get => Converter?.LastAnnotationsMap;
			set
			{
				if (Converter != null)
					Converter.LastAnnotationsMap = value;
			}
		}

		public void AddAnnotationSource(AnnotationSource source, int index = -1)
		{
			annotationSources.Insert(index < 0 || index > annotationSources.Count ? annotationSources.Count : index, source);
			converter = null;
		}

		public void RemoveAnnotationSource(AnnotationSource source)
		{
			annotationSources.Remove(source);
			converter = null;
		}

		private UsfmXhtmlConverter Converter
		{
			get
			{
				if (converter == null && scrText != null && view != null)
				{
					converter = new ViewUsfmXhtmlConverter(view, annotationSources, showNotes, scrText, BaseReference,
						scrText.ScrStylesheet(Math.Max(BaseReference.BookNum, 1)), scrText.Settings.Versification, scrText.Language.FontName,
						scrText.Language.FontFeatures, scrText.Language.HtmlLang, scrText.Language.FontSize, scrText.Directory,
						scrText.SettingsDirectory, scrText.Language.FootnoteCallers, scrText.Language.CrossReferenceCallers,
						scrText.RightToLeft, scrText.Settings.Vertical);
				}
				return converter;
			}
		}

		#endregion

		#region Reformatting

		public bool ReformattingInProgress { get; private set; }

		/// <summary>Whether the page may be rebuilt now (it may not while it is being rebuilt).</summary>
		public bool IsReformatEnabled() => !ReformattingInProgress;

		/// <summary>Rebuilds the page from the source now.</summary>
		public void ReformatNow()
		{
			if (ReformattingInProgress || Converter == null)
				return;
			reformatTimer.Stop();
			OnBeforeReformat();
			object source = Usfm;
			ReformattingInProgress = true;
			try
			{
				string body = Converter.UsfmToXhtml(source?.ToString() ?? "");
				HtmlEditor.LoadDocument("<html><head><style>" + Converter.GetCss(HtmlEditor.Zoom <= 0 ? 1 : HtmlEditor.Zoom, null) +
					"</style></head><body" + (scrText.RightToLeft ? " dir=\"rtl\"" : "") + ">" + body + "</body></html>");
				HtmlEditor.IsDesignMode = UserCanEdit;
				pageEdited = false;
			}
			finally
			{
				ReformattingInProgress = false;
			}
			OnAfterReformat();
		}

		public override void ReformatLater(int delay = 0)
		{
			reformatTimer.Stop();
			reformatTimer.Interval = Math.Max(delay, 1);
			reformatTimer.Start();
		}

		/// <summary>Runs the action once the page has loaded.</summary>
		public void Perform(Action action) => HtmlEditor.Perform(action);

		#endregion

		#region Selection

		/// <summary>The selection in USFM terms; null when the page has none.</summary>
		public UsfmSelection UsfmSelection
		{
			get
			{
				var range = HtmlEditor.IsDocumentLoaded ? HtmlUtilities.GetSelection(HtmlEditor.HtmlDocument2) : null;
				return range == null ? null : UsfmSelection.CreateFromTextRange(range);
			}
			set
			{
				if (value == null)
					return;
				SetSource(value.Before + value.Selection + value.After, SetSourceProperties.IsUserEdit);
				SelectUsfmRange(value.Before.Length, value.Selection.Length);
			}
		}

		/// <summary>The selection as a verse and offsets in the verse's USFM.</summary>
		public ScriptureSelection Selection
		{
			get
			{
				var selection = UsfmSelection;
				if (selection == null || scrText == null)
					return new ScriptureSelection(Reference, "", 0);
				selection.ConvertToScriptureSelection(scrText, BaseReference, out _, out ScriptureSelection scriptureSelection);
				return scriptureSelection;
			}
		}

		/// <summary>The verse the selection starts in.</summary>
		public VerseRef Reference
		{
			get
			{
				var selection = UsfmSelection;
				if (selection == null || scrText == null)
					return BaseReference;
				var tokens = UsfmToken.Tokenize(scrText, BaseReference.BookNum, selection.Before);
				var state = new ScrParserState(scrText, BaseReference);
				for (int i = 0; i < tokens.Count; i++)
					state.UpdateState(tokens, i);
				return state.VerseRef;
			}
		}

		/// <summary>Selects <paramref name="length"/> characters of the USFM from <paramref name="start"/>.</summary>
		public bool SelectUsfmRange(int start, int length)
		{
			var body = HtmlEditor.IsDocumentLoaded ? HtmlEditor.HtmlDocument2.GetBody() : null;
			if (body == null)
				return false;
			var startPointer = HtmlUtilities.GetStartPointer(body);
			bool exact = UsfmHtmlUtilitiesUI.SeekUsfmPosition(startPointer, start, null);
			var endPointer = HtmlUtilities.DuplicatePointer(startPointer);
			if (length > 0)
				UsfmHtmlUtilitiesUI.SeekUsfmPosition(endPointer, length, null);
			var range = ((IHTMLBodyElement)body).createTextRange() as HtmlRangeObjectAdaptor;
			if (range == null)
				return false;
			range.SetFromMarkupPointers(startPointer, endPointer);
			range.select();
			OnSelectionChanged();
			return exact;
		}

		/// <summary>Selects characters of a verse's USFM; false when the verse is not in the pane.</summary>
		public bool SetSelection(VerseRef verseRef, int offset, int length)
		{
			string text = usfm?.ToString();
			if (text == null || scrText == null)
				return false;
			var tokens = UsfmToken.Tokenize(scrText, BaseReference.BookNum, text);
			var state = new ScrParserState(scrText, BaseReference);
			int position = 0;
			for (int i = 0; i < tokens.Count; i++)
			{
				state.UpdateState(tokens, i);
				if (state.VerseRef.OverlapsAny(verseRef))
				{
					// The offset counts from the verse's marker (its text follows the number).
					return SelectUsfmRange(position + offset, length);
				}
				position += tokens[i].ToUsfm().Length;
			}
			return false;
		}

		/// <summary>Selects the element showing the item (its id, or the addition of that id); false when there is none.</summary>
		public bool SelectItemByGuid(Guid guid, bool atStart = true)
		{
			var element = HtmlEditor.IsDocumentLoaded ? HtmlEditor.DocumentHTML.GetElementByID(guid.ToString()) : null;
			if (element == null && HtmlEditor.IsDocumentLoaded)
			{
				element = HtmlEditor.DocumentHTML.GetElementsByTagName("span").OfType<IHTMLElement>()
					.FirstOrDefault(e => e.GetAttribute("attachmentId")?.ToString() == guid.ToString());
			}
			if (element == null)
				return false;
			var range = ((IHTMLBodyElement)HtmlEditor.HtmlDocument2.GetBody()).createTextRange();
			range.moveToElementText(element);
			range.collapse(atStart);
			range.select();
			OnSelectionChanged();
			return true;
		}

		/// <summary>Replaces the selection with the USFM and puts the caret after it.</summary>
		public void Insert(string usfmToInsert)
		{
			var selection = UsfmSelection ?? new UsfmSelection(usfm?.ToString(), "", "");
			UsfmSelection = new UsfmSelection(selection.Before + usfmToInsert, "", selection.After);
		}

		public SelectionRestorer CreateSelectionRestorer() => new FirefoxUsfmSelectionRestorer(HtmlEditor);

		/// <summary>Takes what was typed into the addition shown by the element into the study-Bible source.</summary>
		public void ApplySelectionChangesToStudyBibleSource(IHTMLElement element)
		{
			StudyBibleEditHandler?.ApplySelectionChangesToSBSource(element);
		}

		/// <summary>The styles in effect where the selection starts.</summary>
		public SelectionStyleTags SelectionStyleTags
		{
			get
			{
				var state = new ScrParserState(scrText, BaseReference);
				var selection = UsfmSelection;
				if (selection != null)
				{
					var tokens = UsfmToken.Tokenize(scrText, BaseReference.BookNum, selection.Before);
					for (int i = 0; i < tokens.Count; i++)
						state.UpdateState(tokens, i);
				}
				return new StateStyleTags(state);
			}
		}

		/// <summary>The styles of a parser state.</summary>
		private sealed class StateStyleTags : SelectionStyleTags
		{
			public StateStyleTags(ScrParserState state)
			{
				NoteStyle = state.NoteTag;
				CharacterStyles = state.CharTags.ToList();
				ParagraphStyle = state.ParaTag;
			}

			public ScrTag NoteStyle { get; }
			public IEnumerable<ScrTag> CharacterStyles { get; }
			public ScrTag ParagraphStyle { get; }
			public IEnumerable<ScrTag> PreviousTags => CharacterStyles;
			public IEnumerable<ScrTag> NextTags => Enumerable.Empty<ScrTag>();
		}

		#endregion

		#region EditHandlerContext

		public void GotoScriptureSelection(ScriptureSelection scriptureSelection)
		{
			if (owner != null)
				owner.GotoScriptureSelection(scriptureSelection);
			else
				SetSelection(scriptureSelection.VerseRef, scriptureSelection.StartPosition, scriptureSelection.SelectedText.Length);
		}

		UsfmSelectable EditHandlerContext.UsfmSelectable => this;

		#endregion

		#region Page events

		private void HtmlEditor_HtmlEvent(object sender, HtmlEventArgs e)
		{
			switch (e.Event.EventType)
			{
				case "focusout":
				case "blur":
					FocusLost?.Invoke(this, EventArgs.Empty);
					break;
				case "focusin":
				case "focus":
					FocusNotify?.Invoke(this, new FocusNotifyEventArgs());
					break;
				case "selectionchange":
				case "mouseup":
				case "keyup":
					OnSelectionChanged();
					break;
				case "contextmenu":
					var menu = new ContextMenuStrip();
					CreateContextMenu?.Invoke(this, new CreateContextMenuEventArgs(menu, e.Event));
					if (menu.Items.Count > 0)
						menu.Show(Cursor.Position);
					e.Event.CancelBubble = true;
					break;
			}
		}

		private void OnSelectionChanged()
		{
			SelectionChanged?.Invoke(this, EventArgs.Empty);
			var reference = Reference;
			if (!reference.Equals(lastReference))
			{
				lastReference = reference;
				ReferenceChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		private void HtmlEditor_BeforeNavigate(object sender, BeforeNavigateEventArgs e)
		{
			e.Cancel = true;
			LinkClicked?.Invoke(this, new LinkClickedEventArgs(e.Target, e.SrcElement));
		}

		public event EventHandler SourceChanged;
		public event EventHandler UsfmChanged;
		public event EventHandler FocusLost;
		public event EventHandler<FocusNotifyEventArgs> FocusNotify;
		public event EventHandler SelectionChanged;
		public event EventHandler ReferenceChanged;
		public event EventHandler<LinkClickedEventArgs> LinkClicked;
		public event EventHandler<CreateContextMenuEventArgs> CreateContextMenu;

		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				reformatTimer.Dispose();
				editHandlers.Clear();
			}
			base.Dispose(disposing);
		}
	}
}
