/*
 * Adds Alt+X to text boxes, combo boxes and HTML-based editors to switch between a character and
 * its hexadecimal code point. Handle picks a private subclass by control type, and each subclass
 * hooks its control's key or Alt+X event. Each subclass supplies the caret index, the text and a
 * way to move the caret, while the shared ToggleHexValue does the conversion. Toggling first reads
 * the 8 characters before the caret as a UTF-32 code, then 4 as UTF-16, and otherwise replaces the
 * character before the caret with its hex code. For HTML editors the "text" is only a short range
 * ending at the selection.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Adaptor;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;
using PtxUtils.Progress;
using quavitra;
using quavitra.Extensions;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Allow character insertion by hex value that works in both FormattedEditorControls and XmlDisplayControls.
	/// </summary>
	public abstract class AltXHandler
	{
		#region TextBoxAltXHandler class

		/// <summary>
		/// Plain TextBox: KeyDown goes to HandleKeyDown, which reacts only to Alt+X and passes
		/// every other key through.
		/// </summary>
		private sealed class TextBoxAltXHandler : AltXHandler
		{
			private readonly TextBox textBox;

			public TextBoxAltXHandler(TextBox textBox)
			{
				this.textBox = textBox;
				textBox.KeyDown += (s, e) => HandleKeyDown(e);
			}

			protected override int SelectionStart => textBox.SelectionStart;

			protected override string Text
			{
				get => textBox.Text;
				set => textBox.Text = value;
			}

			protected override void SetIpLocation(int newPos)
			{
				textBox.Select(newPos, 0);
				// ScrollToCaret keeps the moved caret visible after the text has been replaced.
				textBox.ScrollToCaret();
			}
		}

		#endregion

		#region  HtmlTextBoxAltXHandler class

		/// <summary>
		/// HtmlTextBox raises its own AltXDown event, so this handler toggles without checking keys
		/// itself.
		/// </summary>
		private sealed class HtmlTextBoxAltXHandler : AltXHandler
		{
			private readonly HtmlTextBox textBox;

			public HtmlTextBoxAltXHandler(HtmlTextBox textBox)
			{
				this.textBox = textBox;
				textBox.AltXDown += (s, e) => ToggleHexValue();
			}

			protected override int SelectionStart => textBox.SelectionStart;

			protected override string Text
			{
				get => textBox.Text;
				set => textBox.Text = value;
			}

			protected override void SetIpLocation(int newPos)
			{
				textBox.Select(newPos, 0);
				textBox.ScrollToCaret();
			}
		}

		#endregion

		#region ComboBoxAltXHandler class

		private sealed class ComboBoxAltXHandler : AltXHandler
		{
			private readonly ComboBox comboBox;

			public ComboBoxAltXHandler(ComboBox comboBox)
			{
				this.comboBox = comboBox;
				comboBox.KeyDown += (s, e) => HandleKeyDown(e);
			}

			protected override int SelectionStart => comboBox.SelectionStart;

			protected override string Text
			{
				get => comboBox.Text;
				set => comboBox.Text = value;
			}

			protected override void SetIpLocation(int newPos)
			{
				comboBox.Select(newPos, 0);
			}
		}

		#endregion

		#region HtmlEditableComboBoxAltXHandler class

		private sealed class HtmlEditableComboBoxAltXHandler : AltXHandler
		{
			private readonly HtmlEditableComboBox comboBox;

			public HtmlEditableComboBoxAltXHandler(HtmlEditableComboBox comboBox)
			{
				this.comboBox = comboBox;
				comboBox.AltXDown += (s, e) => ToggleHexValue();
			}

			protected override int SelectionStart => comboBox.SelectionStart;

			protected override string Text
			{
				get => comboBox.Text;
				// Writes through SetTextWithOutChangingComboOptions rather than a plain Text
				// assignment.
				set => comboBox.SetTextWithOutChangingComboOptions(value);
			}

			protected override void SetIpLocation(int newPos)
			{
				comboBox.Select(newPos, 0);
			}
		}

		#endregion

		#region HtmlEditorAdaptorAltXHandler class

		/// <summary>
		/// Serves FormattedEditorControl, XmlDisplayControl and HtmlEditorAdaptor, and registers
		/// itself as the editor's IHTMLEditDesigner so key events reach TranslateAccelerator. Text
		/// and SelectionStart refer to a range of at most 8 characters ending at the selection, not
		/// the whole document.
		/// </summary>
		private sealed class HtmlEditorAdaptorAltXHandler : AltXHandler, IHTMLEditDesigner
		{
			/// <summary>
			/// Edit designer return codes: S_OK marks the event as handled, and S_FALSE lets the
			/// editor go on with its default processing.
			/// </summary>
			private const int S_OK = 0;
			private const int S_FALSE = 1;

			private readonly IHtmlEditorAdaptor editorControl;
			/// <summary>
			/// Null when the control is not a FormattedEditorControl; ToggleHexValue then always
			/// treats the text as editable.
			/// </summary>
			private readonly FormattedEditorControl editableCtrl;

			public HtmlEditorAdaptorAltXHandler(IHtmlEditorAdaptor editorControl, Control ctrl)
			{
				this.editorControl = editorControl;

				editorControl.ReadyStateChanged += editorControl_ReadyStateChanged;
				editableCtrl = ctrl as FormattedEditorControl;
			}

			private void editorControl_ReadyStateChanged(object sender, ReadyStateChangedEventArgs e)
			{
				// The designer is attached only once the ready state is "complete", and again each
				// time that state is reported.
				if (e.ReadyState == "complete")
				{
					editorControl.SetEditDesigner(this);
				}
			}

			protected override int SelectionStart
			{
				get
				{
					var rangeSel = GetRangeSelection();
					// The range always ends at the caret, so its length is the caret's index
					// within the text that Text returns. With 8 characters available,
					// SelectionStart is 8 and Text is those 8 characters.
					return rangeSel?.Length() ?? 0;
				}
			}

			protected override string Text
			{
				get
				{
					var rangeSel = GetRangeSelection();
					return rangeSel?.text ?? "";
				}
				set
				{
					var rangeSel = GetRangeSelection();
					if (rangeSel == null)
						return;
					rangeSel.text = value;
					rangeSel.select();
				}
			}

			protected override void SetIpLocation(int newPos)
			{
				// In an input element, this collapses the element's whole range to its start and
				// moves it newPos characters. Outside an input it does nothing.
				IHTMLTxtRange rangeSel = GetHtmlInputElementRange();
				if (rangeSel == null)
					return;
				rangeSel.collapse(true);
				rangeSel.move("character", newPos);
				rangeSel.select();
			}

			public override void ToggleHexValue()
			{
				// Editing is allowed when there is no FormattedEditorControl, or when the user may
				// edit and the control holds its lock.
				var userCanEdit = editableCtrl == null || (editableCtrl.UserCanEdit && editableCtrl.LockHeld);
				if (userCanEdit)
				{
					base.ToggleHexValue();
					editableCtrl?.ReformatLater(500);
				}
				else
				{
					// Read-only path: instead of changing the text, it shows the hex code of the
					// character before the caret in a small popup. Point.Empty means no screen
					// location was found, so nothing is shown.
					Point popupLocation = editableCtrl.HtmlEditor.SelectionScreenLocation;
					if (popupLocation != Point.Empty)
					{
						if (String.IsNullOrEmpty(HexValueAtSelection))
							return;
						ToolStripDropDown popup = new ToolStripDropDown();
						ToolStripLabel label = new ToolStripLabel(HexValueAtSelection)
							{AutoSize = false, Height = 25, Width = 45, TextAlign = ContentAlignment.MiddleLeft};
						// On .NET the label sizes itself instead of keeping the fixed 45 by 25
						// size.
						if (Platform.IsDotNet)
							label.AutoSize = true;
						popup.Items.Add(label);

						if (Platform.IsLinux)
						{
							// Timing problem: Without this workaround, when we press the key for H, it immediately
							// dismisses itself. Watching for a key press event which will not take place (Firefox always
							// handles this event) seems to fix this.
							HtmlEventHandler htmlEvent = null;
							// The handler is declared as null first so the lambda can unsubscribe
							// itself. It disposes the popup on the first keypress, mousedown or
							// focusout event.
							htmlEvent = (sender, e) =>
							{
								if (e.Event.EventType == "keypress" ||
								    e.Event.EventType == "mousedown" ||
								    e.Event.EventType == "focusout")
								{
									editorControl.HtmlEvent -= htmlEvent;
									if (popup != null && !popup.IsDisposed)
										popup.Dispose();
								}
							};
							editorControl.HtmlEvent += htmlEvent;
						}

						// We have to show it asynchronously because otherwise, it steals the focus.
						ProgressUtils.InvokeLaterOnUIThread(() =>
							popup.Show(popupLocation.X + 5, popupLocation.Y));
					}
				}
			}

			/// <summary>
			/// Gets an identified replaceable range of text based on the current selection.
			/// </summary>
			private IHTMLTxtRange GetRangeSelection()
			{
				// Extends the range back 8 characters from the end of the selection, matching the
				// longest hex form. Inside an input the extension is plain; in the document it is
				// kept within one parent element, so it may be shorter.
				IHTMLTxtRange rangeSel = GetHtmlInputElementRange();
				if (rangeSel != null)
				{
					rangeSel.collapse(false);
					rangeSel.moveStart("character", -8);
				}
				else
				{
					rangeSel = HtmlUtilities.GetSelection(editorControl.HtmlDocument2);
					if (rangeSel == null)
						return null;

					rangeSel.collapse(false);
					HtmlUtilities.MakeRangeInsideSameParentElement(rangeSel, -8, false);
				}

				return rangeSel;
			}

			private IHTMLTxtRange GetHtmlInputElementRange()
			{
				// Only an active input element gives its own text range; otherwise the caller
				// falls back to the document selection.
				IHTMLElement activeElement = editorControl.HtmlDocument2?.GetActiveElement();
				if (activeElement != null && activeElement.IsInput())
					return ((IHTMLInputElement) activeElement).createTextRange();
				return null;
			}

			public int PreHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj)
			{
				return S_FALSE;
			}

			public int PostHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj)
			{
				return S_FALSE;
			}

			public int TranslateAccelerator(int inEvtDispId, IHTMLEventObj pIEventObj)
			{
				// Fires only on a keydown with Alt pressed and Ctrl not pressed. Returning S_OK
				// stops the editor from also processing the key.
				if (pIEventObj.EventType == "keydown" && !pIEventObj.CtrlKey && pIEventObj.AltKey && pIEventObj.keyCode == 'X')
				{
					ToggleHexValue();
					return S_OK;
				}
				return S_FALSE;
			}

			public int PostEditorEventNotify(int inEvtDispId, IHTMLEventObj pIEventObj)
			{
				return S_FALSE;
			}
		}

		#endregion

		/// <summary>
		/// Throws on an empty list and discards the returned handlers. Each handler stays reachable
		/// through the event handler it registered on its control.
		/// </summary>
		public static void Handle(params Control[] controls)
		{
			if (controls.Length == 0)
				throw new ArgumentException("You must specify at least one control to handle");

			foreach (Control c in controls)
				Handle(c);
		}

		/// <summary>
		/// HtmlTextBox is tested before TextBox, so it gets its own handler even if it is also a
		/// TextBox. Any type not listed throws an ArgumentException.
		/// </summary>
		public static AltXHandler Handle(Control ctrl)
		{
			AltXHandler handler;
			if (ctrl is HtmlTextBox)
				handler = new HtmlTextBoxAltXHandler((HtmlTextBox) ctrl);
			else if (ctrl is TextBox)
				handler = new TextBoxAltXHandler((TextBox) ctrl);
			else if (ctrl is ComboBox)
				handler = new ComboBoxAltXHandler((ComboBox) ctrl);
			else if (ctrl is HtmlEditableComboBox)
				handler = new HtmlEditableComboBoxAltXHandler((HtmlEditableComboBox) ctrl);
			else if (ctrl is FormattedEditorControl)
				handler = new HtmlEditorAdaptorAltXHandler(((FormattedEditorControl) ctrl).HtmlEditor, ctrl);
			else if (ctrl is XmlDisplayControl)
				handler = new HtmlEditorAdaptorAltXHandler(((XmlDisplayControl) ctrl).HtmlEditor, ctrl);
			else if (ctrl is HtmlEditorAdaptor)
				handler = new HtmlEditorAdaptorAltXHandler((HtmlEditorAdaptor) ctrl, ctrl);
			else
				throw new ArgumentException("ctrl is not a type that the AltXHandler is able to handle");
			return handler;
		}

		#region string handling functions

		/// <summary>
		/// These values are also the number of hex digits read before the caret.
		/// </summary>
		private const int ENCODING_UTF16 = 4;
		private const int ENCODING_UTF32 = 8;
		
		/// <summary>
		/// Returns text with the hexChars digits before selStart replaced by their character.
		/// Returns null when fewer than 4 characters precede selStart or the digits do not parse or
		/// are out of range. Returns String.Empty for a 4-digit surrogate code. Example: "caf00E9"
		/// with selStart 7 and hexChars 4 gives "café".
		/// </summary>
		internal static string ReplaceHexCharsWithCharacter(int hexChars, string text, int selStart)
		{
			if (hexChars != 4 && hexChars != 8)
				throw new ArgumentException("hexChars count must be either 4 or 8.");

			if (selStart < 4)
				return null;
			char hexChar;
			try
			{
				if (selStart >= 8 && hexChars == ENCODING_UTF32)
				{
					// With AllowHexSpecifier, 8 digits of 80000000 or more parse as negative
					// numbers, hence the < 0 test. Example: "0001F600" becomes a surrogate pair of
					// 2 chars.
					var encodedChar = Int32.Parse(text.Substring(selStart - 8, 8), NumberStyles.AllowHexSpecifier);
					if (encodedChar < 0 || encodedChar > 0x10FFFF || encodedChar >= 0xD800 && encodedChar <= 0xDFFF)
						return null;
					return text.Substring(0, selStart - hexChars) + (char.ConvertFromUtf32(encodedChar)) +
										 text.Substring(selStart);
				}
				// Reached with hexChars 8 only when selStart < 8. The Substring below then throws
				// ArgumentOutOfRangeException, which is caught as ArgumentException and gives
				// null.
				hexChar = (char)Int32.Parse(text.Substring(selStart - 4, 4), NumberStyles.AllowHexSpecifier);
				if (char.IsSurrogate(hexChar))
					return String.Empty;
				return text.Substring(0, selStart - hexChars) + (hexChar.ToString()) + text.Substring(selStart);
			}
			catch (ArgumentException)
			{
				return null;
			}
			catch (FormatException)
			{
				return null;
			}
		}

		#endregion
		public virtual void ToggleHexValue()
		{
			int selStart = SelectionStart;
			string text = Text;
			// When the text is terminated with a carriage return, it shows as two characters (carriage
			// return and form feed) even though it only takes one position.  So we don't want to use
			// any input once we see one.  [TE-659]
			if (text.EndsWith('\r') || text.EndsWith('\n'))
				return;
			string newText;
			// UTF-32 is tried first so "0001F600" becomes one character rather than converting
			// only "F600". Example: "x0001F600" with the caret at 9 becomes "x" plus a pair,
			// length 3, and the caret goes to 9 + 3 - 9 = 3.
			if (selStart >= ENCODING_UTF32 && (newText = ReplaceHexCharsWithCharacter(ENCODING_UTF32, text, selStart)) != null)
			{
				if (String.IsNullOrEmpty(newText))
					return;
				Text = newText;
				SetIpLocation(selStart + newText.Length - text.Length);
				return;
			}
			// Reached when the 8-character read fails. Example: "hello00E9" fails on "ello00E9",
			// then "00E9" becomes "helloé", and the caret goes from 9 to 6.
			if (selStart >= ENCODING_UTF16 && (newText = ReplaceHexCharsWithCharacter(ENCODING_UTF16, text, selStart)) != null)
			{
				if (String.IsNullOrEmpty(newText))
					return;
				Text = newText;
				SetIpLocation(selStart - 3);
				return;
			}
			// Nothing converted, so the character before the caret becomes hex. Any 4 hex-looking
			// letters are taken as a code first, so "cafe" becomes U+CAFE. Example: "abcé" with
			// the caret at 4 becomes "abc00E9", and the caret goes to 4 + 4 - 1 = 7.
			string hex = HexValueAtSelection;
			if (String.IsNullOrEmpty(hex))
				return;
			// The hex is parsed back only to learn whether it was 1 char or a surrogate pair of 2,
			// so the whole pair is replaced.
			int numChars = char.ConvertFromUtf32(Int32.Parse(hex, NumberStyles.HexNumber)).Length;
			Text = text.Substring(0, selStart - numChars) + hex + text.Substring(selStart);
			SetIpLocation(selStart + hex.Length - 1);
		}

		private void HandleKeyDown(KeyEventArgs e)
		{
			// Modifiers must equal Alt exactly, so Ctrl+Alt+X or Shift+Alt+X are ignored.
			// SuppressKeyPress stops the "x" from being typed.
			if (e.KeyCode == Keys.X && (e.Modifiers == Keys.Alt))
			{
				e.SuppressKeyPress = true;
				ToggleHexValue();
			}
		}

		protected string HexValueAtSelection
		{
			get
			{
				int selStart = SelectionStart;
				string text = Text;
				// Empty when the caret is at the start of the text or past its end.
				if (selStart < 1 || selStart > text.Length)
					return "";
				char selChar = text[selStart - 1];
				if (!char.IsLowSurrogate(text, selStart - 1))
					return String.Format("{0:X4}", (int) selChar);
				if (selStart < 2)
					return "";
				var full = char.ConvertToUtf32(text[selStart - 2], selChar);
				// Pads to 8 digits, so U+1F600 gives "0001F600", which the UTF-32 branch of
				// ToggleHexValue can convert back.
				return String.Format("{0,8:X8}", (int) full);
			}
		}

		/// <summary>
		/// SelectionStart is the caret's index into Text, and SetIpLocation puts the caret at an
		/// index in that same text.
		/// </summary>
		protected abstract int SelectionStart { get; }
		protected abstract string Text { get; set; }
		protected abstract void SetIpLocation(int newPos);
	}
}
