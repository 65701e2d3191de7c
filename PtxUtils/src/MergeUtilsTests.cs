/*
 * Exercises MergeUtils.MergeLists, a three-way merge of a mine list and a theirs list against
 * their common parent, with items matched by a key selector and a resolver that picks mine. The
 * cases cover empty inputs, items added on one or both sides, and items present only in the
 * parent. They also cover keys repeated within one list, which throw MergeDuplicateKeyException
 * unless a mergeDuplicatesAction is given to fold the repeats together.
 */
using System.Linq;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class MergeUtilsTests
	{
		#region Tests
		[Test]
		public void MergeLists_AllEmptyLists_ReturnsEmptyList()
		{
			var mine = Enumerable.Empty<int>().ToList();
			var theirs = Enumerable.Empty<int>().ToList();
			var parent = Enumerable.Empty<int>().ToList();

			Assert.IsEmpty(MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m));
		}

		[Test]
		public void MergeList_AllEmptyListsExceptMine_ListEqualToMine()
		{
			var mine = new[] {1, 2, 3}.ToList();
			var theirs = Enumerable.Empty<int>().ToList();
			var parent = Enumerable.Empty<int>().ToList();

			var merged = MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m);

			Assert.AreEqual(mine, merged);
		}

		[Test]
		public void MergeList_AllEmptyListsExceptTheirs_ListEqualToTheirs()
		{
			var mine = Enumerable.Empty<int>().ToList();
			var theirs = new[] { 1, 2, 3 }.ToList();
			var parent = Enumerable.Empty<int>().ToList();

			var merged = MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m);

			Assert.AreEqual(theirs, merged);
		}

		[Test]
		public void MergeList_AllEmptyListsExceptParent_ReturnsEmptyList()
		{
			var mine = Enumerable.Empty<int>().ToList();
			var theirs = Enumerable.Empty<int>().ToList();
			var parent = new[] { 1, 2, 3 }.ToList();

			// Items found only in the parent are dropped from the result, since neither side still
			// has them.
			Assert.IsEmpty(MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m));
		}

		[Test]
		public void MergeList_UnqiueItemsAddToMineAndTheirsAndSortedMerge_ReturnsAllAddedItemsInSortedOrder()
		{
			var mine = new[] { 1, 2, 3 }.ToList();
			var theirs = new[] { 4, 5, 6 }.ToList();
			var parent = Enumerable.Empty<int>().ToList();

			var merged = MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m,
				mergeOrderRules: MergeUtils.MergeOrderRules.sortedMerge);
			// With sortedMerge the result is in ascending key order; here mine's 1, 2, 3 and
			// theirs' 4, 5, 6 give 1 through 6.
			Assert.AreEqual(new[] { 1, 2, 3, 4, 5, 6}, merged);
		}

		[Test]
		public void MergeList_DuplicateItemsAddToMineAndTheirsAndSortedMerge_ReturnsListWithoutDuplicates()
		{
			var mine = new[] { 1, 2, 3 }.ToList();
			var theirs = new[] { 1, 2, 3 }.ToList();
			var parent = Enumerable.Empty<int>().ToList();

			var merged = MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m,
				mergeOrderRules: MergeUtils.MergeOrderRules.sortedMerge);
			// Matching keys added on both sides appear once in the result, not twice.
			Assert.AreEqual(new[] { 1, 2, 3 }, merged);
		}

		[Test]
		public void MergeList_DuplicatedItemsAddedToMine_ThrowsMergeDuplicateKeyException()
		{
			var mine = new[] { 1, 2, 2 }.ToList();
			var theirs = Enumerable.Empty<int>().ToList();
			var parent = Enumerable.Empty<int>().ToList();

			// Key 2 occurs twice within mine alone, and with no mergeDuplicatesAction this is
			// expected to throw.
			Assert.Throws<MergeDuplicateKeyException>(() =>
				MergeUtils.MergeLists(mine, theirs, parent, i => i, (m, t, p) => m,
					mergeOrderRules: MergeUtils.MergeOrderRules.sortedMerge));
		}

		[Test]
		public void MergeList_DuplicatedItemsAddedToMineAndSpecifyingAMergeDuplicatesAction_MergeDuplicatesActionIsRunAndModificaitonsToOriginalItemAreKept()
		{
			var mine = new[] { new TestItem {K=2, V="1"}, new TestItem {K = 2, V = "2"} }.ToList();
			var theirs = Enumerable.Empty<TestItem>().ToList();
			var parent = Enumerable.Empty<TestItem>().ToList();

			// The action receives the first item and its duplicate; appending "2" to "1" leaves
			// one item with key 2 and V "12", which shows the first item is the one kept.
			var merged = MergeUtils.MergeLists(mine, theirs, parent, i=>i.K, (m, t, p) => m,
				mergeOrderRules: MergeUtils.MergeOrderRules.sortedMerge,
				mergeDuplicatesAction: (item, duplicate) => item.V += duplicate.V);

			Assert.AreEqual(1, merged.Count);
			Assert.AreEqual(2, merged[0].K);
			Assert.AreEqual("12", merged[0].V);
		}
		#endregion

		/// <summary>
		/// K is the merge key and V the payload that the duplicate action concatenates.
		/// </summary>
		private class TestItem
		{
			public int K;
			public string V;
		}
	}
}
