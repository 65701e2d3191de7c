/*
 * Supplies clipboard behaviour for several kinds of edit target. Two of these classes work on the
 * Gecko document selection, one on the focused form input, and the others on a text box, an
 * editable combo box and a grid cell's text box. Except for the grid version, each raises the
 * BeforeCopy, BeforeCut or BeforePaste event from BaseHtmlCopyPaste first; when a handler sets
 * Handled, the operation returns true and does no work of its own. The browser-based classes read
 * _browser without checking it, so SetBrowser has to be called before Copy, Paste or Cut. Cut is
 * built as Copy followed by DeleteSelection, so nothing is deleted unless the copy succeeded.
 */
using System;
using System.Collections.Generic;
using Adaptor.GeckoExtensions;
using Gecko;
using PtxUtils.UI.Winforms;
using System.Windows.Forms;
using System.ComponentModel;
using quavitra;
using quavitra.Extensions;

namespace Adaptor
{
	/// <summary>
	/// The events start with empty delegates, so raising them needs no null check. Each OnBefore
	/// method makes fresh arguments, so Handled is false unless a subscriber sets it.
	/// </summary>
	public abstract class BaseHtmlCopyPaste
	{
		public event HandledEventHandler BeforeCopy = delegate { };
		public event HandledEventHandler BeforeCut = delegate { };
		public event HandledEventHandler BeforePaste = delegate { };

		protected bool OnBeforeCopy()
		{
			var eventArgs = new HandledEventArgs();
			BeforeCopy(this, eventArgs);
			return eventArgs.Handled;
		}

		protected bool OnBeforeCut()
		{
			var eventArgs = new HandledEventArgs();
			BeforeCut(this, eventArgs);
			return eventArgs.Handled;
		}

		protected bool OnBeforePaste()
		{
			var eventArgs = new HandledEventArgs();
			BeforePaste(this, eventArgs);
			return eventArgs.Handled;
		}
	}

	/// <summary>
	/// Works on the live Gecko window selection and writes both plain text and HTML to the
	/// clipboard.
	/// </summary>
	public class DefaultCopyPasteImplementation : BaseHtmlCopyPaste, IHtmlEditorCopyPaste
	{
		protected FirefoxHtmlEditor _browser;

		#region IHtmlEditorCopyPaste Members

		public void SetBrowser(FirefoxHtmlEditor browser)
		{
			if (browser == null)
				throw new ArgumentNullException("browser");
			_browser = browser;
		}

		public virtual bool Copy()
		{
			// Short-circuits: a handled BeforeCopy returns true and leaves the clipboard
			// untouched.
			return OnBeforeCopy() || CopySelectionToClipboard();
		}

		public virtual bool Paste()
		{
			if (OnBeforePaste())
				return true;
			string text = ClipboardEx.GetText();
			// An empty clipboard returns false before any selection is examined.
			if (text.Length == 0)
				return false;

			text = text.Replace("\u00a0", "~");  // replace non breaking space with a tilde character

			// Pasting needs a window, a selection and a focus node, and both the anchor and focus
			// nodes must be editable; otherwise the document is left unchanged.
			if((_browser.Window != null) && (_browser.Window.Selection != null) && (_browser.Window.Selection.FocusNode != null))
			{
				if(!IsSelectionEditable(_browser.Window.Selection))
					return false;

				IHTMLSelectionObject selection = _browser.HtmlDocument2.GetSelection();
				if(selection == null)
					return false;

				IHTMLTxtRange range = (IHTMLTxtRange) (selection.createRange());
				// The pasted markup is either the HTML taken from the clipboard or, failing that,
				// the escaped plain text. The range is then selected so the document selection
				// follows the insert.
				range.pasteHTML(GetHtml(text));
				range.select();
				return true;
			}
			return false;
		}

		public virtual bool Cut()
		{
			if (OnBeforeCut())
				return true;
			// A missing selection is refused, as in Paste.
			if (_browser.Window.Selection == null || !IsSelectionEditable(_browser.Window.Selection))
				return false;
			// The copy comes first; if the clipboard write fails, false is returned and the
			// content is kept.
			if (!CopySelectionToClipboard())
				return false;
			DeleteSelection();
			return true;
		}

		public virtual void DeleteSelection()
		{
			var selection = _browser.Window.Selection;
			if (selection == null)
				return;
			// With no range there is nothing to delete, and the call returns quietly.
			var range = selection.GetSafeRange();
			if (range == null)
				return;
			range.DeleteContents();
		}

