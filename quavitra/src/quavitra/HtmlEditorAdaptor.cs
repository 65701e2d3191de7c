/*
 * Builds one FirefoxHtmlEditor in the constructor, docks it over the whole control and gives it a
 * reference back to this adaptor before adding it as a child. After that the class keeps no state
 * of its own: every setting, event, document call and query reads or writes the editor directly.
 * Focus given to the adaptor moves on to the editor, and the forwarder methods raise this
 * control's own mouse events.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Adaptor;

namespace quavitra
{
	/// <summary>
	/// Read only once, by the HtmlEditorAdaptor constructor; changing an instance later does not
	/// reach an editor already built.
	/// </summary>
	public class HtmlEditorAdaptorOptions
	{
		/// <summary>Options of the Gecko editor; null keeps its defaults.</summary>
		public FirefoxHtmlEditorOptions FirefoxOptions { get; set; }
	}

	/// <summary>
	/// The HTML editor control the forms place: it hosts a Gecko-based editor, passes its settings and
	/// events through, and takes back the mouse events the editor leaves unhandled.
	/// </summary>
	public class HtmlEditorAdaptor : UserControl, IHtmlEditorAdaptor, IManuallyInvokedEventForwarder, IZoomable
	{
		/// <summary>
		/// The one inner editor, made in the constructor; each member below delegates to it, so it
		/// exists for the control's whole life.
		/// </summary>
		private readonly FirefoxHtmlEditor editor;

		public HtmlEditorAdaptor() : this(new HtmlEditorAdaptorOptions())
		{
		}

		public HtmlEditorAdaptor(HtmlEditorAdaptorOptions options)
		{
			// A null options object and a null FirefoxOptions both take the parameterless editor;
			// only a set FirefoxOptions is passed on, as HtmlForm does to supply its own
			// copy-paste implementation.
			editor = options?.FirefoxOptions == null ? new FirefoxHtmlEditor() : new FirefoxHtmlEditor(options.FirefoxOptions);
			editor.Dock = DockStyle.Fill;
			editor.AdaptorBackReference = this;
			Controls.Add(editor);
		}

		/// <summary>
		/// Gives the inner editor, not this UserControl; HtmlForm.RemoveGuides casts it to
		/// GeckoWebBrowser, so the editor has to remain such a browser for that cast to succeed.
		/// </summary>
		public Control Control => editor;

		public bool IsFirefox => editor.IsFirefox;

		#region Settings passed to the editor
		/// <summary>
		/// These properties hold nothing here: a set goes straight to the editor and a get reads it
		/// back, so callers see the editor's own handling of a value.
		/// </summary>
		public bool IsDesignMode { get => editor.IsDesignMode; set => editor.IsDesignMode = value; }
		public bool IsContextMenuEnabled { get => editor.IsContextMenuEnabled; set => editor.IsContextMenuEnabled = value; }
		/// <summary>Gives the document the focus (false when the editor cannot take it).</summary>
		public bool ActivateDocument() => editor.ActivateDocument();
		public bool IsActivationEnabled { get => editor.IsActivationEnabled; set => editor.IsActivationEnabled = value; }
		public bool IsActiveContentEnabled { get => editor.IsActiveContentEnabled; set => editor.IsActiveContentEnabled = value; }
		public bool IsAutoCompleteEnabled { get => editor.IsAutoCompleteEnabled; set => editor.IsAutoCompleteEnabled = value; }
		public bool IsScrollBarShown { get => editor.IsScrollBarShown; set => editor.IsScrollBarShown = value; }
		public bool IsDivOnEnter { get => editor.IsDivOnEnter; set => editor.IsDivOnEnter = value; }
		public bool NeedsActivation { get => editor.NeedsActivation; set => editor.NeedsActivation = value; }
		public bool OpenLinksInNewWindow { get => editor.OpenLinksInNewWindow; set => editor.OpenLinksInNewWindow = value; }
		public string OptionKeyPath { get => editor.OptionKeyPath; set => editor.OptionKeyPath = value; }
		public bool AcceptsReturn { get => editor.AcceptsReturn; set => editor.AcceptsReturn = value; }
		public bool AcceptsTab { get => editor.AcceptsTab; set => editor.AcceptsTab = value; }
		public uint ChangeCookie { get => editor.ChangeCookie; set => editor.ChangeCookie = value; }
		public IHTMLElement CurrentElement { get => editor.CurrentElement; set => editor.CurrentElement = value; }
		public EncodingType DefaultPreamble { get => editor.DefaultPreamble; set => editor.DefaultPreamble = value; }
		public EncodingType DocumentEncoding { get => editor.DocumentEncoding; set => editor.DocumentEncoding = value; }
		public HorizontalAlignment SelectionAlignment { get => editor.SelectionAlignment; set => editor.SelectionAlignment = value; }
		public Color SelectionBackColor { get => editor.SelectionBackColor; set => editor.SelectionBackColor = value; }
		public Color SelectionForeColor { get => editor.SelectionForeColor; set => editor.SelectionForeColor = value; }
		public Font SelectionFont { get => editor.SelectionFont; set => editor.SelectionFont = value; }
		public bool SelectionBullets { get => editor.SelectionBullets; set => editor.SelectionBullets = value; }
		public bool SelectionNumbering { get => editor.SelectionNumbering; set => editor.SelectionNumbering = value; }
		public bool AlwaysCancelDefaultNavigation { get => editor.AlwaysCancelDefaultNavigation; set => editor.AlwaysCancelDefaultNavigation = value; }
		public bool MultiLineTextWraps { get => editor.MultiLineTextWraps; set => editor.MultiLineTextWraps = value; }
		public bool WhiteSpacePreWrap { get => editor.WhiteSpacePreWrap; set => editor.WhiteSpacePreWrap = value; }
		/// <summary>
		/// No range is enforced here; HtmlZoomHelper clamps before writing, e.g. 3.95 plus its 0.1
		/// step is stored as 4, and 0.55 minus 0.1 as 0.5.
		/// </summary>
		public double Zoom { get => editor.Zoom; set => editor.Zoom = value; }
		public ComposeSettings DefaultComposeSettings => editor.DefaultComposeSettings;
		#endregion

		#region Events of the editor
		/// <summary>
		/// Add and remove go to the editor's event, so the adaptor keeps no handler list; a handler
		/// is removed only by passing the same delegate that was added.
		/// </summary>
		public event BeforeNavigateEventHandler BeforeNavigate { add => editor.BeforeNavigate += value; remove => editor.BeforeNavigate -= value; }
		public event HtmlEventHandler HtmlEvent { add => editor.HtmlEvent += value; remove => editor.HtmlEvent -= value; }
		public event ReadyStateChangedHandler ReadyStateChanged { add => editor.ReadyStateChanged += value; remove => editor.ReadyStateChanged -= value; }
		public event EventHandler ContentChanged { add => editor.ContentChanged += value; remove => editor.ContentChanged -= value; }
		public event UpdateUIHandler UpdateUI { add => editor.UpdateUI += value; remove => editor.UpdateUI -= value; }
		#endregion

		#region Document
		public void LoadDocument(string html) => editor.LoadDocument(html);
		public bool IsReady => editor.IsReady;
		public bool IsDocumentLoaded => editor.IsDocumentLoaded;
		public IDocHTML DocumentHTML => editor.DocumentHTML;
		public IHTMLDocument2 HtmlDocument2 => editor.HtmlDocument2;
		public string GetDocumentSource() => editor.GetDocumentSource();
		public ISelectionDetails GetSelectionDetails() => editor.GetSelectionDetails();
		public void SetEditDesigner(IHTMLEditDesigner designer) => editor.SetEditDesigner(designer);
		public void PreloadJavascript(string js) => editor.PreloadJavascript(js);
		public string ExecuteJavascript(string javascript) => editor.ExecuteJavascript(javascript);
		public Dictionary<string, object> ExecuteJavascriptThatReturnsJSObject(string js, params Tuple<string, Type>[] methods) => editor.ExecuteJavascriptThatReturnsJSObject(js, methods);
		/// <summary>
		/// Called through the IHtmlEditorAdaptor interface rather than the class, so the editor's
		/// implementation of that interface member is reached even if it is implemented explicitly.
		/// </summary>
		public void AddMessageEventListener(string eventLabel, Action<string> action) => ((IHtmlEditorAdaptor)editor).AddMessageEventListener(eventLabel, action);
		public void RemoveMessageEventListener(string eventLabel) => ((IHtmlEditorAdaptor)editor).RemoveMessageEventListener(eventLabel);
		public bool Cut() => editor.Cut();
		public bool Copy() => editor.Copy();
		public bool Paste() => editor.Paste();
		public void DeleteSelection() => editor.DeleteSelection();
		public bool SetSelectionBold() => editor.SetSelectionBold();
		public bool SetSelectionItalic() => editor.SetSelectionItalic();
		public void ScrollIntoViewWithContext(IHTMLTxtRange range, int contextLines) => editor.ScrollIntoViewWithContext(range, contextLines);
		public void Print(bool preview = false, Action finishedPrinting = null) => editor.Print(preview, finishedPrinting);
		public void Perform(Action action) => editor.Perform(action);

		/// <summary>Where the selection is on the screen (the document is not laid out: the editor's top left).</summary>
		public Point SelectionScreenLocation => PointToScreen(Point.Empty);
		#endregion

		/// <summary>
		/// The base call runs first so GotFocus handlers see the adaptor focused, then focus passes
		/// to the editor so keys reach the document; while the editor cannot take focus (hidden,
		/// disabled or without a handle) it stays here.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			if (editor.CanFocus)
				editor.Focus();
		}

		#region IManuallyInvokedEventForwarder
		/// <summary>
		/// Each call raises the adaptor's own MouseDown, MouseUp, MouseMove or DoubleClick event,
		/// so subscribers of the adaptor get input from whoever calls these; the double click
		/// carries EventArgs.Empty.
		/// </summary>
		public void InvokeOnMouseDown(MouseEventArgs e) => OnMouseDown(e);
		public void InvokeOnMouseUp(MouseEventArgs e) => OnMouseUp(e);
		public void InvokeOnMouseMove(MouseEventArgs e) => OnMouseMove(e);
		public void InvokeOnDoubleClick() => OnDoubleClick(EventArgs.Empty);

		public void ReportUnhandledException(Exception ex)
		{
			// The exception is only written to the trace listeners and not rethrown, so the caller
			// carries on; where the text ends up depends on the configured listeners.
			Trace.TraceError("Unhandled exception in the HTML editor: {0}", ex);
		}
		#endregion
	}
}
