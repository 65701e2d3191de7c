// Stand-in for the Geckofx embedded browser engine (not served here): DOM ranges and the window's
// selection over the in-memory node tree. No layout: client rectangles are empty.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;

namespace Gecko
{
	/// <summary>
	/// Models DOM ranges over the in-memory node tree as start and end boundary points, each a
	/// container and an offset. Compare orders two points by walking their ancestor chains.
	/// CloneContents, DeleteContents and InsertNode work from those comparisons. GeckoSelection
	/// holds at most one range, and each AddRange replaces the one before.
	/// </summary>
	public class GeckoRange
	{
		private readonly GeckoDocument document;

		internal GeckoRange(GeckoDocument document)
		{
			this.document = document;
			StartContainer = EndContainer = document;
		}

		public GeckoNode StartContainer { get; private set; }

		public uint StartOffset { get; private set; }

		public GeckoNode EndContainer { get; private set; }

		public uint EndOffset { get; private set; }

		public bool Collapsed => StartContainer == EndContainer && StartOffset == EndOffset;

		public Rectangle BoundingClientRect => Rectangle.Empty;

		public GeckoNode CommonAncestorContainer
		{
			get
			{
				for (var n = StartContainer; n != null; n = n.parent)
					if (n == EndContainer || n.IsAncestorOf(EndContainer))
						return n;
				return document;
			}
		}

		public void SetStart(GeckoNode node, uint offset)
		{
			StartContainer = node;
			// An offset past the node's length is clamped in this stub, where the DOM throws an
			// IndexSizeError.
			StartOffset = Math.Min(offset, (uint)node.Length);
			if (Compare(EndContainer, (int)EndOffset, node, (int)StartOffset) < 0 || EndContainer.OwnerDocument != node.OwnerDocument)
				Collapse(true);
		}

		public void SetEnd(GeckoNode node, uint offset)
		{
			EndContainer = node;
			EndOffset = Math.Min(offset, (uint)node.Length);
			if (Compare(StartContainer, (int)StartOffset, node, (int)EndOffset) > 0 || StartContainer.OwnerDocument != node.OwnerDocument)
				Collapse(false);
		}

		public void SetStartAfter(GeckoNode node) => SetStart(node.parent, (uint)node.Index + 1);

		public void SetEndAfter(GeckoNode node) => SetEnd(node.parent, (uint)node.Index + 1);

		public void SetStartBefore(GeckoNode node) => SetStart(node.parent, (uint)node.Index);

		public void SetEndBefore(GeckoNode node) => SetEnd(node.parent, (uint)node.Index);

		public void SelectNodeContents(GeckoNode node)
		{
			StartContainer = EndContainer = node;
			StartOffset = 0;
			EndOffset = (uint)node.Length;
		}

		public void Collapse(bool toStart)
		{
			if (toStart)
			{
				EndContainer = StartContainer;
				EndOffset = StartOffset;
			}
			else
			{
				StartContainer = EndContainer;
				StartOffset = EndOffset;
			}
		}

		public GeckoRange CloneRange()
		{
			var r = new GeckoRange(document);
			r.StartContainer = StartContainer;
			r.StartOffset = StartOffset;
			r.EndContainer = EndContainer;
			r.EndOffset = EndOffset;
			return r;
		}

		/// <summary>-1 when the point is before the range, 0 when in it, 1 when after it.</summary>
		public short ComparePoint(GeckoNode node, uint offset)
		{
			if (Compare(node, (int)offset, StartContainer, (int)StartOffset) < 0)
				return -1;
			return (short)(Compare(node, (int)offset, EndContainer, (int)EndOffset) > 0 ? 1 : 0);
		}

		/// <summary>Compares two boundary points in document order: -1, 0 or 1.</summary>
		internal static int Compare(GeckoNode a, int aOffset, GeckoNode b, int bOffset)
		{
			if (a == b)
				return aOffset.CompareTo(bOffset);
			if (a.IsAncestorOf(b))
			{
				var child = b;
				while (child.parent != a)
					child = child.parent;
				return child.Index < aOffset ? 1 : -1;
			}
			if (b.IsAncestorOf(a))
				return -Compare(b, bOffset, a, aOffset);
			var aChain = Ancestors(a);
			var bChain = Ancestors(b);
			int i = 0;
			while (i < aChain.Count && i < bChain.Count && aChain[i] == bChain[i])
				i++;
			if (i == 0 || i >= aChain.Count || i >= bChain.Count)
				return 0;
			return aChain[i].Index.CompareTo(bChain[i].Index);
		}

		private static List<GeckoNode> Ancestors(GeckoNode n)
		{
			var list = new List<GeckoNode>();
			for (; n != null; n = n.parent)
				list.Insert(0, n);
			return list;
		}

		/// <summary>The part [from, to) of a node's positions that lies inside the range.</summary>
		private bool Intersect(GeckoNode node, out int from, out int to)
		{
			from = Compare(node, 0, StartContainer, (int)StartOffset) >= 0 ? 0
				: node == StartContainer ? (int)StartOffset : node.Length + 1;
			to = Compare(node, node.Length, EndContainer, (int)EndOffset) <= 0 ? node.Length
				: node == EndContainer ? (int)EndOffset : -1;
			return from < to || (from == to && node.Length == 0 && from == 0 && Compare(node, 0, StartContainer, (int)StartOffset) > 0 && Compare(node, 0, EndContainer, (int)EndOffset) < 0);
		}

		private GeckoNode CloneInRange(GeckoNode node)
		{
			if (!Intersect(node, out int from, out int to))
				return null;
			if (node is GeckoTextNode text)
				return new GeckoTextNode(document, text.Data.Substring(from, to - from));
			var clone = node.ShallowClone();
			bool whole = from == 0 && to == node.Length;
			foreach (var c in node.children)
			{
				var cc = CloneInRange(c);
				if (cc != null)
					clone.AppendChild(cc);
			}
			return whole || clone.HasChildNodes || node is GeckoComment ? clone : null;
		}

