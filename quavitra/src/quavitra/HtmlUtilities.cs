using System;
using System.Collections.Generic;
using System.Linq;
using Adaptor;
using Gecko;

namespace quavitra
{
	/// <summary>What lies beside a markup pointer in the direction it looks or moves.</summary>
	public enum MARKUP_CONTEXT_TYPE
	{
		/// <summary>Nothing: the edge of the document.</summary>
		CONTEXT_TYPE_None,
		CONTEXT_TYPE_Text,
		/// <summary>The tag of a child element, into which the pointer goes.</summary>
		CONTEXT_TYPE_EnterScope,
		/// <summary>The tag of the element that holds the pointer, out of which it goes.</summary>
		CONTEXT_TYPE_ExitScope,
		/// <summary>An element with no content (br, img ...) or a comment.</summary>
		CONTEXT_TYPE_NoScope
	}

	/// <summary>What an edit designer's handler returns: S_OK when it handled the event, S_FALSE to leave it to the editor.</summary>
	public enum HTMLEventObjConst
	{
		S_OK = 0,
		S_FALSE = 1
	}

	public interface IHTMLElement2
	{
		IHTMLElementCollection GetElementsByTagName(string tagName);
	}

	/// <summary>
	/// Selections, ranges and markup pointers of an editor's document: pointers are made at the edges of
	/// ranges and elements and walked over the document's tags and text.
	/// </summary>
	public static class HtmlUtilities
	{
		private static readonly HashSet<string> emptyElements = new HashSet<string> { "br", "img", "hr", "input", "meta", "link", "wbr", "col", "area", "base" };

		/// <summary>The document's selection as a text range; null when nothing is selected.</summary>
		public static IHTMLTxtRange GetSelection(IHTMLDocument2 document)
		{
			return document?.GetSelection()?.createRange() as IHTMLTxtRange;
		}

		public static IMarkupPointer GetStartPointer(IHTMLTxtRange range) => RangePointer(range, true);

		public static IMarkupPointer GetEndPointer(IHTMLTxtRange range) => RangePointer(range, false);

		/// <summary>A pointer just before the element's start tag.</summary>
		public static IMarkupPointer GetStartPointer(IHTMLElement element) => ElementPointer(element, true);

		/// <summary>A pointer just after the element's end tag.</summary>
		public static IMarkupPointer GetEndPointer(IHTMLElement element) => ElementPointer(element, false);

		public static IMarkupPointer DuplicatePointer(IMarkupPointer pointer)
		{
			var source = (MarkupPointerAdaptor)pointer;
			var copy = new MarkupPointerAdaptor(source.Editor);
			copy.SetLocation(source.Offset, source.Position);
			return copy;
		}

		/// <summary>
		/// Looks at (and with <paramref name="move"/> passes) what lies right of the pointer: text (up to
		/// <paramref name="charsLeft"/> characters, all when it is negative), a tag, or nothing at the end.
		/// </summary>
		public static void IMarkupPointer_Right(IMarkupPointer pointer, bool move, ref MARKUP_CONTEXT_TYPE context,
			ref IHTMLElement element, ref int charsLeft, ref string text)
		{
			Step((MarkupPointerAdaptor)pointer, true, move, out context, out element, ref charsLeft, out text);
		}

		public static void IMarkupPointer_Left(IMarkupPointer pointer, bool move, ref MARKUP_CONTEXT_TYPE context,
			ref IHTMLElement element, ref int charsLeft, ref string text)
		{
			Step((MarkupPointerAdaptor)pointer, false, move, out context, out element, ref charsLeft, out text);
		}

		/// <summary>The element whose start tag follows the range's end.</summary>
		public static IHTMLElement GetNextElement(IHTMLTxtRange range) => NextElements(GetEndPointer(range)).FirstOrDefault();

		/// <summary>The element whose end tag comes before the range's start.</summary>
		public static IHTMLElement GetPreviousElement(IHTMLTxtRange range) => PreviousElements(GetStartPointer(range)).FirstOrDefault();

		/// <summary>The elements whose tags lie left of the pointer, nearest first.</summary>
		public static IEnumerable<IHTMLElement> PreviousElements(IMarkupPointer pointer) => Elements(pointer, false);

		private static IEnumerable<IHTMLElement> NextElements(IMarkupPointer pointer) => Elements(pointer, true);

		private static IEnumerable<IHTMLElement> Elements(IMarkupPointer pointer, bool right)
		{
			var walker = DuplicatePointer(pointer);
			while (true)
			{
				var context = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
				IHTMLElement element = null;
				int chars = -1;
				string text = null;
				Step((MarkupPointerAdaptor)walker, right, true, out context, out element, ref chars, out text);
				if (context == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None)
					yield break;
				if (element != null && context != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text)
					yield return element;
			}
		}