		#endregion

		/// <summary>
		/// Clipboard HTML is preferred, and insertingText is used only when no HTML could be
		/// extracted. So the tilde replacement made in Paste only reaches the document on that
		/// fallback path. Escaping turns "a&lt;b" into "a&amp;lt;b", so plain text is never read as
		/// markup.
		/// </summary>
		protected virtual string GetHtml(string insertingText)
		{
			string sourceHtml = HtmlAdaptorUtils.GetConvertedHtmlStringFromClipboard();
			string htmlContent = HtmlAdaptorUtils.ExtractHtmlContentFromClipboardFormattedHtml( sourceHtml, true );
			return htmlContent ?? System.Security.SecurityElement.Escape(insertingText);
		}

		/// <summary>
		/// Plain text comes from the text range, or from GetSelectionText when that range has no
		/// text; an empty fallback returns false. The HTML comes from cloning the DOM range and
		/// serializing the clone. Both formats go into one DataObject, so a target can pick either.
		/// </summary>
		private bool CopySelectionToClipboard()
		{
			var selection = _browser.Window.Selection;
			if (selection == null)
				return false;

			var htmlSelection = _browser.HtmlDocument2.GetSelection().createRange() as IHTMLTxtRange;
			string text = null;
			if (htmlSelection != null && htmlSelection.text != null )
			{
				text = htmlSelection.text;
			}
			else
			{
				text = _browser.GetSelectionText ();
				if( text.Length <= 0 )
					return false;
			}
			// replace non breaking spaces with regular space
			text = text.Replace("\u00a0", " ");

			var range = selection.GetSafeRange();
			if (range == null)
				return false;
			var frag = range.CloneContents();
			var html = frag.SerializeToHtml();
			var dataObj = new DataObject();
			dataObj.SetText(text);
			// FormatAsHtml supplies the bytes placed in a stream under the HTML clipboard format.
			dataObj.SetData(DataFormats.Html, new System.IO.MemoryStream(HtmlAdaptorUtils.FormatAsHtml(html)));
			return ClipboardEx.SetDataObject(dataObj);
		}

		/// <summary>
		/// Both ends of the selection are checked because a selection can start inside an editable
		/// node and end outside one.
		/// </summary>
		private bool IsSelectionEditable(GeckoSelection selection)
		{
			if (!_browser.IsNodeEditable(selection.AnchorNode))
				return false;
			if (!_browser.IsNodeEditable(selection.FocusNode))
				return false;
			return true;
		}
	}

	/// <summary>
	/// Copying is capped, and Cut and Paste always return false. Selections of 400 characters or
	/// fewer copy normally. Larger ones may copy up to a third of the body length, and never less
	/// than 400. Example: a 3000-character body gives a limit of 1000, so a 1500-character
	/// selection is cut to its first 1000 characters. A 600-character body gives max(200, 400) =
	/// 400.
	/// </summary>
	public class LimitedLengthCopyImplemenation : DefaultCopyPasteImplementation
	{
		private const int minResourceCopyLimit = 400;

		public override bool Copy()
		{
			string text = _browser.GetSelectionText();
			if (text.Length <= minResourceCopyLimit)
			{
				return base.Copy();
			}

			int docLength = _browser.GetBodyLength();
			var textLimit = Math.Max(docLength / 3, minResourceCopyLimit);
			if (text.Length <= textLimit)
			{
				return base.Copy();
			}
			IHTMLSelectionObject selection = _browser.HtmlDocument2.GetSelection();
			// Only an HtmlRangeObjectAdaptor can be shortened; any other range type returns false
			// without copying.
			var    htmlSelection = ((selection != null) ? selection.createRange() : null) as HtmlRangeObjectAdaptor;
			if (htmlSelection == null)
				return false;

			htmlSelection.SetOffsetAndLength(htmlSelection.Offset, textLimit);
			// Selecting the shortened range changes the document selection, which base.Copy then
			// reads; the user is left with the truncated selection.
			htmlSelection.select();
			return base.Copy() ;
		}

		public override bool Cut()
		{
			return false;
		}

		public override bool Paste()
		{
			return false;
		}
	}

