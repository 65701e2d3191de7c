/*
 * Maps text ranges and markup pointers onto the Gecko DOM by counting characters of text nodes in
 * document order. A range keeps only an offset and a length into AllText. TextOffsetOf turns a
 * node point into such a count, PointAt turns a count back into a point, and ToGeckoRange combines
 * them whenever the document is read or edited. The input subclass replaces AllText with an
 * input's value and edits that string directly. Markup pointers cache the count for the node point
 * they hold and recompute it after MoveTo.
 */
using System;
using System.Linq;
using Adaptor.GeckoExtensions;
using Gecko;
using Gecko.DOM;
using quavitra;

namespace Adaptor
{
	/// <summary>
	/// A text range held as a character offset and length in the text of the document body;
	/// it is turned into a Gecko range where the document is read or changed.
	/// </summary>
	public class HtmlRangeObjectAdaptor : IHTMLTxtRange, IHTMLTextRangeMetrics
	{
		protected readonly FirefoxHtmlEditor m_firefoxHtmlEditor;

		public HtmlRangeObjectAdaptor(FirefoxHtmlEditor editor, int offset, int length)
		{
			m_firefoxHtmlEditor = editor;
			Offset = offset;
			Length = length;
		}

		public int Offset { get; private set; }

		public int Length { get; private set; }

		internal FirefoxHtmlEditor Editor => m_firefoxHtmlEditor;

		private GeckoHtmlElement Body => m_firefoxHtmlEditor.GeckoDom()?.Body;

		/// <summary>All the text the offsets count in.</summary>
		protected virtual string AllText => Body?.TextContent ?? "";

		/// <summary>
		/// Only the end is checked against the text, so an empty body passes for Offset 0 and
		/// Length 0.
		/// </summary>
		public bool RangeExistsInDocument => Body != null && Offset + Length <= AllText.Length;

		/// <summary>Characters of text before the boundary point (node, offset) within root.</summary>
		internal static int TextOffsetOf(GeckoNode root, GeckoNode node, uint offset)
		{
			if (root == null)
				return 0;
			// A collapsed range at the boundary point lets ComparePoint say whether each text
			// node's end lies before, at or after it.
			var point = root.OwnerDocument.CreateRange();
			point.SetStart(node, offset);
			point.SetEnd(node, offset);
			int total = 0;
			// When node is an element, offset is a child index and is never added, so only the
			// text before that child is summed.
			foreach (var text in root.DescendantNodes().Where(n => n.NodeType == NodeType.Text))
			{
				if (text == node)
					return total + (int)offset;
				// ComparePoint gives -1 or 0 when the text node ends at or before the point, so
				// its whole length counts.
				if (point.ComparePoint(text, (uint)text.GetNodeLength()) <= 0)
					total += text.GetNodeLength();
				else
					break;
			}
			return total;
		}

		/// <summary>The boundary point at a character offset within root.</summary>
		private static Tuple<GeckoNode, uint> PointAt(GeckoNode root, int offset)
		{
			int total = 0;
			foreach (var text in root.DescendantNodes().Where(n => n.NodeType == NodeType.Text))
			{
				// Using >= puts an offset on the border of two nodes at the end of the first: for
				// texts "ab" and "cd", offset 2 gives ("ab", 2), not ("cd", 0).
				if (total + text.GetNodeLength() >= offset)
					return Tuple.Create(text, (uint)(offset - total));
				total += text.GetNodeLength();
			}
			// An offset past all the text, or a root with no text nodes, maps to the end of root.
			return Tuple.Create(root, (uint)root.ChildNodes.Count);
		}

		/// <summary>This range as a Gecko range of the body.</summary>
		internal GeckoRange ToGeckoRange()
		{
			// Body must be non-null here; both ends are resolved separately, so a zero Length
			// gives a collapsed range.
			var body = Body;
			var range = body.OwnerDocument.CreateRange();
			var start = PointAt(body, Offset);
			var end = PointAt(body, Offset + Length);
			range.SetStart(start.Item1, start.Item2);
			range.SetEnd(end.Item1, end.Item2);
			return range;
		}

		/// <summary>
		/// Returns the (node, offset) tuple that MarkupPointerAdaptor.SetLocation and Node expect.
		/// </summary>
		public object GetStartPointer() => PointAt(Body, Offset);

		public object GetEndPointer() => PointAt(Body, Offset + Length);

