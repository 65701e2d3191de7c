// Stand-in for the Geckofx embedded browser engine (not served here): a plain in-memory DOM of the
// loaded HTML with the node, element and style members the editor adaptors call. No layout, no renderer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Gecko.DOM;

namespace Gecko
{
	public enum NodeType
	{
		Element = 1,
		Attribute = 2,
		Text = 3,
		Comment = 8,
		Document = 9,
		DocumentFragment = 11
	}

	/// <summary>A node of the in-memory document tree.</summary>
	public class GeckoNode : nsIDOMNode, nsIDOMEventTarget
	{
		internal GeckoNode parent;
		internal readonly List<GeckoNode> children = new List<GeckoNode>();
		private readonly Dictionary<string, List<nsIDOMEventListener>> listeners = new Dictionary<string, List<nsIDOMEventListener>>();

		internal GeckoNode(GeckoDocument owner)
		{
			OwnerDocument = owner;
		}

		public GeckoDocument OwnerDocument { get; internal set; }

		public virtual NodeType NodeType => NodeType.DocumentFragment;

		public virtual string NodeName => "#document-fragment";

		public GeckoNode ParentNode => parent;

		public GeckoElement ParentElement => parent as GeckoElement;

		/// <summary>
		/// Each call returns a fresh snapshot of the children, so a collection held across a change
		/// does not follow it. In the DOM, childNodes is live.
		/// </summary>
		public GeckoNodeCollection ChildNodes => new GeckoNodeCollection(children);

		public bool HasChildNodes => children.Count > 0;

		public GeckoNode FirstChild => children.FirstOrDefault();

		public GeckoNode LastChild => children.LastOrDefault();

		public GeckoNode NextSibling => parent == null ? null : parent.children.ElementAtOrDefault(parent.children.IndexOf(this) + 1);

		public GeckoNode PreviousSibling => parent == null ? null : parent.children.ElementAtOrDefault(parent.children.IndexOf(this) - 1);

		internal int Index => parent == null ? -1 : parent.children.IndexOf(this);

		/// <summary>Number of boundary positions: characters for text, children otherwise.</summary>
		internal virtual int Length => children.Count;

		public virtual string TextContent
		{
			get
			{
				var sb = new StringBuilder();
				foreach (var n in Descendants().OfType<GeckoTextNode>())
					sb.Append(n.Data);
				return sb.ToString();
			}
			set
			{
				foreach (var c in children.ToArray())
					RemoveChild(c);
				if (!string.IsNullOrEmpty(value))
					AppendChild(new GeckoTextNode(OwnerDocument, value));
			}
		}

		/// <summary>This node's descendants in document order.</summary>
		internal IEnumerable<GeckoNode> Descendants()
		{
			foreach (var c in children)
			{
				yield return c;
				foreach (var d in c.Descendants())
					yield return d;
			}
		}

		internal bool IsAncestorOf(GeckoNode node)
		{
			for (var n = node?.parent; n != null; n = n.parent)
				if (n == this)
					return true;
			return false;
		}

		public GeckoNode AppendChild(GeckoNode node)
		{
			return InsertBefore(node, null);
		}

		public GeckoNode InsertBefore(GeckoNode newChild, GeckoNode refChild)
		{
			if (newChild.NodeType == NodeType.DocumentFragment)
			{
				foreach (var c in newChild.children.ToArray())
					InsertBefore(c, refChild);
				return newChild;
			}
			// Unlike the DOM, nothing stops newChild from being this node or one of its ancestors,
			// which the DOM rejects. Also, when refChild is newChild itself, removing it first
			// makes the lookup below miss and throw. The DOM leaves the node where it is in that
			// case.
			newChild.parent?.RemoveChild(newChild);
			int index = refChild == null ? children.Count : children.IndexOf(refChild);
			if (index < 0)
				throw new GeckoException("The node before which the new node is to be inserted is not a child of this node.");
			children.Insert(index, newChild);
			newChild.parent = this;
			newChild.SetOwner(OwnerDocument);
			OwnerDocument?.OnChanged(this);
			return newChild;
		}

		public GeckoNode RemoveChild(GeckoNode child)
		{
			if (!children.Remove(child))
				throw new GeckoException("The node to be removed is not a child of this node.");
			child.parent = null;
			OwnerDocument?.OnChanged(this);
			return child;
		}