	/// <summary>
	/// Works on the document's active element. When that element is an input, text is copied and
	/// pasted through its text range, and only Unicode text goes on the clipboard.
	/// </summary>
	public class HtmlFormCopyPasteImplementation : BaseHtmlCopyPaste, IHtmlEditorCopyPaste
	{
		private FirefoxHtmlEditor _browser;

		#region IHtmlEditorCopyPaste Members

		public void SetBrowser(FirefoxHtmlEditor browser)
		{
			if (browser == null)
				throw new ArgumentNullException("browser");

			_browser = browser;
		}

		public bool Copy()
		{
			if (OnBeforeCopy())
				return true;
			IHTMLElement activeElement = _browser.HtmlDocument2.GetActiveElement();
			if (!(activeElement is IHTMLInputElement))
			{
				// When no input has focus, the plain selection text is copied instead.
				return ClipboardEx.SetText(_browser.GetSelectionText(), TextDataFormat.UnicodeText);
			}
			IHTMLTxtRange range = ((IHTMLInputElement)activeElement).createTextRange();
			IHTMLTxtRange selRange = range.duplicate();
			// The start and end are each pushed back as far as they will go, and the negated move
			// counts are taken as the selection bounds. Example: if moveStart returns -6 and
			// moveEnd returns -11, the bounds are 6 and 11 and the size is 5.
			int beginningOfSelection = -selRange.moveStart("character", int.MinValue);
			int endOfSelection = -selRange.moveEnd("character", int.MinValue);

			int selectionSize = (endOfSelection - beginningOfSelection);
			if (selectionSize == 0) return false;

			// Copies only the selected part of range.text measured above.
			return ClipboardEx.SetText(PtxUtils.StringUtils.SafeSubstring(range.text, beginningOfSelection, selectionSize), TextDataFormat.UnicodeText);
		}

		public bool Paste()
		{
			if (OnBeforePaste())
				return true;
			string pasteText = ClipboardEx.GetText();
			if (pasteText.Length > 0)
			{
				IHTMLElement activeElement = _browser.HtmlDocument2.GetActiveElement();
				if (!(activeElement is IHTMLInputElement))
				{
					return false;
				}

				if (activeElement.HasAttribute("readonly"))
				{
					return false;
				}

				IHTMLInputElement activeInputElement = (IHTMLInputElement)activeElement;

				// Truncate the paste text so the input does not exceed its maximum length.
				int limit = activeInputElement.maxLength;
				// A limit of -1 means the input has no maxlength. The whole existing value is
				// counted. Example: with limit 10 and 7 existing characters, pasting "abcdef"
				// keeps "abc"; with 10 existing characters the paste text becomes empty.
				if (limit >= 0)
				{
					string existingText = activeInputElement.value;
					if (pasteText.Length + existingText.Length > limit)
					{
						pasteText = (existingText.Length >= limit) ? "": pasteText.Substring(0, limit - existingText.Length);
					}
				}

				IHTMLTxtRange range;

				try
				{
					range = activeInputElement.createTextRange();
				}
				catch (Exception)
				{
					// When no text range can be made, the entire value is replaced by the paste
					// text, not merged with it.
					activeInputElement.value = pasteText;
					return true;
				}

				range.text = pasteText;
				// Moving the start forward by the pasted length means the selection made next
				// begins after the inserted characters.
				range.moveStart("character", pasteText.Length);
				range.select();

				return true;
			}
			return false;
		}

		/// <summary>
		/// If a BeforeCopy handler marks the copy handled, Copy returns true and DeleteSelection
		/// still runs, even though nothing was copied.
		/// </summary>
		public bool Cut()
		{
			if (OnBeforeCut())
				return true;
			IHTMLElement activeElement = _browser.HtmlDocument2.GetActiveElement();
			if (activeElement == null)
				return false;

			if (activeElement.HasAttribute("readonly"))
			{
				return false;
			}

			if (!Copy())
				return false;
			DeleteSelection();
			return true;
		}

		public void DeleteSelection()
		{
			IHTMLElement activeElement = _browser.HtmlDocument2.GetActiveElement();
			if (!(activeElement is IHTMLInputElement))
			{
				return;
			}
			IHTMLTxtRange range = ((IHTMLInputElement)activeElement).createTextRange();
			// The length is read before the text is cleared, because the text assignment changes
			// what the range covers.
			int len = range.Length();
			range.text = string.Empty;
			range.moveEnd("character", -len);
			range.select();
		}

		#endregion
	}

