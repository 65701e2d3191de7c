/*
 * Wraps the Gecko DOM of a FirefoxHtmlEditor in adaptors that implement the IHTMLDOMNode,
 * IHTMLElement and related interfaces, so code written against those interfaces can work on the
 * Gecko document. Element adaptors come from the editor's Cache through CreateElementAdaptor, so
 * while an element lives, repeated lookups give the same adaptor. Document, lookup and selection
 * adaptors fetch the Gecko document through GeckoDom() on each call, and return null or empty
 * results when there is none. Selections become character offsets into the body's text through
 * HtmlRangeObjectAdaptor.TextOffsetOf, which createRange and SelectionDetails both rely on.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Adaptor.GeckoExtensions;
using Gecko;
using quavitra;

namespace Adaptor
{
	/// <summary>Keeps one adaptor per wrapped object for as long as the object lives.</summary>
	public class AdaptorWrapperCache<TKey, TValue> where TKey : class where TValue : class
	{
		/// <summary>
		/// Receives the editor and the wrapped object; it runs only for a key that has no entry
		/// yet.
		/// </summary>
		private readonly Func<FirefoxHtmlEditor, TKey, TValue> factory;
		/// <summary>
		/// The table holds keys weakly, so an entry goes away once its wrapped object is collected.
		/// It is not readonly because Clear replaces it.
		/// </summary>
		private ConditionalWeakTable<TKey, TValue> cache = new ConditionalWeakTable<TKey, TValue>();

		public AdaptorWrapperCache(Func<FirefoxHtmlEditor, TKey, TValue> factory)
		{
			this.factory = factory;
		}

		public TValue Get(FirefoxHtmlEditor editor, TKey key)
		{
			// GetValue calls the factory only on the first lookup of a key. Later calls return
			// that same adaptor even when they pass a different editor, so the editor of the first
			// call is the one kept.
			return cache.GetValue(key, k => factory(editor, k));
		}

		public void Clear()
		{
			// Swapping in a new table drops every entry at once. Adaptors handed out before stay
			// usable, but a later Get builds new ones, so an old and a new adaptor of the same
			// node are different objects.
			cache = new ConditionalWeakTable<TKey, TValue>();
		}
	}

	/// <summary>A DOM node seen as an IHTMLDOMNode.</summary>
	public class HTMLDOMNodeAdaptor : IHTMLDOMNode
	{
		internal readonly FirefoxHtmlEditor m_firefoxHtmlEditor;

		internal HTMLDOMNodeAdaptor(FirefoxHtmlEditor adaptor, GeckoNode node)
		{
			m_firefoxHtmlEditor = adaptor;
			Node = node;
		}

		internal GeckoNode Node { get; }

		public int nodeType => (int)Node.NodeType;

		public object nodeValue
		{
			// Elements report a null nodeValue; text and comment nodes report their text content.
			get => Node.NodeType == NodeType.Element ? null : Node.TextContent;
			set
			{
				// Setting the value on an element is ignored. A null value sets TextContent to
				// null.
				if (Node.NodeType != NodeType.Element)
					Node.TextContent = value?.ToString();
			}
		}

		public IHTMLDOMNode removeChild(IHTMLDOMNode oldChild)
		{
			// The cast needs oldChild to be one of these adaptors, or it throws
			// InvalidCastException. The caller gets back the very adaptor it passed in.
			Node.RemoveChild(((HTMLDOMNodeAdaptor)oldChild).Node);
			return oldChild;
		}
	}

	/// <summary>A comment; seen as an element (named "!") where a markup pointer passes it.</summary>
	public class HTMLCommentAdaptor : HTMLDOMNodeAdaptor, IHTMLElement
	{
		internal HTMLCommentAdaptor(FirefoxHtmlEditor adaptor, GeckoComment comment) : base(adaptor, comment)
		{
		}

		public string tagName => "!";
		public string id { get => null; set { } }
		public string className { get => null; set { } }
		public string innerHTML { get => ""; set { } }
		public string innerTextLegacy { get => ""; set { } }
		public string InnerText => "";
		public string outerHTML => "<!--" + Node.TextContent + "-->";
		/// <summary>
		/// When the parent is not an HTML element, the `as` cast gives null and so does this
		/// property.
		/// </summary>
		public IHTMLElement parentElement => HTMLElementAdaptor.CreateElementAdaptor(m_firefoxHtmlEditor, Node.ParentNode as GeckoHtmlElement);
		public IHTMLStyle style => null;
		public IHTMLDocument2 document => m_firefoxHtmlEditor.HtmlDocument2;
		public int offsetWidth => 0;
		public int offsetHeight => 0;
		public int offsetLeft => 0;
		public int offsetTop => 0;
		public object GetAttribute(string name) => null;
		/// <summary>
		/// The one-argument form returns null and this form returns DBNull.Value, matching how
		/// HTMLElementAdaptor reports a missing attribute.
		/// </summary>
		public object GetAttribute(string name, int flags) => DBNull.Value;
		public void SetAttribute(string name, string value) { }
		public bool HasAttribute(string name) => false;
		public void RemoveAttribute(string name) { }
		public void scrollIntoView(bool alignToTop) { }
	}

	/// <summary>A Gecko element seen as an IHTMLElement.</summary>
	public class HTMLElementAdaptor : HTMLDOMNodeAdaptor, IHTMLElement, IHTMLElement2
	{
		public readonly GeckoHtmlElement m_wrappedElement;

		internal HTMLElementAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement wrappedElement) : base(adaptor, wrappedElement)
		{
			m_wrappedElement = wrappedElement;
		}

		/// <summary>The one adaptor of the element (of the editor's cache); null for no element.</summary>
		public static HTMLElementAdaptor CreateElementAdaptor(FirefoxHtmlEditor editor, GeckoHtmlElement element)
		{
			// A null element gives null, so callers can pass the result of an `as` cast straight
			// in.
			return element == null ? null : editor.Cache.Get(editor, element);
		}

		public string tagName => m_wrappedElement.TagName;

		public string id
		{
			get => m_wrappedElement.Id;
			set => m_wrappedElement.Id = value;
		}

		public string className
		{
			get => m_wrappedElement.ClassName;
			set => m_wrappedElement.ClassName = value;
		}

		public string innerHTML
		{
			get => m_wrappedElement.InnerHtml;
			set => m_wrappedElement.InnerHtml = value;
		}

		public string innerTextLegacy
		{
			get => m_wrappedElement.TextContent;
			set => m_wrappedElement.InnerHtml = value;
		}

		public string outerHTML => m_wrappedElement.OuterHtml;

		public IHTMLElement parentElement => CreateElementAdaptor(m_firefoxHtmlEditor, m_wrappedElement.Parent);

		/// <summary>
		/// Each read builds a new adaptor over the element's style.
		/// </summary>
		public IHTMLStyle style => new HTMLStyleAdaptor(m_wrappedElement.Style);

		public IHTMLDocument2 document => m_firefoxHtmlEditor.HtmlDocument2;

		public int offsetWidth => m_wrappedElement.OffsetWidth;

		public int offsetHeight => m_wrappedElement.OffsetHeight;

		public int offsetLeft => m_wrappedElement.OffsetLeft;

		public int offsetTop => m_wrappedElement.OffsetTop;

		public object GetAttribute(string name) => m_wrappedElement.GetAttribute(name);

		/// <summary>
		/// A missing attribute comes back as DBNull.Value rather than null.
		/// </summary>
		public object GetAttribute(string name, int flags) => (object)m_wrappedElement.GetAttribute(name) ?? DBNull.Value;

		public string InnerText => m_wrappedElement.TextContent;

		/// <summary>
		/// Descendants that are not HTML elements are dropped. The collection is a list taken at
		/// this moment.
		/// </summary>
		public IHTMLElementCollection GetElementsByTagName(string tagName) =>
			new HTMLElementCollectionAdaptor(m_wrappedElement.GetElementsByTagName(tagName).OfType<GeckoHtmlElement>().Select(e => CreateElementAdaptor(m_firefoxHtmlEditor, e)));

		public void SetAttribute(string name, string value) => m_wrappedElement.SetAttribute(name, value);

		public bool HasAttribute(string name) => m_wrappedElement.HasAttribute(name);

		public void RemoveAttribute(string name) => m_wrappedElement.RemoveAttribute(name);

		public void scrollIntoView(bool alignToTop)
		{
		}
	}

	public class HTMLBodyAdaptor : HTMLElementAdaptor, IHTMLBodyElement
	{
		/// <summary>
		/// Takes the body of the current document once, at construction. The dereference of
		/// GeckoDom() throws NullReferenceException when no document is loaded.
		/// </summary>
		internal HTMLBodyAdaptor(FirefoxHtmlEditor adaptor) : base(adaptor, adaptor.GeckoDom().Body)
		{
		}

		/// <summary>A range over all the text of the body.</summary>
		public IHTMLTxtRange createTextRange()
		{
			// An empty range at offset 0 is made first and then moved onto this body element.
			var range = new HtmlRangeObjectAdaptor(m_firefoxHtmlEditor, 0, 0);
			range.moveToElementText(this);
			return range;
		}
	}

	public class HTMLFormElementAdaptor : HTMLElementAdaptor
	{
		internal HTMLFormElementAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement element) : base(adaptor, element)
		{
		}
	}

	public class HTMLInputTextAdaptor : HTMLInputAdaptor
	{
		internal HTMLInputTextAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement element) : base(adaptor, element)
		{
		}
	}

	public class HTMLOptionElement : HTMLElementAdaptor
	{
		internal HTMLOptionElement(FirefoxHtmlEditor adaptor, GeckoHtmlElement element) : base(adaptor, element)
		{
		}
	}

	public class HTMLTextAreaElementAdaptor : HTMLElementAdaptor
	{
		internal HTMLTextAreaElementAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement element) : base(adaptor, element)
		{
		}
	}

	/// <summary>An element with child elements to enumerate, such as a select's options.</summary>
	public class HTMLEnumerableHTMLElementAdaptor : HTMLElementAdaptor, IEnumerable
	{
		internal HTMLEnumerableHTMLElementAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement element) : base(adaptor, element)
		{
		}

		public IEnumerator GetEnumerator()
		{
			// Enumerates only direct children that are HTML elements, skipping text and comment
			// nodes. The query runs again on each call.
			return m_wrappedElement.ChildNodes.OfType<GeckoHtmlElement>().Select(e => CreateElementAdaptor(m_firefoxHtmlEditor, e)).GetEnumerator();
		}
	}

	public class HTMLStyleAdaptor : IHTMLStyle
	{
		private readonly GeckoStyle style;

		internal HTMLStyleAdaptor(GeckoStyle style)
		{
			this.style = style;
		}

		/// <summary>
		/// A null value is passed on as a null string.
		/// </summary>
		public void SetAttribute(string name, object value, int flags) => style.SetPropertyValue(name, value?.ToString());

		public string GetAttribute(string name) => style.GetPropertyValue(name);

		public void SetWidth(string width) => style.SetPropertyValue("width", width);

		public void SetFontSize(string size) => style.SetPropertyValue("font-size", size);

		public void SetFontFamily(string family) => style.SetPropertyValue("font-family", family);

		public void SetFontWeight(string weight) => style.SetPropertyValue("font-weight", weight);

		public string GetVisibility() => style.GetPropertyValue("visibility");
	}

	public class HTMLElementCollectionAdaptor : IHTMLElementCollection
	{
		private readonly List<HTMLElementAdaptor> elements;

		internal HTMLElementCollectionAdaptor(IEnumerable<HTMLElementAdaptor> elements)
		{
			// ToList takes a snapshot, so length and enumeration reflect the DOM when the
			// collection was made.
			this.elements = elements.ToList();
		}

		public int length => elements.Count;

		public IEnumerator GetEnumerator() => elements.GetEnumerator();
	}

	/// <summary>A style element of the document seen as a style sheet.</summary>
	public class HTMLStyleSheetAdaptor : IHTMLStyleSheet
	{
		private readonly GeckoHtmlElement styleElement;

		internal HTMLStyleSheetAdaptor(GeckoHtmlElement styleElement)
		{
			this.styleElement = styleElement;
		}

		/// <summary>
		/// Replaces the whole text of the style element.
		/// </summary>
		public void SetCssText(string css) => styleElement.TextContent = css;
	}

	public class HTMLStyleSheetsCollectionAdaptor : IHTMLStyleSheetsCollection
	{
		private readonly List<HTMLStyleSheetAdaptor> sheets;

		internal HTMLStyleSheetsCollectionAdaptor(IEnumerable<HTMLStyleSheetAdaptor> sheets)
		{
			this.sheets = sheets.ToList();
		}

		public int length => sheets.Count;

		/// <summary>
		/// Convert.ToInt32 accepts a boxed int or a numeric string such as "1". An index out of
		/// range throws ArgumentOutOfRangeException.
		/// </summary>
		public object Item(ref object index) => sheets[Convert.ToInt32(index)];
	}

	/// <summary>Element lookups on the editor's loaded document.</summary>
	public class DocHTMLAdaptor : IDocHTML
	{
		private readonly FirefoxHtmlEditor editor;

		internal DocHTMLAdaptor(FirefoxHtmlEditor editor)
		{
			this.editor = editor;
		}

		public IHTMLElement GetElementByID(string id)
		{
			// With no document, or an element that is not an HTML element, the result is null.
			return HTMLElementAdaptor.CreateElementAdaptor(editor, editor.GeckoDom()?.GetElementById(id) as GeckoHtmlElement);
		}

		public IHTMLElementCollection GetElementsByTagName(string tagName)
		{
			var document = editor.GeckoDom();
			// With no document this returns an empty collection, whereas GetStyleSheets returns
			// null.
			var elements = document == null ? Enumerable.Empty<GeckoHtmlElement>() : document.GetElementsByTagName(tagName).OfType<GeckoHtmlElement>();
			return new HTMLElementCollectionAdaptor(elements.Select(e => HTMLElementAdaptor.CreateElementAdaptor(editor, e)));
		}
	}

	/// <summary>The editor's document seen as an IHTMLDocument2.</summary>
	public partial class HtmlDocumentAdaptor : IHTMLDocument2
	{
		public HtmlDocumentAdaptor(FirefoxHtmlEditor adaptor)
		{
			FirefoxHtmlEditor = adaptor;
		}

		public FirefoxHtmlEditor FirefoxHtmlEditor { get; }

		public IHTMLElement GetBody() => HTMLElementAdaptor.CreateElementAdaptor(FirefoxHtmlEditor, FirefoxHtmlEditor.GeckoDom()?.Body);

		/// <summary>
		/// Null when there is no window or no selection. Otherwise the returned adaptor reads the
		/// window's selection through the editor.
		/// </summary>
		public IHTMLSelectionObject GetSelection() => FirefoxHtmlEditor.Window?.Selection == null ? null : new HtmlSelectionObjectAdaptor(FirefoxHtmlEditor);

		public IHTMLElement GetActiveElement() => HTMLElementAdaptor.CreateElementAdaptor(FirefoxHtmlEditor, FirefoxHtmlEditor.GeckoDom()?.ActiveElement);

		public IHTMLStyleSheetsCollection GetStyleSheets()
		{
			var document = FirefoxHtmlEditor.GeckoDom();
			if (document == null)
				return null;
			return new HTMLStyleSheetsCollectionAdaptor(document.GetElementsByTagName("style").OfType<GeckoHtmlElement>().Select(e => new HTMLStyleSheetAdaptor(e)));
		}
	}

	public partial class HtmlDocumentAdaptor
	{
		/// <summary>The elements an XPath of the form //TAG or //TAG[@attribute='value'] selects.</summary>
		public System.Collections.IEnumerable GetAll(string xpath)
		{
			// For "//div[@class='verse']", group 1 is div, group 2 is class and group 3 is verse.
			// For "//p" only group 1 matches. Any other form, such as "//div/p", or a value
			// holding a single quote, gives an empty result.
			var match = System.Text.RegularExpressions.Regex.Match(xpath, @"^//(\w+)(?:\[@([\w-]+)='([^']*)'\])?$");
			var document = FirefoxHtmlEditor.GeckoDom();
			if (!match.Success || document == null)
				return Enumerable.Empty<IHTMLElement>();
			// Without an attribute part every element of the tag is kept; with one, the value must
			// be equal. The list is a snapshot.
			return document.GetElementsByTagName(match.Groups[1].Value).OfType<GeckoHtmlElement>()
				.Where(e => !match.Groups[2].Success || e.GetAttribute(match.Groups[2].Value) == match.Groups[3].Value)
				.Select(e => HTMLElementAdaptor.CreateElementAdaptor(FirefoxHtmlEditor, e)).ToList();
		}
	}

	/// <summary>The window's selection seen as an IHTMLSelectionObject.</summary>
	public class HtmlSelectionObjectAdaptor : IHTMLSelectionObject
	{
		private readonly FirefoxHtmlEditor editor;

		internal HtmlSelectionObjectAdaptor(FirefoxHtmlEditor editor)
		{
			this.editor = editor;
		}

		public string SelectionType
		{
			get
			{
				var selection = editor.Window?.Selection;
				// "None" covers no selection, no ranges and a collapsed caret; anything else
				// counts as "Text".
				return selection == null || selection.RangeCount == 0 || selection.IsCollapsed ? "None" : "Text";
			}
		}

		/// <summary>A text range over the current selection; null when nothing is selected.</summary>
		public object createRange()
		{
			var range = editor.Window?.Selection?.GetSafeRange();
			if (range == null)
				return null;
			var body = editor.GeckoDom()?.Body;
			// Both ends are turned into character offsets into the body's text. A selection from
			// offset 5 to 12 gives start 5 and length 7.
			int start = HtmlRangeObjectAdaptor.TextOffsetOf(body, range.StartContainer, range.StartOffset);
			int end = HtmlRangeObjectAdaptor.TextOffsetOf(body, range.EndContainer, range.EndOffset);
			return new HtmlRangeObjectAdaptor(editor, start, end - start);
		}
	}

	/// <summary>The event object passed to listeners and edit designers.</summary>
	public class AdaptorHTMLEventObj : IHTMLEventObj
	{
		public string EventType { get; set; }

		public bool AltKey { get; set; }

		public bool CtrlKey { get; set; }

		public bool ShiftKey { get; set; }

		public int keyCode { get; set; }

		public bool CancelBubble { get; set; }

		public IHTMLElement SrcElement { get; set; }

		public int Button { get; set; }

		public int ClientX { get; set; }

		public int ClientY { get; set; }

		public int ScreenX { get; set; }

		public int ScreenY { get; set; }

		/// <summary>The typed character of a keypress.</summary>
		public string Qualifier { get; set; }
	}

	/// <summary>A mouse wheel event: the delta is 120 per notch, negative when scrolling down.</summary>
	public class AdaptorHtmlEventObj4 : AdaptorHTMLEventObj
	{
		public AdaptorHtmlEventObj4(int wheelDelta)
		{
			// Every wheel event object carries the fixed type "mousewheel".
			EventType = "mousewheel";
			this.wheelDelta = wheelDelta;
		}

		public int wheelDelta { get; }
	}

	/// <summary>Facts about the editor's selection or insertion point.</summary>
	public class SelectionDetails : ISelectionDetails
	{
		private readonly FirefoxHtmlEditor editor;

		internal SelectionDetails(FirefoxHtmlEditor editor)
		{
			this.editor = editor;
		}

		/// <summary>
		/// Read again on each access, so every check sees the current selection. A method that
		/// reads Range twice may get two different objects, which is why IsIPBeforeNewLine copies
		/// it into a local.
		/// </summary>
		private GeckoRange Range => editor.Window?.Selection?.GetSafeRange();

		public bool DoesSelectionOrInsertionPointExist() => Range != null;

		public bool DoesSelectionRangeExist() => Range != null && !Range.Collapsed;

		public IHTMLElement GetSelectionAnchorElement()
		{
			var node = Range?.StartContainer;
			// Climbs from a text node to the nearest HTML element ancestor. The result is null
			// when there is none.
			while (node != null && !(node is GeckoHtmlElement))
				node = node.ParentNode;
			return HTMLElementAdaptor.CreateElementAdaptor(editor, (GeckoHtmlElement)node);
		}

		/// <summary>True when a line break follows the insertion point.</summary>
		public bool IsIPBeforeNewLine()
		{
			var range = Range;
			if (range == null)
				return false;
			// An identity transform asks for the raw next character of the body text.
			var after = GetContextAfterSelection(1, s => s, s => null);
			if (after.Length > 0)
				return after[0] == '\n' || after[0] == '\r';
			// When no text follows: for a text container, take the next node in document order;
			// for an element container, take the child at StartOffset. ElementAtOrDefault gives
			// null past the last child.
			var next = range.StartContainer.NodeType == NodeType.Text ? range.StartContainer.GetDocumentOrderNextNode()
				: range.StartContainer.ChildNodes.ElementAtOrDefault((int)range.StartOffset);
			// Compares against the upper-case tag name "BR"; a null or non-element node gives
			// false.
			return (next as GeckoElement)?.TagName == "BR";
		}

		/// <summary>Up to <paramref name="length"/> characters of the text after the selection.</summary>
		public string GetContextAfterSelection(int length, Func<string, string> fromWordBreakRulesWithin, Func<string, string> thisRoutineFailsForGecko)
		{
			var range = Range;
			var body = editor.GeckoDom()?.Body;
			if (range == null || body == null)
				return "";
			var text = body.TextContent;
			// Body text "abcdef" with the end at offset 4 and length 3 gives Min(3, 2) = 2
			// characters, "ef". That text then passes through fromWordBreakRulesWithin.
			int end = HtmlRangeObjectAdaptor.TextOffsetOf(body, range.EndContainer, range.EndOffset);
			return fromWordBreakRulesWithin(text.Substring(end, Math.Min(length, text.Length - end)));
		}
	}
}