		private void SetOwner(GeckoDocument owner)
		{
			OwnerDocument = owner;
			foreach (var c in children)
				c.SetOwner(owner);
		}

		public GeckoNode CloneNode(bool deep)
		{
			var clone = ShallowClone();
			if (deep)
				foreach (var c in children)
					clone.AppendChild(c.CloneNode(true));
			return clone;
		}

		internal virtual GeckoNode ShallowClone()
		{
			return new GeckoDocumentFragment(OwnerDocument);
		}

		internal virtual void WriteHtml(StringBuilder sb)
		{
			foreach (var c in children)
				c.WriteHtml(sb);
		}

		public void AddEventListener(nsAString type, nsIDOMEventListener listener, bool useCapture, bool wantsUntrusted, int argc)
		{
			// A listener registered twice for the same type is called twice here. The DOM ignores
			// a repeat registration with the same type, listener and capture flag.
			if (!listeners.TryGetValue(type.ToString(), out var list))
				listeners[type.ToString()] = list = new List<nsIDOMEventListener>();
			list.Add(listener);
		}

		public void RemoveEventListener(nsAString type, nsIDOMEventListener listener, bool useCapture)
		{
			if (listeners.TryGetValue(type.ToString(), out var list))
				list.Remove(listener);
		}

		/// <summary>Calls the listeners registered for the event type on this node and its ancestors.</summary>
		internal void Dispatch(string type)
		{
			// Each listener receives null instead of an event object, and the capture flag is
			// never used, so there is no capture phase. The engine hands every listener the event.
			for (var n = this; n != null; n = n.parent)
				if (n.listeners.TryGetValue(type, out var list))
					foreach (var l in list.ToArray())
						l.HandleEvent(null);
		}

		public override string ToString()
		{
			return NodeName;
		}
	}

	public class GeckoDocumentFragment : GeckoNode
	{
		internal GeckoDocumentFragment(GeckoDocument owner) : base(owner)
		{
		}
	}

	public class GeckoTextNode : GeckoNode
	{
		public GeckoTextNode(GeckoDocument owner, string data) : base(owner)
		{
			Data = data ?? "";
		}

		public string Data { get; set; }

		public override NodeType NodeType => NodeType.Text;

		public override string NodeName => "#text";

		internal override int Length => Data.Length;

		public override string TextContent
		{
			get => Data;
			set
			{
				Data = value ?? "";
				OwnerDocument?.OnChanged(this);
			}
		}

		internal override GeckoNode ShallowClone()
		{
			return new GeckoTextNode(OwnerDocument, Data);
		}

		internal override void WriteHtml(StringBuilder sb)
		{
			var p = (parent as GeckoElement)?.LocalName;
			sb.Append(p == "script" || p == "style" ? Data : HtmlParser.Escape(Data, false));
		}
	}

	public class GeckoComment : GeckoNode
	{
		public GeckoComment(GeckoDocument owner, string data) : base(owner)
		{
			Data = data ?? "";
		}

		public string Data { get; set; }

		public override NodeType NodeType => NodeType.Comment;

		public override string NodeName => "#comment";

		internal override int Length => Data.Length;

		public override string TextContent
		{
			get => Data;
			set => Data = value ?? "";
		}

		internal override GeckoNode ShallowClone()
		{
			return new GeckoComment(OwnerDocument, Data);
		}

		internal override void WriteHtml(StringBuilder sb)
		{
			sb.Append("<!--").Append(Data).Append("-->");
		}
	}

	public class GeckoNodeCollection : IEnumerable<GeckoNode>
	{
		private readonly List<GeckoNode> nodes;

		internal GeckoNodeCollection(IEnumerable<GeckoNode> nodes)
		{
			this.nodes = nodes.ToList();
		}

		public GeckoNode this[uint index] => nodes[(int)index];

		public int Count => nodes.Count;

