/*
 * Checks that Graph.AddEdge creates a node for each of two new items, that the first item's node
 * holds one edge counted as live, and that Kill marks a node as no longer alive.
 */
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class GraphTests
	{
		[Test]
		public void AddEdge()
		{
			var graph = new Graph();

			Assert.AreEqual(0, graph.NodeCount);

			object item1 = new object();
			object item2 = new object();
			graph.AddEdge(item1, item2);
			Assert.AreEqual(2, graph.NodeCount);

			var node1 = graph.LookupNode(item1);
			Assert.NotNull(node1);
			Assert.AreSame(item1, node1.Item);
			Assert.AreEqual(1, node1.LiveEdgeCount);
			Assert.AreEqual(1, node1.Edges.Count);
			node1.Kill();
			Assert.IsFalse(node1.Alive);
		}
	}
}
