/*
 * Checks that a new Index<int> is empty, that Add raises Count by one and that an added value
 * comes back through Values.
 */
using System.Linq;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class IndexTests
	{
		[Test]
		public void Add()
		{
			var index = new Index<int>();
			Assert.AreEqual(0, index.Count);

			index.Add(1);
			Assert.AreEqual(1, index.Count);
		}

		[Test]
		public void Values()
		{
			var index = new Index<int>();
			index.Add(23);
			Assert.AreEqual(23, index.Values.First());
		}
	}
}
