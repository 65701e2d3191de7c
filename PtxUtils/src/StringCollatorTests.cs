/*
 * Checks StringCollator, which orders strings by per-character weight arrays registered with
 * AddEntry. Here each array has three levels, matching the constructor argument. The tests cover
 * comparing single characters and words, the text dump from ToString, and the key that GetIndexer
 * returns for a string.
 */
using System;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class StringCollatorTests
	{
		#region Compare
		[Test]
		public void Compare_SingleCharCompare()
		{
			StringCollator collectionForTesting = new StringCollator(3);
			// Weights compare level by level: a, A, á and Á share level one, the accent shows at
			// level two and case at level three.
			collectionForTesting.AddEntry("a", new ushort[]{3, 1, 1});
			collectionForTesting.AddEntry("A", new ushort[]{3, 1, 3});
			collectionForTesting.AddEntry("á", new ushort[]{3, 2, 1});
			collectionForTesting.AddEntry("Á", new ushort[]{3, 2, 2});
			Assert.AreEqual(0, collectionForTesting.Compare("a", "a"));
			Assert.AreEqual(0, collectionForTesting.Compare("A", "A"));
			Assert.AreEqual(0, collectionForTesting.Compare("á", "á"));
			Assert.AreEqual(0, collectionForTesting.Compare("Á", "Á"));
			// a (3,1,1) versus A (3,1,3) is equal until level three, where 1 < 3, so the result is
			// negative.
			Assert.That(collectionForTesting.Compare("a", "A"), Is.LessThan(0));
			// A (3,1,3) versus Á (3,2,2) is decided at level two, 1 < 2, even though A is higher
			// at level three.
			Assert.That(collectionForTesting.Compare("A", "Á"), Is.LessThan(0));
			// á (3,2,1) versus A (3,1,3): level two gives 2 > 1, so the result is positive.
			Assert.That(collectionForTesting.Compare("á", "A"), Is.GreaterThan(0));
			Assert.That(collectionForTesting.Compare("á", "a"), Is.GreaterThan(0));
		}

		[Test]
		public void Compare_WordCompare()
		{
			StringCollator collectionForTesting = new StringCollator(3);
			collectionForTesting.AddEntry("a", new ushort[]{3, 1, 1});
			collectionForTesting.AddEntry("A", new ushort[]{3, 1, 3});
			collectionForTesting.AddEntry("á", new ushort[]{3, 2, 1});
			collectionForTesting.AddEntry("Á", new ushort[]{3, 2, 2});
			Assert.AreEqual(0, collectionForTesting.Compare("arca", "arca"));
			Assert.AreEqual(0, collectionForTesting.Compare("A", "A"));
			Assert.AreEqual(0, collectionForTesting.Compare("Arcángel", "Arcángel"));
			Assert.AreEqual(0, collectionForTesting.Compare("arco", "arco"));
			// Letters such as r, c and o have no entries; the expected order arca < Arcángel <
			// arco must hold with or without trailing periods.
			Assert.That(collectionForTesting.Compare("arca", "Arcángel"), Is.LessThan(0));
			Assert.That(collectionForTesting.Compare("arca", "arco"), Is.LessThan(0));
			Assert.That(collectionForTesting.Compare("Arcángel", "arco"), Is.LessThan(0));
			Assert.That(collectionForTesting.Compare("arco", "arca"), Is.GreaterThan(0));
			Assert.That(collectionForTesting.Compare("arco", "arca"), Is.GreaterThan(0));
			Assert.That(collectionForTesting.Compare("Arcángel.", "arco."), Is.LessThan(0));
			Assert.That(collectionForTesting.Compare("arca.", "Arcángel."), Is.LessThan(0));
		}
		#endregion

		#region ToString
		[Test]
		public void ToString_HasEntries_ReturnsHumanReadableDisplayOfEntries()
		{
			// Setup
			StringCollator collectionForTesting = new StringCollator(3);
			collectionForTesting.AddEntry("a", new ushort[] { 3, 1, 1 });
			collectionForTesting.AddEntry("A", new ushort[] { 3, 1, 3 });
			collectionForTesting.AddEntry("á", new ushort[] { 3, 2, 1 });
			collectionForTesting.AddEntry("Á", new ushort[] { 3, 2, 2 });

			const string testUnderLinuxBecauseLineEndings = @"PtxUtils.StringCollator
a : 3 1 1
A : 3 1 3
á : 3 2 1
Á : 3 2 2
";
			// The header is the full type name, followed by one "key : weights" line per entry as
			// added. CRLF in the literal is swapped for the platform newline so the check also
			// passes on Linux.
			Assert.AreEqual(testUnderLinuxBecauseLineEndings.Replace(StringUtils.Crlf, Environment.NewLine), collectionForTesting.ToString());
		}

		[Test]
		public void ToString_NoEntries_ReturnsHumanReadableDisplayShowingNoEntries()
		{
			// Setup
			StringCollator collectionForTesting = new StringCollator(3);

			// With no entries, only the header line remains.
			string testUnderLinuxBecauseLineEndings = $@"PtxUtils.StringCollator{Environment.NewLine}";
			Assert.AreEqual(testUnderLinuxBecauseLineEndings, collectionForTesting.ToString());
		}
		#endregion

		#region GetIndexer
		[Test]
		public void GetIndexer()
		{
			// Setup
			StringCollator collectionForTesting = new StringCollator(3);
			// A shares a's first two weights and is expected to index as "a"; b has no entry and
			// is expected to index as itself.
			collectionForTesting.AddEntry("a", new ushort[] { 3, 1, 1 });
			collectionForTesting.AddEntry("A", new ushort[] { 3, 1, 3 });
			collectionForTesting.AddEntry("á", new ushort[] { 3, 2, 1 });
			collectionForTesting.AddEntry("Á", new ushort[] { 3, 2, 2 });

			// Exercise
			string indexer = collectionForTesting.GetIndexer("a");

			// Verify
			Assert.AreEqual("a", indexer);

			// Exercise
			indexer = collectionForTesting.GetIndexer("A");

			// Verify
			Assert.AreEqual("a", indexer);

			// Exercise
			indexer = collectionForTesting.GetIndexer("b");

			// Verify
			Assert.AreEqual("b", indexer);
		}
		#endregion
	}
}