		public IEnumerator<GeckoNode> GetEnumerator() => nodes.GetEnumerator();

		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public class GeckoElement : GeckoNode, nsIDOMElement
	{
		private readonly List<KeyValuePair<string, string>> attributes = new List<KeyValuePair<string, string>>();

		internal GeckoElement(GeckoDocument owner, string localName) : base(owner)
		{
			LocalName = localName.ToLowerInvariant();
		}

		/// <summary>Wraps a DOM element for the caller (the stand-in's elements are their own wrappers).</summary>
		public static GeckoElement CreateDomElementWrapper(mozIDOMWindowProxy window, nsIDOMElement element)
		{
			return (GeckoElement)element;
		}

		public string LocalName { get; }

		public override NodeType NodeType => NodeType.Element;

		public override string NodeName => TagName;

		public string TagName => LocalName.ToUpperInvariant();

		public string Id
		{
			get => GetAttribute("id") ?? "";
			set => SetAttribute("id", value);
		}

		public string ClassName
		{
			get => GetAttribute("class") ?? "";
			set => SetAttribute("class", value);
		}

		public IEnumerable<KeyValuePair<string, string>> Attributes => attributes;

		public string GetAttribute(string name)
		{
			name = name.ToLowerInvariant();
			foreach (var a in attributes)
				if (a.Key == name)
					return a.Value;
			return null;
		}

		public bool HasAttribute(string name) => GetAttribute(name) != null;

		public virtual void SetAttribute(string name, string value)
		{
			name = name.ToLowerInvariant();
			int i = attributes.FindIndex(a => a.Key == name);
			var pair = new KeyValuePair<string, string>(name, value ?? "");
			if (i < 0)
				attributes.Add(pair);
			else
				attributes[i] = pair;
			OwnerDocument?.OnChanged(this);
		}

		public void RemoveAttribute(string name)
		{
			attributes.RemoveAll(a => a.Key == name.ToLowerInvariant());
			OwnerDocument?.OnChanged(this);
		}

		public GeckoElement GetElementById(string id) => Descendants().OfType<GeckoElement>().FirstOrDefault(e => e.GetAttribute("id") == id);

		public IEnumerable<GeckoElement> GetElementsByTagName(string tagName)
		{
			// The result is a list built at call time. The DOM's getElementsByTagName gives a live
			// collection that follows later changes.
			return Descendants().OfType<GeckoElement>().Where(e => tagName == "*" || e.LocalName == tagName.ToLowerInvariant()).ToList();
		}

		public nsIDOMElement DOMElement => this;

		internal override GeckoNode ShallowClone()
		{
			var clone = OwnerDocument.CreateElement(LocalName);
			foreach (var a in attributes)
				clone.attributes.Add(a);
			return clone;
		}

		public string InnerHtml
		{
			get
			{
				var sb = new StringBuilder();
				base.WriteHtml(sb);
				return sb.ToString();
			}
			set
			{
				foreach (var c in children.ToArray())
					RemoveChild(c);
				AppendChild(HtmlParser.ParseFragment(OwnerDocument, value ?? "", LocalName));
			}
		}

		public string OuterHtml
		{
			get
			{
				var sb = new StringBuilder();
				WriteHtml(sb);
				return sb.ToString();
			}
		}

		internal override void WriteHtml(StringBuilder sb)
		{
			sb.Append('<').Append(LocalName);
			foreach (var a in attributes)
				sb.Append(' ').Append(a.Key).Append("=\"").Append(HtmlParser.Escape(a.Value, true)).Append('"');
			sb.Append('>');
			if (HtmlParser.IsVoid(LocalName))
				return;
			base.WriteHtml(sb);
			sb.Append("</").Append(LocalName).Append('>');
		}
	}

	public class GeckoHtmlElement : GeckoElement
	{
		internal GeckoHtmlElement(GeckoDocument owner, string localName) : base(owner, localName)
		{
		}

		public GeckoHtmlElement Parent => ParentElement as GeckoHtmlElement;

		public nsIDOMElement DOMHtmlElement => this;

		public GeckoStyle Style => new GeckoStyle(this, false);

		/// <summary>The inline styles of this element and, for properties it lacks, of its ancestors.</summary>
		public GeckoStyle ComputedStyle => new GeckoStyle(this, true);

		public string ContentEditable
		{
			get => GetAttribute("contenteditable") ?? "inherit";
			set => SetAttribute("contenteditable", value);
		}