	/// <summary>
	/// Edits a HtmlTextBox's own Text and selection values directly; SetBrowser does nothing here.
	/// </summary>
	public class HtmlTextBoxCopyPasteImplementation : BaseHtmlCopyPaste, IHtmlEditorCopyPaste
	{
		private HtmlTextBox _textBox;

		public HtmlTextBoxCopyPasteImplementation(HtmlTextBox textBox)
		{
			_textBox = textBox;
		}

		#region IHtmlEditorCopyPaste Members

		public void SetBrowser(FirefoxHtmlEditor browser)
		{
			// nothing
		}

		public bool Copy()
		{
			if (OnBeforeCopy())
				return true;

			if (_textBox.SelectionLength == 0)
				return false;
			// SafeSubstring is used so a selection reaching past the text does not throw.
			return ClipboardEx.SetText(PtxUtils.StringUtils.SafeSubstring(_textBox.Text,
				_textBox.SelectionStart, _textBox.SelectionLength), TextDataFormat.UnicodeText);
		}

		public bool Paste()
		{
			if (OnBeforePaste())
				return true;
			if (_textBox.ReadOnly || !_textBox.Enabled)
				return false;
			string pasteText = ClipboardEx.GetText();
			if (pasteText.Length > 0)
			{
				string text = _textBox.Text;
				// Both the start and the removed length are clamped into the current text.
				// Example: with Text "abcdef", start 2, length 2 and MaxLength 8, the cleaned text
				// is "abef" (4 characters), so up to 4 pasted characters fit. "XYZWV" then gives
				// "abXYZWef" with the caret at 6.
				var beginningOfSelection = Math.Max(0, Math.Min(text.Length, _textBox.SelectionStart));
				var cleanedText = text.Remove(beginningOfSelection,
					Math.Min(_textBox.SelectionLength, text.Length - beginningOfSelection));
				var trimLen = _textBox.MaxLength - cleanedText.Length;
				var pasteLen = Math.Min(trimLen, pasteText.Length);
				// When the cleaned text already fills MaxLength, pasteLen is 0 or less and the
				// text is left unchanged.
				if (pasteLen > 0)
				{
					_textBox.Text = cleanedText.Insert(beginningOfSelection, pasteText.Substring(0, pasteLen));
					_textBox.SelectionStart = beginningOfSelection + pasteLen;
					_textBox.SelectionLength = 0;
					return true;
				}
			}
			return false;
		}

		public bool Cut()
		{
			// Copy runs first and raises BeforeCopy. A handled BeforeCut then returns true after
			// the copy, without deleting.
			if (_textBox.ReadOnly || !_textBox.Enabled || !Copy())
				return false;
			if (OnBeforeCut())
				return true;
			DeleteSelection();
			return true;
		}

		public void DeleteSelection()
		{
			if (_textBox.ReadOnly || !_textBox.Enabled)
				return;
			int beginningOfSelection = _textBox.SelectionStart;
			// Unlike Paste, this does not clamp the selection, so Remove throws when the selection
			// lies outside the text.
			_textBox.Text = _textBox.Text.Remove(_textBox.SelectionStart, _textBox.SelectionLength);
			_textBox.SelectionStart = beginningOfSelection;
			_textBox.SelectionLength = 0;
		}

		#endregion
	}

	/// <summary>
	/// Edits the combo box's text without touching its option list. Paste has no length limit, and
	/// it removes from RawText while Copy and DeleteSelection use Text.
	/// </summary>
	public class HtmlEditableComboBoxCopyPasteImplementation : BaseHtmlCopyPaste, IHtmlEditorCopyPaste
	{
		private HtmlEditableComboBox _comboBox;

		public HtmlEditableComboBoxCopyPasteImplementation(HtmlEditableComboBox comboBox)
		{
			_comboBox = comboBox;
		}

		#region IHtmlEditorCopyPaste Members

		public void SetBrowser(FirefoxHtmlEditor browser)
		{
			// nothing
		}

		public bool Copy()
		{
			if (OnBeforeCopy())
				return true;
			if (_comboBox.SelectionLength == 0)
				return false;
			return ClipboardEx.SetText(_comboBox.Text.Substring(_comboBox.SelectionStart, _comboBox.SelectionLength), TextDataFormat.UnicodeText);
		}