		public GeckoDocumentFragment CloneContents()
		{
			var fragment = document.CreateDocumentFragment();
			if (Collapsed)
				return fragment;
			var ancestor = CommonAncestorContainer;
			if (ancestor is GeckoTextNode text)
			{
				fragment.AppendChild(new GeckoTextNode(document, text.Data.Substring((int)StartOffset, (int)(EndOffset - StartOffset))));
				return fragment;
			}
			foreach (var c in ancestor.children)
			{
				var cc = CloneInRange(c);
				if (cc != null)
					fragment.AppendChild(cc);
			}
			return fragment;
		}

		/// <summary>Removes the range's contents, splitting partly selected texts, and collapses it to its start.</summary>
		public void DeleteContents()
		{
			if (Collapsed)
				return;
			if (StartContainer == EndContainer && StartContainer is GeckoTextNode single)
			{
				single.TextContent = single.Data.Remove((int)StartOffset, (int)(EndOffset - StartOffset));
				Collapse(true);
				return;
			}
			if (EndContainer is GeckoTextNode endText)
			{
				var tail = Split(endText, (int)EndOffset);
				SetEnd(tail.parent, (uint)tail.Index);
			}
			if (StartContainer is GeckoTextNode startText)
			{
				if (EndContainer == startText.parent && EndOffset > startText.Index)
					EndOffset++;
				var tail = Split(startText, (int)StartOffset);
				SetStart(tail.parent, (uint)tail.Index);
			}
			var ancestor = CommonAncestorContainer;
			var remove = new List<GeckoNode>();
			foreach (var n in ancestor.Descendants().ToList())
			{
				if (!remove.Any(r => r.IsAncestorOf(n)) && Compare(n.parent, n.Index, StartContainer, (int)StartOffset) >= 0
					&& Compare(n.parent, n.Index + 1, EndContainer, (int)EndOffset) <= 0)
					remove.Add(n);
			}
			foreach (var n in remove)
				n.parent.RemoveChild(n);
			Collapse(true);
		}

		/// <summary>Splits a text node at the offset; returns the new node holding the tail.</summary>
		private GeckoTextNode Split(GeckoTextNode text, int offset)
		{
			var tail = new GeckoTextNode(document, text.Data.Substring(offset));
			text.Data = text.Data.Substring(0, offset);
			text.parent.InsertBefore(tail, text.NextSibling);
			return tail;
		}

		/// <summary>Inserts a node at the start of the range, splitting a text node there.</summary>
		public void InsertNode(GeckoNode node)
		{
			if (StartContainer is GeckoTextNode text)
				text.parent.InsertBefore(node, Split(text, (int)StartOffset));
			else
				StartContainer.InsertBefore(node, StartContainer.children.ElementAtOrDefault((int)StartOffset));
		}

		public GeckoDocumentFragment CreateContextualFragment(string html) => HtmlParser.ParseFragment(document, html, null);

		public override string ToString() => CloneContents().TextContent;
	}

	/// <summary>The window's selection: at most one range.</summary>
	public class GeckoSelection : nsISelection, nsISelectionPrivate
	{
		private readonly List<GeckoRange> ranges = new List<GeckoRange>();

		internal GeckoSelection(GeckoDocument document)
		{
			Document = document;
		}

		internal GeckoDocument Document { get; }

		public object DomSelection => this;

		public int RangeCount => ranges.Count;

		public GeckoNode AnchorNode => ranges.FirstOrDefault()?.StartContainer;

		public int AnchorOffset => (int)(ranges.FirstOrDefault()?.StartOffset ?? 0);

		public GeckoNode FocusNode => ranges.FirstOrDefault()?.EndContainer;

		public int FocusOffset => (int)(ranges.FirstOrDefault()?.EndOffset ?? 0);

		public bool IsCollapsed => ranges.Count == 0 || ranges[0].Collapsed;

		public GeckoRange GetRangeAt(int index) => ranges[index];

		/// <summary>
		/// Gecko keeps earlier ranges and can hold several; in this stub the new range replaces
		/// them.
		/// </summary>
		public void AddRange(GeckoRange range)
		{
			ranges.Clear();
			ranges.Add(range);
		}

		public void RemoveAllRanges() => ranges.Clear();

		public void SelectAllChildren(GeckoNode node)
		{
			var r = Document.CreateRange();
			r.SelectNodeContents(node);
			AddRange(r);
		}

		public void Collapse(GeckoNode node, int offset)
		{
			var r = Document.CreateRange();
			r.SetStart(node, (uint)offset);
			r.SetEnd(node, (uint)offset);
			AddRange(r);
		}

		/// <summary>
		/// With no range, the DOM throws an InvalidStateError; in this stub the call does nothing.
		/// </summary>
		public void CollapseToStart() => ranges.FirstOrDefault()?.Collapse(true);

		public void CollapseToEnd() => ranges.FirstOrDefault()?.Collapse(false);

		public void StartBatchChanges()
		{
		}

		public void EndBatchChanges()
		{
		}

		public void ScrollIntoView(short region, bool isSynchronous, short vPercent, short hPercent)
		{
		}

		/// <summary>Moving by words or lines needs layout, which the stand-in lacks: the selection stays.</summary>
		public void Modify(nsAString alter, nsAString direction, nsAString granularity)
		{
		}

		public bool GetInterlinePositionAttribute() => false;

		public override string ToString() => ranges.Count == 0 ? "" : ranges[0].ToString();
	}
}