		/// <summary>No layout is done: every offset and size is 0.</summary>
		public int OffsetWidth => 0;

		public int OffsetHeight => 0;

		public int OffsetLeft => 0;

		public int OffsetTop => 0;

		/// <summary>
		/// Only the document's active element changes. Unlike the engine, no focus or blur DOM
		/// event is dispatched and the browser's DomFocus event does not fire.
		/// </summary>
		public void Focus()
		{
			if (OwnerDocument != null)
				OwnerDocument.ActiveElement = this;
		}

		public void Blur()
		{
			if (OwnerDocument != null && OwnerDocument.ActiveElement == this)
				OwnerDocument.ActiveElement = OwnerDocument.Body;
		}
	}

	/// <summary>The declarations of an element's style attribute.</summary>
	public class GeckoStyle
	{
		private readonly GeckoElement element;
		private readonly bool computed;

		internal GeckoStyle(GeckoElement element, bool computed)
		{
			this.element = element;
			this.computed = computed;
		}

		private static List<KeyValuePair<string, string>> Parse(GeckoElement e)
		{
			var result = new List<KeyValuePair<string, string>>();
			foreach (var decl in (e.GetAttribute("style") ?? "").Split(';'))
			{
				int colon = decl.IndexOf(':');
				if (colon > 0)
					result.Add(new KeyValuePair<string, string>(decl.Substring(0, colon).Trim().ToLowerInvariant(), decl.Substring(colon + 1).Trim()));
			}
			return result;
		}

		public string CssText
		{
			get => string.Join(" ", Parse(element).Select(d => d.Key + ": " + d.Value + ";"));
			set => element.SetAttribute("style", value);
		}

		public string GetPropertyValue(string name)
		{
			name = name.ToLowerInvariant();
			for (var e = element; e != null; e = computed ? e.ParentElement : null)
			{
				var found = Parse(e).Where(d => d.Key == name).ToList();
				if (found.Count > 0)
					return found.Last().Value;
			}
			return "";
		}

		public void SetPropertyValue(string name, string value)
		{
			var decls = Parse(element);
			decls.RemoveAll(d => d.Key == name.ToLowerInvariant());
			if (!string.IsNullOrEmpty(value))
				decls.Add(new KeyValuePair<string, string>(name.ToLowerInvariant(), value));
			element.SetAttribute("style", string.Join(" ", decls.Select(d => d.Key + ": " + d.Value + ";")));
		}
	}

	public class GeckoDomDocument : GeckoNode, nsIDOMDocument
	{
		internal GeckoDomDocument() : base(null)
		{
		}

		public override NodeType NodeType => NodeType.Document;

		public override string NodeName => "#document";

		/// <summary>The window showing this document.</summary>
		public GeckoWindow DefaultView { get; internal set; }
	}

	public class GeckoDocument : GeckoDomDocument
	{
		private GeckoHtmlElement activeElement;

		public GeckoDocument()
		{
			OwnerDocument = this;
		}

		/// <summary>Raised after any change to the tree, an attribute or a text.</summary>
		internal event Action<GeckoNode> Changed;

		internal void OnChanged(GeckoNode node)
		{
			Changed?.Invoke(node);
		}

		public nsIDOMDocument DomObject => this;

		public GeckoElement DocumentElement => children.OfType<GeckoElement>().FirstOrDefault();

		public GeckoHtmlElement Body => DocumentElement?.children.OfType<GeckoHtmlElement>().FirstOrDefault(e => e.LocalName == "body");

		public GeckoHtmlElement Head => DocumentElement?.children.OfType<GeckoHtmlElement>().FirstOrDefault(e => e.LocalName == "head");

		public GeckoHtmlElement ActiveElement
		{
			get => activeElement != null && Body != null && (activeElement == Body || Body.IsAncestorOf(activeElement)) ? activeElement : Body;
			internal set => activeElement = value;
		}

		public GeckoElement GetElementById(string id) => DocumentElement?.GetElementById(id);

		public IEnumerable<GeckoElement> GetElementsByTagName(string tagName) => DocumentElement == null
			? Enumerable.Empty<GeckoElement>()
			: new[] { DocumentElement }.Where(e => e.LocalName == tagName.ToLowerInvariant()).Concat(DocumentElement.GetElementsByTagName(tagName));