		public void SetOffsetAndLength(int offset, int length)
		{
			Offset = offset;
			Length = length;
		}

		public void SetFromMarkupPointers(IMarkupPointer start, IMarkupPointer finish)
		{
			int startOffset = ((MarkupPointerAdaptor)start).Offset;
			SetOffsetAndLength(startOffset, ((MarkupPointerAdaptor)finish).Offset - startOffset);
		}

		public virtual string text
		{
			get
			{
				var all = AllText;
				// Offset is clamped to the text and the length to what remains: for "hello" with
				// Offset 3 and Length 10 this returns "lo".
				int start = Math.Min(Offset, all.Length);
				return all.Substring(start, Math.Min(Length, all.Length - start));
			}
			set
			{
				var range = ToGeckoRange();
				// The new text node goes in at the range start and Offset is kept, so once Length
				// is reset the range covers exactly the new text.
				range.DeleteContents();
				range.InsertNode(m_firefoxHtmlEditor.GeckoDom().CreateTextNode(value ?? ""));
				Length = (value ?? "").Length;
			}
		}

		public virtual string htmlText => ToGeckoRange().CloneContents().SerializeToHtml();

		public int move(string unit, int count)
		{
			collapse(true);
			int old = Offset;
			// Collapses first, then shifts by count; the long sum avoids overflow and the result
			// is clamped to [0, text length]. unit is not read. With Offset 3, text length 5 and
			// count 10, Offset becomes 5 and 2 is returned.
			Offset = Math.Max(0, Math.Min(AllText.Length, (int)Math.Max(int.MinValue, Math.Min(int.MaxValue, (long)Offset + count))));
			return Offset - old;
		}

		public int moveStart(string unit, int count)
		{
			int end = Offset + Length;
			int old = Offset;
			// The end stays fixed and the start is clamped to [0, end]: Offset 2, Length 3 and
			// count 4 give Offset 5, Length 0, returning 3.
			Offset = (int)Math.Max(0, Math.Min(end, (long)Offset + count));
			Length = end - Offset;
			return Offset - old;
		}

		public int moveEnd(string unit, int count)
		{
			int end = Offset + Length;
			// The new end stays between Offset and the text length; the return is how far the end
			// actually moved.
			int newEnd = (int)Math.Max(Offset, Math.Min(AllText.Length, (long)end + count));
			Length = newEnd - Offset;
			return newEnd - end;
		}

		public void collapse(bool start)
		{
			if (!start)
				Offset += Length;
			Length = 0;
		}

		/// <summary>
		/// Offset and Length are copied, so the duplicate moves on its own while sharing the editor
		/// and, for the input subclass, the input.
		/// </summary>
		public IHTMLTxtRange duplicate() => (IHTMLTxtRange)MemberwiseClone();

		/// <summary>Replaces the range with the markup; the range then collapses after it.</summary>
		public virtual void pasteHTML(string html)
		{
			var range = ToGeckoRange();
			range.DeleteContents();
			var fragment = range.CreateContextualFragment(html);
			// The text is measured before InsertNode, because inserting a DocumentFragment moves
			// its children out and leaves it empty.
			int inserted = fragment.TextContent.Length;
			range.InsertNode(fragment);
			Offset += inserted;
			Length = 0;
		}

		public virtual void select()
		{
			var selection = m_firefoxHtmlEditor.Window?.Selection;
			if (selection == null)
				return;
			selection.RemoveAllRanges();
			selection.AddRange(ToGeckoRange());
		}

		public IHTMLElement parentElement()
		{
			var ancestor = ToGeckoRange().CommonAncestorContainer;
			// When the common ancestor is a text node, its parent element is used.
			var element = ancestor as GeckoHtmlElement ?? ancestor.ParentElement as GeckoHtmlElement;
			return HTMLElementAdaptor.CreateElementAdaptor(m_firefoxHtmlEditor, element);
		}

		public void moveToElementText(IHTMLElement element)
		{
			var wrapped = ((HTMLElementAdaptor)element).m_wrappedElement;
			// The point (element, 0) counts all text before the element's first child, so the
			// range spans exactly the element's text.
			Offset = TextOffsetOf(Body, wrapped, 0);
			Length = wrapped.TextContent.Length;
		}

		int IHTMLTxtRange.Length() => Length;

		/// <summary>Nothing is laid out: the range is always at the top.</summary>
		public int offsetTop => 0;

