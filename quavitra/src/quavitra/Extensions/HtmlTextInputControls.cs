/*
 * Builds single-line text boxes from a page holding one input element, giving them TextBox-like
 * text, selection, MaxLength and ReadOnly. The HtmlBaseControl constructor calls
 * CreateHtmlEditorAdaptor before this constructor loads Page. Until the document reports complete,
 * each property reads and writes cached fields, and OnControlReady copies those into the input.
 * The edit designer installed there routes the context menu, Escape, Tab and Alt+X back to the
 * control.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Adaptor;
using Gecko.DOM;
using NetLoc;

namespace quavitra.Extensions
{
	/// <summary>
	/// A one-line text box drawn with HTML: an input element whose text and selection the control
	/// exposes like a TextBox; before the page has loaded they are kept in the control.
	/// </summary>
	public abstract class HtmlTextInputControl : HtmlBaseControl, IHtmlControlEditDesignerTarget
	{
		/// <summary>
		/// These fields stand in for the input while Input is null; afterwards the input's own
		/// value and selection are read.
		/// </summary>
		private string cachedText = "";
		private int cachedSelectionStart;
		private int cachedSelectionLength;
		private int maxLength = 32767;
		private bool readOnly;

		/// <summary>Raised when Alt+X is pressed in the box.</summary>
		public event EventHandler AltXDown;

		protected HtmlTextInputControl()
		{
			// In a designer no editor is created, so no page is loaded.
			if (_htmlEditor == null)
				return;
			_htmlEditor.LoadDocument(Page);
			Controls.Add(_htmlEditor);
		}

		protected abstract IHtmlEditorCopyPaste CreateCopyPaste();

		/// <summary>
		/// The input's id must stay "textbox", because Input looks it up by that id.
		/// </summary>
		protected virtual string Page => "<html><body contentEditable=\"false\" style=\"margin: 0; overflow: hidden;\"><input id=\"textbox\" type=\"text\" style=\"width: 100%;\"></body></html>";

		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
			{
				base.CreateHtmlEditorAdaptor();
				return;
			}
			// This runs from the HtmlBaseControl constructor, so CreateCopyPaste is called before
			// any derived constructor body has run.
			_htmlEditor = new HtmlEditorAdaptor(new HtmlEditorAdaptorOptions
				{
					FirefoxOptions = new FirefoxHtmlEditorOptions { WhiteSpacePreWrap = false, CopyPasteImplementation = CreateCopyPaste() }
				})
				{
					IsDesignMode = false,
					Dock = DockStyle.Fill,
					IsContextMenuEnabled = false
				};
		}

		protected override void OnControlReady()
		{
			_htmlEditor.SetEditDesigner(new HtmlControlEditDesigner(this));
			// The text goes in before Select, because Select clamps against Text, which now reads
			// the input's value.
			Input.Value = cachedText;
			// Reassigning runs the setters, which now write the maxlength attribute and the
			// read-only state to the input.
			MaxLength = maxLength;
			ReadOnly = readOnly;
			Select(cachedSelectionStart, cachedSelectionLength);
		}

		protected GeckoInputElement Input => ControlReady ? (GetElementById("textbox") as HTMLElementAdaptor)?.m_wrappedElement as GeckoInputElement : null;

		public override string Text
		{
			get => Input?.Value ?? cachedText;
			set
			{
				value = value ?? "";
				// Text longer than MaxLength is cut, and TextChanged is raised whether or not the
				// input exists yet.
				if (value.Length > MaxLength)
					value = value.Substring(0, MaxLength);
				if (Input != null)
					Input.Value = value;
				else
					cachedText = value;
				OnTextChanged(EventArgs.Empty);
			}
		}

		public int SelectionStart
		{
			get => Input == null ? cachedSelectionStart : (int)Input.SelectionStart;
			// Setting the start collapses the selection to a caret there.
			set => Select(value, 0);
		}

		public int SelectionLength
		{
			get => Input == null ? cachedSelectionLength : (int)(Input.SelectionEnd - Input.SelectionStart);
			set => Select(SelectionStart, value);
		}

		/// <summary>Selects length characters from start, both clamped to the text.</summary>
		public void Select(int start, int length)
		{
			int textLength = Text.Length;
			// With text "hello", Select(3, 10) gives start 3 and length 2, and Select(-2, 1) gives
			// start 0 and length 1.
			start = Math.Max(0, Math.Min(start, textLength));
			length = Math.Max(0, Math.Min(length, textLength - start));
			if (Input == null)
			{
				cachedSelectionStart = start;
				cachedSelectionLength = length;
				return;
			}
			Input.SelectionStart = (uint)start;
			Input.SelectionEnd = (uint)(start + length);
		}

		public int MaxLength
		{
			get => maxLength;
			set
			{
				maxLength = value;
				Input?.SetAttribute("maxlength", value.ToString());
			}
		}

		public bool ReadOnly
		{
			get => readOnly;
			set
			{
				readOnly = value;
				if (Input != null)
					Input.ReadOnly = value;
			}
		}

		/// <summary>Nothing is laid out, so there is nothing to scroll.</summary>
		public void ScrollToCaret()
		{
		}

		#region IHtmlControlEditDesignerTarget
		void IHtmlControlEditDesignerTarget.ShowContextMenu()
		{
			DisplaySubMenu(new List<ToolStripMenuItem>
				{
					CreateToolStripMenuItem(Localizer.Str("Cut"), null, (s, e) => _htmlEditor.Cut(), !ReadOnly && SelectionLength > 0),
					CreateToolStripMenuItem(Localizer.Str("Copy"), null, (s, e) => _htmlEditor.Copy(), SelectionLength > 0),
					CreateToolStripMenuItem(Localizer.Str("Paste"), null, (s, e) => _htmlEditor.Paste(), !ReadOnly),
				});
		}

		/// <summary>
		/// Returning false leaves Enter unhandled, so it goes on to the editor.
		/// </summary>
		bool IHtmlControlEditDesignerTarget.EnterPressed() => false;

		void IHtmlControlEditDesignerTarget.EscapePressed() => FindForm()?.CancelButton?.PerformClick();

		void IHtmlControlEditDesignerTarget.Tab(bool forward) => Parent?.SelectNextControl(this, forward, true, true, true);

		void IHtmlControlEditDesignerTarget.AltX() => AltXDown?.Invoke(this, EventArgs.Empty);

		/// <summary>
		/// The designer reports the zoom keys as handled, so in this box they do nothing.
		/// </summary>
		void IHtmlControlEditDesignerTarget.ZoomLarger()
		{
		}

		void IHtmlControlEditDesignerTarget.ZoomSmaller()
		{
		}

		void IHtmlControlEditDesignerTarget.ZoomActual()
		{
		}

		/// <summary>
		/// Arrow keys are left to the input.
		/// </summary>
		bool IHtmlControlEditDesignerTarget.CursorKey(Direction keyDirection) => false;
		#endregion
	}

	public class HtmlTextBox : HtmlTextInputControl
	{
		protected override IHtmlEditorCopyPaste CreateCopyPaste() => new HtmlTextBoxCopyPasteImplementation(this);
	}

	/// <summary>A text box whose text can also be set without touching its list of values.</summary>
	public class HtmlEditableComboBox : HtmlTextInputControl
	{
		protected override IHtmlEditorCopyPaste CreateCopyPaste() => new HtmlEditableComboBoxCopyPasteImplementation(this);

		/// <summary>The text as typed.</summary>
		public string RawText => Text;

		/// <summary>
		/// Sets Text as usual, so MaxLength applies and TextChanged is raised.
		/// </summary>
		public void SetTextWithOutChangingComboOptions(string text) => Text = text;
	}
}