		/// <summary>
		/// Moves the range's start by <paramref name="startMove"/> characters (and its end too unless
		/// <paramref name="keepEnd"/>), but not past the start of the element that holds the range's end.
		/// </summary>
		public static void MakeRangeInsideSameParentElement(IHTMLTxtRange range, int startMove, bool keepEnd)
		{
			var parent = range.parentElement();
			var bounds = range.duplicate();
			if (parent != null)
				bounds.moveToElementText(parent);
			var adaptor = (HtmlRangeObjectAdaptor)range;
			int end = adaptor.Offset + adaptor.Length;
			int start = Math.Max(adaptor.Offset + startMove, parent == null ? 0 : ((HtmlRangeObjectAdaptor)bounds).Offset);
			adaptor.SetOffsetAndLength(start, (keepEnd ? end : Math.Max(start, end + startMove)) - start);
		}

		private static IMarkupPointer RangePointer(IHTMLTxtRange range, bool start)
		{
			if (!(range is HtmlRangeObjectAdaptor adaptor))
				return null;
			var pointer = new MarkupPointerAdaptor(adaptor.Editor);
			pointer.SetLocation(start ? adaptor.Offset : adaptor.Offset + adaptor.Length, start ? adaptor.GetStartPointer() : adaptor.GetEndPointer());
			return pointer;
		}

		private static IMarkupPointer ElementPointer(IHTMLElement element, bool start)
		{
			if (!(element is HTMLDOMNodeAdaptor adaptor) || adaptor.Node.ParentNode == null)
				return null;
			var pointer = new MarkupPointerAdaptor(adaptor.m_firefoxHtmlEditor);
			pointer.MoveTo(adaptor.Node.ParentNode, (uint)(IndexOf(adaptor.Node) + (start ? 0 : 1)));
			return pointer;
		}

		private static int IndexOf(GeckoNode node) => node.ParentNode.ChildNodes.TakeWhile(n => n != node).Count();

		private static void Step(MarkupPointerAdaptor pointer, bool right, bool move, out MARKUP_CONTEXT_TYPE context,
			out IHTMLElement element, ref int charsLeft, out string text)
		{
			GeckoNode node = pointer.Node;
			uint offset = pointer.NodeOffset;
			element = null;
			text = null;
			while (node != null)
			{
				if (node.NodeType == NodeType.Text)
				{
					string data = node.TextContent ?? "";
					int available = right ? data.Length - (int)offset : (int)offset;
					if (available > 0)
					{
						int count = charsLeft <= 0 ? available : Math.Min(charsLeft, available);
						text = right ? data.Substring((int)offset, count) : data.Substring((int)offset - count, count);
						context = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text;
						charsLeft = count;
						if (move)
							pointer.MoveTo(node, right ? offset + (uint)count : offset - (uint)count);
						return;
					}
					// The edge of a text node is the same place as the point beside it in its parent.
					offset = (uint)(IndexOf(node) + (right ? 1 : 0));
					node = node.ParentNode;
					continue;
				}

				var children = node.ChildNodes;
				if (right ? offset < children.Count : offset > 0)
				{
					var child = children[right ? offset : offset - 1];
					if (child.NodeType == NodeType.Text)
					{
						node = child;
						offset = right ? 0 : (uint)(child.TextContent ?? "").Length;
						continue;
					}
					charsLeft = 0;
					element = Adapt(pointer.Editor, child);
					bool empty = !(child is GeckoElement childElement) || emptyElements.Contains(childElement.TagName.ToLowerInvariant());
					context = empty ? MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_NoScope : MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope;
					if (move)
					{
						if (empty)
							pointer.MoveTo(node, right ? offset + 1 : offset - 1);
						else
							pointer.MoveTo(child, right ? 0 : (uint)child.ChildNodes.Count);
					}
					return;
				}

				charsLeft = 0;
				if (node.ParentNode == null || !(node is GeckoElement))
					break;
				element = Adapt(pointer.Editor, node);
				context = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope;
				if (move)
					pointer.MoveTo(node.ParentNode, (uint)(IndexOf(node) + (right ? 1 : 0)));
				return;
			}
			charsLeft = 0;
			context = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
		}

		private static IHTMLElement Adapt(FirefoxHtmlEditor editor, GeckoNode node)
		{
			if (node is GeckoComment comment)
				return new HTMLCommentAdaptor(editor, comment);
			return HTMLElementAdaptor.CreateElementAdaptor(editor, node as GeckoHtmlElement);
		}
	}
}
