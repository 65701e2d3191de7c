using System.Collections.Generic;
using System.Linq;
using System.Text;
using Gecko;

namespace Adaptor.GeckoExtensions
{
	/// <summary>Document-order walks and selection helpers over Gecko nodes and editors.</summary>
	public static class GeckoExtensions
	{
		/// <summary>The descendants of a node in document order.</summary>
		public static IEnumerable<GeckoNode> DescendantNodes(this GeckoNode node)
		{
			foreach (var child in node.ChildNodes)
			{
				yield return child;
				foreach (var d in child.DescendantNodes())
					yield return d;
			}
		}

		public static bool IsTextNode(this GeckoNode node) => node != null && node.NodeType == NodeType.Text;

		/// <summary>Characters of a text or comment node, children of any other node.</summary>
		public static int GetNodeLength(this GeckoNode node) => node.NodeType == NodeType.Element || node.NodeType == NodeType.Document
			? node.ChildNodes.Count : (node.TextContent ?? "").Length;

		public static GeckoNode GetDocumentOrderNextNode(this GeckoNode node)
		{
			if (node.FirstChild != null)
				return node.FirstChild;
			for (var n = node; n != null; n = n.ParentNode)
				if (n.NextSibling != null)
					return n.NextSibling;
			return null;
		}

		public static GeckoNode GetDocumentOrderPreviousNode(this GeckoNode node)
		{
			var previous = node.PreviousSibling;
			if (previous == null)
				return node.ParentNode;
			while (previous.LastChild != null)
				previous = previous.LastChild;
			return previous;
		}

		public static GeckoNode GetDocumentOrderNextTextNode(this GeckoNode node)
		{
			var n = node.GetDocumentOrderNextNode();
			while (n != null && !n.IsTextNode())
				n = n.GetDocumentOrderNextNode();
			return n;
		}

		public static GeckoNode GetDocumentOrderPreviousTextNode(this GeckoNode node)
		{
			var n = node.GetDocumentOrderPreviousNode();
			while (n != null && !n.IsTextNode())
				n = n.GetDocumentOrderPreviousNode();
			return n;
		}

		public static bool IsSelectElement(this GeckoElement element) => element.TagName == "SELECT";

		/// <summary>The first range of the selection, or null when it has none.</summary>
		public static GeckoRange GetSafeRange(this GeckoSelection selection) => selection.RangeCount > 0 ? selection.GetRangeAt(0) : null;

		public static string SerializeToHtml(this GeckoNode fragment)
		{
			var sb = new StringBuilder();
			foreach (var child in fragment.ChildNodes)
				sb.Append(child is GeckoElement e ? e.OuterHtml : child.NodeType == NodeType.Text ? System.Security.SecurityElement.Escape(child.TextContent) : "");
			return sb.ToString();
		}

		/// <summary>The nearest element, this one or an ancestor, that says whether it is editable.</summary>
		public static GeckoHtmlElement GetFirstContentEditableElement(this GeckoHtmlElement element)
		{
			for (var e = element; e != null; e = e.Parent)
				if (e.HasAttribute("contenteditable"))
					return e;
			return null;
		}

		/// <summary>The document shown by the browser (FirefoxHtmlEditor hides Document with the old-style one).</summary>
		public static GeckoDocument GeckoDom(this GeckoWebBrowser browser) => browser.Document;

		public static bool IsDocumentReadonly(this GeckoWebBrowser browser) => browser.Document?.Body?.GetAttribute("contenteditable") != "true";

		public static string GetSelectionText(this GeckoWebBrowser browser) => browser.Window?.Selection?.ToString() ?? "";

		/// <summary>The anchor of the selection as a character offset in the body text.</summary>
		public static int GetAnchorOffset(this GeckoWebBrowser browser)
		{
			var selection = browser.Window?.Selection;
			if (selection?.AnchorNode == null)
				return -1;
			return HtmlRangeObjectAdaptor.TextOffsetOf(browser.Document.Body, selection.AnchorNode, (uint)selection.AnchorOffset);
		}

		/// <summary>Puts the insertion point at a character offset in the body text.</summary>
		public static void SetInsertionPoint(this FirefoxHtmlEditor editor, int offset)
		{
			new HtmlRangeObjectAdaptor(editor, offset, 0).select();
		}
	}
}