		public void ScrollIntoView(bool alignToTop)
		{
			// Scrolls the window's selection, which is this range only after select(); alignToTop
			// is not read.
			m_firefoxHtmlEditor.Window?.Selection?.ScrollIntoView(0, true, -1, -1);
		}
	}

	/// <summary>A text range over the value of an input element.</summary>
	public class HtmlInputRangeObjectAdaptor : HtmlRangeObjectAdaptor
	{
		private readonly GeckoInputElement input;

		public HtmlInputRangeObjectAdaptor(FirefoxHtmlEditor editor, HTMLInputAdaptor inputAdaptor)
			: base(editor, 0, ((GeckoInputElement)inputAdaptor.m_wrappedElement).Value.Length)
		{
			input = (GeckoInputElement)inputAdaptor.m_wrappedElement;
		}

		protected override string AllText => input.Value;

		public override string text
		{
			get => base.text;
			set
			{
				int start = Math.Min(Offset, AllText.Length);
				// Splices the value as a string: value "hello", Offset 1, Length 3 and new text
				// "X" give "hXo" with the range on "X".
				input.Value = AllText.Remove(start, Math.Min(Length, AllText.Length - start)).Insert(start, value ?? "");
				SetOffsetAndLength(start, (value ?? "").Length);
			}
		}

		public override string htmlText => System.Security.SecurityElement.Escape(text);

		public override void pasteHTML(string html)
		{
			// Markup is put in as literal text, then the range collapses after it.
			text = html;
			collapse(false);
		}

		public override void select()
		{
			input.Focus();
			input.SelectionStart = (uint)Offset;
			input.SelectionEnd = (uint)(Offset + Length);
		}
	}

	/// <summary>A position in the document: a character offset and the node point it stands for.</summary>
	public class MarkupPointerAdaptor : IMarkupPointer
	{
		private int offset;
		/// <summary>
		/// False means offset no longer matches Position and is recomputed on the next read of
		/// Offset.
		/// </summary>
		private bool offsetKnown;

		public MarkupPointerAdaptor(FirefoxHtmlEditor editor)
		{
			Editor = editor;
		}

		internal FirefoxHtmlEditor Editor { get; }

		/// <summary>Characters of body text before the pointer.</summary>
		public int Offset
		{
			get
			{
				if (!offsetKnown && Node != null)
				{
					// Counts over the body of the node's own document; with no Node the last
					// stored offset, 0 at first, is returned.
					offset = HtmlRangeObjectAdaptor.TextOffsetOf(Node.OwnerDocument?.Body, Node, NodeOffset);
					offsetKnown = true;
				}
				return offset;
			}
		}

		public object Position { get; private set; }

		internal GeckoNode Node => (Position as Tuple<GeckoNode, uint>)?.Item1;

		internal uint NodeOffset => (Position as Tuple<GeckoNode, uint>)?.Item2 ?? 0;

		public void SetLocation(int offset, object position)
		{
			// The offset is taken as matching position without being checked.
			this.offset = offset;
			offsetKnown = true;
			Position = position;
		}

		/// <summary>Moves the pointer to a boundary point: a character of a text node or a child index of an element.</summary>
		internal void MoveTo(GeckoNode node, uint nodeOffset)
		{
			Position = Tuple.Create(node, nodeOffset);
			offsetKnown = false;
		}

		public bool IsLeftOf(IMarkupPointer other)
		{
			var pointer = (MarkupPointerAdaptor)other;
			if (Node == null || pointer.Node == null)
				return Offset < pointer.Offset;
			// A document's OwnerDocument is null, so a pointer on the document itself builds the
			// range from the document.
			var point = (Node as GeckoDocument ?? Node.OwnerDocument).CreateRange();
			point.SetStart(Node, NodeOffset);
			point.SetEnd(Node, NodeOffset);
			// ComparePoint is 1 when the other point lies after this one; equal points give false.
			return point.ComparePoint(pointer.Node, pointer.NodeOffset) > 0;
		}

		public void IsLeftOf(IMarkupPointer other, ref bool result) => result = IsLeftOf(other);

		public void CurrentScope(out IHTMLElement scope)
		{
			var node = Node;
			while (node != null && !(node is GeckoHtmlElement))
				node = node.ParentNode;
			scope = HTMLElementAdaptor.CreateElementAdaptor(Editor, (GeckoHtmlElement)node);
		}
	}
}
