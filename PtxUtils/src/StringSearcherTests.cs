/*
 * Checks StringSearcher in Contains mode, where items are added with a string key and Search
 * returns the items whose key contains the query. Tests cover empty searchers, misses, single and
 * multiple hits, repeated keys, null or empty queries and Clear.
 */
using System.Linq;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class StringSearcherTests
	{
		#region Search
		[Test]
		public void Search_EmptyStringSearcher_ReturnsEmptyCollection()
		{
			// No items were added, so nothing can match.
			bool hasMatch =  new StringSearcher<object>(SearchType.Contains, new StringCollator(3)).Search("hello world").Any();

			Assert.IsTrue(!hasMatch, "Should have returned Empty Collection");
		}

		[Test]
		public void Search_StringNotFound_ReturnsEmptyCollection()
		{
			StringSearcher<int> StringSearcher = new StringSearcher<int>(SearchType.Contains, new StringCollator(3));
			StringSearcher.Add(1, "1");
			StringSearcher.Add(2, "2");
			StringSearcher.Add(3, "3");

			// "hello world" contains none of the three keys.
			bool hasMatch = StringSearcher.Search("hello world").Any();

			Assert.IsTrue(!hasMatch, "Should have returned Empty Collection");
		}

		[Test]
		public void Search_StringMatchesSingleItem_ReturnsSingleItem()
		{
			StringSearcher<int> StringSearcher = new StringSearcher<int>(SearchType.Contains, new StringCollator(3));
			StringSearcher.Add(1, "1");
			StringSearcher.Add(2, "2");
			StringSearcher.Add(3, "3");

			var foundObjects = StringSearcher.Search("2");

			Assert.AreEqual(2, foundObjects.First());
			Assert.AreEqual(1, foundObjects.Count());
		}

		[Test]
		public void Search_StringMatchesMultipleItems_ReturnsAllMatchingItems()
		{
			StringSearcher<double> StringSearcher = new StringSearcher<double>(SearchType.Contains, new StringCollator(3));
			StringSearcher.Add(1.1, "1.1");
			StringSearcher.Add(1.2, "1.2");
			StringSearcher.Add(1.3, "1.3");

			// "1" is inside all three keys, so all three items return, the first being 1.1, the
			// first one added.
			var foundObjects = StringSearcher.Search("1");

			Assert.AreEqual(1.1, foundObjects.First());
			Assert.AreEqual(3, foundObjects.Count());
		}

		[Test]
		public void Search_MultipleItemsWithTheSameString_ReturnsAllItems()
		{
			StringSearcher<int> StringSearcher = new StringSearcher<int>(SearchType.Contains, new StringCollator(3));
			// Equal keys do not replace each other; each item added under "num" stays searchable.
			StringSearcher.Add(1, "num");
			StringSearcher.Add(2, "num");
			StringSearcher.Add(3, "num");

			var foundObjects = StringSearcher.Search("num");

			Assert.AreEqual(1, foundObjects.First());
			Assert.AreEqual(3, foundObjects.Count());
		}

		[Test]
		public void Search_NullOrEmptyString_ReturnsEmptyCollection()
		{
			StringSearcher<int> StringSearcher = new StringSearcher<int>(SearchType.Contains, new StringCollator(3));
			StringSearcher.Add(1, "1");

			// Empty and null queries match nothing, even though every key contains the empty
			// string.
			Assert.False(StringSearcher.Search(string.Empty).Any());
			Assert.False(StringSearcher.Search(null).Any());
		}
		#endregion

		#region Clear
		[Test]
		public void Clear_NonEmptyStringSearcher_EmptiesStringSearcher()
		{
			StringSearcher<int> StringSearcher = new StringSearcher<int>(SearchType.Contains, new StringCollator(3));
			StringSearcher.Add(2, "2");
			// After Clear, an item whose key matched before is no longer found.
			StringSearcher.Clear();

			bool hasMatch = StringSearcher.Search("2").Any();
			Assert.IsTrue(!hasMatch, "Should have returned Empty Collection");
		}
		#endregion
	}
}