		public bool Paste()
		{
			// The Enabled check comes before BeforePaste, so no paste event is raised for a
			// disabled combo box.
			if (!_comboBox.Enabled)
				return false;
			if (OnBeforePaste())
				return true;
			string pasteText = ClipboardEx.GetText();
			if (pasteText.Length == 0)
				return false;
			var beginningOfSelection = _comboBox.SelectionStart;
			string textBefore = _comboBox.RawText.Remove(beginningOfSelection, _comboBox.SelectionLength);
			_comboBox.SetTextWithOutChangingComboOptions(textBefore.Insert(beginningOfSelection, pasteText));
			_comboBox.SelectionStart = beginningOfSelection + pasteText.Length;
			_comboBox.SelectionLength = 0;
			return true;
		}

		public bool Cut()
		{
			if (!_comboBox.Enabled || !Copy())
				return false;
			if (OnBeforeCut())
				return true;
			DeleteSelection();
			return true;
		}

		public void DeleteSelection()
		{
			if (!_comboBox.Enabled)
				return;
			int beginningOfSelection = _comboBox.SelectionStart;
			_comboBox.SetTextWithOutChangingComboOptions(_comboBox.Text.Remove(_comboBox.SelectionStart, _comboBox.SelectionLength));
			_comboBox.SelectionStart = beginningOfSelection;
			_comboBox.SelectionLength = 0;
		}

		#endregion
	}

	/// <summary>
	/// Edits the text box of the grid's current cell. This class has no BeforeCopy, BeforeCut or
	/// BeforePaste hooks: its event accessors discard subscribers.
	/// </summary>
	public class HtmlDataGridViewCopyPasteImplementation : IHtmlEditorCopyPaste
	{
		private HtmlDataGridView _dataGridView;
		private FirefoxHtmlEditor _browser;

		public HtmlDataGridViewCopyPasteImplementation(HtmlDataGridView dataGridView)
		{
			_dataGridView = dataGridView;
		}

		#region IHtmlEditorCopyPaste Members

		public void SetBrowser(FirefoxHtmlEditor browser)
		{
			_browser = browser;
		}

		public bool Copy()
		{
			var textBox = _dataGridView.GetCurrentSelectedTextBox();
			if (textBox == null)
				return false;
			// SelectionStart and SelectionEnd are unsigned; their difference is cast to int, and a
			// result of zero or less means there is no selection.
			var selectedLength = (int)(textBox.SelectionEnd - textBox.SelectionStart);
			if (selectedLength <= 0)
				return false;
			var text = textBox.Value;
			return ClipboardEx.SetText(text.Substring((int)textBox.SelectionStart, selectedLength), TextDataFormat.UnicodeText);
		}

		public bool Paste()
		{
			var textBox = _dataGridView.GetCurrentSelectedTextBox();
			if (textBox == null)
				return false;
			var copiedText = ClipboardEx.GetText();
			if (copiedText.Length <= 0)
				return false;
			var text = textBox.Value;
			var selectedLength = (int)(textBox.SelectionEnd - textBox.SelectionStart);
			if (selectedLength > 0)
			{
				text = text.Remove((int)textBox.SelectionStart, selectedLength);
			}
			// The clipboard text is inserted at the old start. SelectionEnd is then set to start
			// plus the pasted length, so the new selection spans the inserted text.
			text = text.Insert((int)textBox.SelectionStart, copiedText);
			textBox.Value = text;
			textBox.SelectionEnd = textBox.SelectionStart + (uint)copiedText.Length;
			return true;
		}

		public bool Cut()
		{
			if (!Copy())
				return false;
			DeleteSelection();
			return true;
		}

		public void DeleteSelection()
		{
			var textBox = _dataGridView.GetCurrentSelectedTextBox();
			if (textBox == null)
				return;
			var text = textBox.Value;
			var selectedLength = (int)(textBox.SelectionEnd - textBox.SelectionStart);
			if (selectedLength <= 0)
				return;
			text = text.Remove((int)textBox.SelectionStart, selectedLength);
			textBox.Value = text;
			// Collapses the selection to the point where the removed text began.
			textBox.SelectionEnd = textBox.SelectionStart;
		}

		/// <summary>
		/// Adding or removing a handler has no effect, and no event is ever raised.
		/// </summary>
		public event HandledEventHandler BeforeCopy
		{
			add { }
			remove { }
		}

		public event HandledEventHandler BeforeCut
		{
			add { }
			remove { }
		}

		public event HandledEventHandler BeforePaste
		{
			add { }
			remove { }
		}

		#endregion
	}
}
