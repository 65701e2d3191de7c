/*
 * Declares contracts only: the interfaces and enums carry no code, and the classes are plain
 * carriers whose constructors store their arguments in read-only properties. The Cancel properties
 * are the one writable part, so an event handler can answer the code that raised the event;
 * HtmlForm, for one, sets BeforeNavigateEventArgs.Cancel for every link. The delegates fix the
 * shapes of the editor's events, drag and drop callbacks included.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Gecko;

namespace quavitra
{
	/// <summary>
	/// The document model the controls program against: element, node, range, selection and event
	/// objects named after the browser object model; the Adaptor namespace implements them over Gecko.
	/// </summary>
	public interface IHTMLDOMNode
	{
		int nodeType { get; }

		object nodeValue { get; set; }

		IHTMLDOMNode removeChild(IHTMLDOMNode oldChild);
	}

	public interface IHTMLStyle
	{
		void SetAttribute(string name, object value, int flags);

		string GetAttribute(string name);

		void SetWidth(string width);

		void SetFontSize(string size);

		void SetFontFamily(string family);

		void SetFontWeight(string weight);

		string GetVisibility();
	}

	public interface IHTMLElement
	{
		string tagName { get; }

		string id { get; set; }

		string className { get; set; }

		string innerHTML { get; set; }

		/// <summary>Reads the element's text; a written value is taken as markup.</summary>
		string innerTextLegacy { get; set; }

		string outerHTML { get; }

		IHTMLElement parentElement { get; }

		IHTMLStyle style { get; }

		IHTMLDocument2 document { get; }

		int offsetWidth { get; }

		int offsetHeight { get; }

		int offsetLeft { get; }

		int offsetTop { get; }

		/// <summary>The attribute's value (a string), or null when the element has no such attribute.</summary>
		object GetAttribute(string name);

		/// <summary>The attribute's value, or DBNull.Value when the element has no such attribute.</summary>
		object GetAttribute(string name, int flags);

		/// <summary>The element's text.</summary>
		string InnerText { get; }

		void SetAttribute(string name, string value);

		bool HasAttribute(string name);

		void RemoveAttribute(string name);

		void scrollIntoView(bool alignToTop);
	}

	/// <summary>
	/// Non-generic, so enumerated items arrive as object and need a cast; length gives the count
	/// without enumerating.
	/// </summary>
	public interface IHTMLElementCollection : System.Collections.IEnumerable
	{
		int length { get; }
	}

	public interface IHTMLBodyElement
	{
		IHTMLTxtRange createTextRange();
	}

	public interface IHTMLInputElement
	{
		string value { get; set; }

		int maxLength { get; set; }

		IHTMLTxtRange createTextRange();
	}

	public interface IHTMLTxtRange
	{
		string text { get; set; }

		string htmlText { get; }

		int move(string unit, int count);

		int moveStart(string unit, int count);

		int moveEnd(string unit, int count);

		void collapse(bool start);

		/// <summary>
		/// HtmlUtilities.MakeRangeInsideSameParentElement moves a duplicate onto the parent element
		/// to read its bounds while the original keeps its place, so a duplicate must move
		/// independently of its source.
		/// </summary>
		IHTMLTxtRange duplicate();

		void pasteHTML(string html);

		void select();

		IHTMLElement parentElement();

		void moveToElementText(IHTMLElement element);

		int Length();
	}

	public interface IHTMLTextRangeMetrics
	{
		int offsetTop { get; }
	}

	public interface IHTMLSelectionObject
	{
		string SelectionType { get; }

		/// <summary>
		/// Returns object; HtmlUtilities.GetSelection casts it with as to IHTMLTxtRange, so any
		/// other kind of range becomes null there.
		/// </summary>
		object createRange();
	}

	public interface IHTMLStyleSheet
	{
		void SetCssText(string css);
	}

	public interface IHTMLStyleSheetsCollection
	{
		int length { get; }

		object Item(ref object index);
	}

	public interface IHTMLDocument2
	{
		IHTMLElement GetBody();

		IHTMLSelectionObject GetSelection();

		IHTMLElement GetActiveElement();

		IHTMLStyleSheetsCollection GetStyleSheets();

		/// <summary>The elements an XPath of the form //TAG or //TAG[@attribute='value'] selects.</summary>
		System.Collections.IEnumerable GetAll(string xpath);
	}

	/// <summary>
	/// EventType holds lower-case names such as click, keydown and mousewheel, which HtmlForm and
	/// HtmlZoomHelper compare against; keyCode is compared there with Windows Forms Keys values
	/// such as Keys.Oemplus and Keys.Subtract.
	/// </summary>
	public interface IHTMLEventObj
	{
		string EventType { get; }

		bool AltKey { get; }

		bool CtrlKey { get; }

		bool ShiftKey { get; }

		int keyCode { get; }

		bool CancelBubble { get; set; }

		/// <summary>
		/// May be null, which HtmlForm checks before reading the id.
		/// </summary>
		IHTMLElement SrcElement { get; }
	}

	/// <summary>Sees every editor event; a method returning 0 (S_OK) marks the event handled.</summary>
	public interface IHTMLEditDesigner
	{
		/// <summary>
		/// HTMLEventObjConst names the return values: S_OK is 0, S_FALSE is 1.
		/// </summary>
		int PreHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj);

		int PostHandleEvent(int inEvtDispId, IHTMLEventObj pIEventObj);

		int TranslateAccelerator(int inEvtDispId, IHTMLEventObj pIEventObj);

		int PostEditorEventNotify(int inEvtDispId, IHTMLEventObj pIEventObj);
	}

	/// <summary>
	/// HtmlUtilities casts pointers to MarkupPointerAdaptor, so the pointers it is given must be of
	/// that class.
	/// </summary>
	public interface IMarkupPointer
	{
		/// <summary>The element that contains the pointer.</summary>
		void CurrentScope(out IHTMLElement scope);

		/// <summary>Sets result to whether this pointer lies before <paramref name="other"/> in the document.</summary>
		void IsLeftOf(IMarkupPointer other, ref bool result);
	}

	public interface IMarkupContainer
	{
	}

	public enum ELEMENT_TAG_ID
	{
		TAGID_NULL = 0
	}

	/// <summary>
	/// Argument order differs: the range comes first in MovePointersToRange and last in
	/// MoveRangeToPointers.
	/// </summary>
	public interface IMarkupServices2
	{
		void CreateMarkupPointer(out IMarkupPointer ppPointer);

		void MovePointersToRange(IHTMLTxtRange pIRange, IMarkupPointer pPointerStart, IMarkupPointer pPointerFinish);

		void MoveRangeToPointers(IMarkupPointer pPointerStart, IMarkupPointer pPointerFinish, IHTMLTxtRange pIRange);
	}

	/// <summary>The old-style document object; the Gecko editor has none.</summary>
	public interface HTMLDocument
	{
		GeckoHtmlElement Body { get; }

		GeckoNode CreateTextNode(string data);
	}

	/// <summary>
	/// Values run 0 to 2 in declaration order; HtmlEditorAdaptor's DefaultPreamble and
	/// DocumentEncoding take them.
	/// </summary>
	public enum EncodingType
	{
		WindowsCurrent,
		UTF8,
		Unicode
	}

	public class HtmlEventArgs : EventArgs
	{
		public HtmlEventArgs(IHTMLEventObj e)
		{
			Event = e;
		}

		public IHTMLEventObj Event { get; }
	}

	public class ReadyStateChangedEventArgs : EventArgs
	{
		public ReadyStateChangedEventArgs(string readyState)
		{
			ReadyState = readyState;
		}

		/// <summary>
		/// A state name as a string; HtmlForm runs OnControlReady only when it equals complete.
		/// </summary>
		public string ReadyState { get; }
	}

	public class BeforeNavigateEventArgs : EventArgs
	{
		public BeforeNavigateEventArgs(string target, IHTMLElement srcElement)
		{
			Target = target;
			SrcElement = srcElement;
		}

		public string Target { get; }

		public IHTMLElement SrcElement { get; }

		/// <summary>
		/// Starts false; HtmlForm sets it to true for every navigation and reports the target to
		/// OnHtmlLinkClicked instead.
		/// </summary>
		public bool Cancel { get; set; }
	}

	public class BeforePasteArgs : EventArgs
	{
		public bool Cancel { get; set; }
	}

	/// <summary>
	/// Carries only the target: unlike BeforeNavigateEventArgs it has no source element and no
	/// Cancel flag.
	/// </summary>
	public class HtmlNavigateEventArgs : EventArgs
	{
		public HtmlNavigateEventArgs(string target)
		{
			Target = target;
		}

		public string Target { get; }
	}

	public delegate void HtmlEventHandler(object sender, HtmlEventArgs e);

	public delegate void ReadyStateChangedHandler(object sender, ReadyStateChangedEventArgs e);

	public delegate void BeforeNavigateEventHandler(object sender, BeforeNavigateEventArgs e);

	/// <summary>
	/// Uses the Windows Forms KeyEventArgs, so a handler can set Handled or SuppressKeyPress on it.
	/// </summary>
	public delegate void BeforeShortcutEventHandler(object sender, KeyEventArgs e);

	public delegate void BeforePasteHandler(object sender, BeforePasteArgs e);

	public delegate void UpdateUIHandler(object sender, EventArgs e);

	public delegate void HtmlNavigateEventHandler(object sender, HtmlNavigateEventArgs e);

	/// <summary>
	/// This delegate and the two below share one shape: the dragged data and a point named
	/// screenPoint in, the allowed drop effect out.
	/// </summary>
	public delegate DragDropEffects DragEnteredHandler(DataObject data, Point screenPoint);

	public delegate DragDropEffects GetDropTypeHandler(DataObject data, Point screenPoint);

	public delegate DragDropEffects DragDroppedHandler(DataObject data, Point screenPoint);

	public delegate bool DragDropStartedHandler();

	public delegate void DragLeavedHandler();
}