		public GeckoHtmlElement CreateElement(string tagName)
		{
			switch (tagName.ToLowerInvariant())
			{
				case "input": return new GeckoInputElement(this);
				case "select": return new GeckoSelectElement(this);
				case "a": return new GeckoAnchorElement(this);
				case "img": return new GeckoImageElement(this);
				case "form": return new GeckoFormElement(this);
				default: return new GeckoHtmlElement(this, tagName);
			}
		}

		public GeckoTextNode CreateTextNode(string data) => new GeckoTextNode(this, data);

		public GeckoComment CreateComment(string data) => new GeckoComment(this, data);

		public GeckoDocumentFragment CreateDocumentFragment() => new GeckoDocumentFragment(this);

		public GeckoRange CreateRange() => new GeckoRange(this);
	}

	public class GeckoException : Exception
	{
		public GeckoException(string message) : base(message)
		{
		}
	}
}

namespace Gecko.DOM
{
	public class GeckoInputElement : GeckoHtmlElement
	{
		private string value;

		internal GeckoInputElement(GeckoDocument owner) : base(owner, "input")
		{
		}

		public string Type => GetAttribute("type") ?? "text";

		public string Value
		{
			get => value ?? GetAttribute("value") ?? "";
			set
			{
				this.value = value ?? "";
				SelectionStart = SelectionEnd = (uint)this.value.Length;
				OwnerDocument?.OnChanged(this);
			}
		}

		public uint SelectionStart { get; set; }

		public uint SelectionEnd { get; set; }

		public bool ReadOnly
		{
			get => HasAttribute("readonly");
			set
			{
				if (value)
					SetAttribute("readonly", "readonly");
				else
					RemoveAttribute("readonly");
			}
		}

		/// <summary>
		/// Checked reads and writes the checked attribute here. In the DOM, the checked state is
		/// kept apart from the attribute, which only sets its default, so the two can differ there.
		/// </summary>
		public bool Checked
		{
			get => HasAttribute("checked");
			set
			{
				if (value)
					SetAttribute("checked", "checked");
				else
					RemoveAttribute("checked");
			}
		}

		public GeckoFormElement Form
		{
			get
			{
				for (var e = ParentElement; e != null; e = e.ParentElement)
					if (e is GeckoFormElement form)
						return form;
				return null;
			}
		}

		public void Select()
		{
			Focus();
			SelectionStart = 0;
			SelectionEnd = (uint)Value.Length;
		}
	}

	public class GeckoSelectElement : GeckoHtmlElement
	{
		internal GeckoSelectElement(GeckoDocument owner) : base(owner, "select")
		{
		}

		private List<GeckoElement> Options => GetElementsByTagName("option").ToList();

		private static string OptionValue(GeckoElement option) => option.GetAttribute("value") ?? option.TextContent;

		/// <summary>The value of the selected option, or of the first option when none is selected.</summary>
		public string Value
		{
			get
			{
				var options = Options;
				var selected = options.FirstOrDefault(o => o.HasAttribute("selected")) ?? options.FirstOrDefault();
				return selected == null ? "" : OptionValue(selected);
			}
			// This setter writes selected attributes, whereas the DOM changes option selectedness
			// and leaves the attributes alone. When no option matches, every option loses the
			// attribute and the getter then falls back to the first option's value. The DOM leaves
			// nothing selected and reads an empty value.
			set
			{
				foreach (var option in Options)
				{
					if (OptionValue(option) == value)
						option.SetAttribute("selected", "selected");
					else
						option.RemoveAttribute("selected");
				}
			}
		}
	}

	public class GeckoAnchorElement : GeckoHtmlElement
	{
		internal GeckoAnchorElement(GeckoDocument owner) : base(owner, "a")
		{
		}

		public string Href => GetAttribute("href") ?? "";
	}

	public class GeckoImageElement : GeckoHtmlElement
	{
		internal GeckoImageElement(GeckoDocument owner) : base(owner, "img")
		{
		}
	}

	public class GeckoFormElement : GeckoHtmlElement
	{
		internal GeckoFormElement(GeckoDocument owner) : base(owner, "form")
		{
		}

		public string Action => GetAttribute("action") ?? "";
	}
}
