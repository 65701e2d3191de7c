using System.Collections.Generic;

namespace PtxUtils
{
	/// <summary>
	/// An undirected graph of items. Nodes can be killed; a node's live edge count counts only
	/// the edges to nodes that are still alive.
	/// </summary>
	public class Graph
	{
		private readonly List<Node> nodes;
		private readonly Dictionary<object, Node> nodeOfItem;

		public Graph() : this(0)
		{
		}

		public Graph(int capacity)
		{
			nodes = new List<Node>(capacity);
			nodeOfItem = new Dictionary<object, Node>(capacity);
		}

		public int NodeCount => nodes.Count;

		public Node this[int index] => nodes[index];

		/// <summary>Joins the nodes of the two items, making a node for an item not yet in the graph.</summary>
		public void AddEdge(object item1, object item2)
		{
			var node1 = GetOrAddNode(item1);
			var node2 = GetOrAddNode(item2);
			node1.Edges.Add(node2);
			node2.Edges.Add(node1);
			if (node2.Alive)
				node1.LiveEdgeCount++;
			if (node1.Alive)
				node2.LiveEdgeCount++;
		}

		public Node LookupNode(object item)
		{
			return nodeOfItem.TryGetValue(item, out Node node) ? node : null;
		}

		private Node GetOrAddNode(object item)
		{
			var node = LookupNode(item);
			if (node == null)
			{
				node = new Node(item);
				nodes.Add(node);
				nodeOfItem[item] = node;
			}
			return node;
		}

		public class Node
		{
			internal Node(object item)
			{
				Item = item;
			}

			public object Item { get; }

			public List<Node> Edges { get; } = new List<Node>();

			public int LiveEdgeCount { get; internal set; }

			public bool Alive { get; private set; } = true;

			/// <summary>Takes the node out of the live graph: its neighbours lose a live edge.</summary>
			public void Kill()
			{
				if (!Alive)
					return;
				Alive = false;
				foreach (var other in Edges)
					other.LiveEdgeCount--;
			}
		}
	}
}
