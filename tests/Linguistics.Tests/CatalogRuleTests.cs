/*
 * Unit tests for the catalog pieces: lemma lists and the lemma itemizer, Catalog counting and
 * sealing, set operations on sorted verse ids, corpus intersection, the phrase itemizer and the
 * BetaInv scorer. Most tests build a sealed corpus and word catalog set with TestCorpus, run one
 * itemizer over it and read the new catalog back by item type.
 */
using System;
using System.IO;
using System.Linq;
using Linguistics;
using Linguistics.Morph;
using NUnit.Framework;

namespace Linguistics.Tests
{
	[TestFixture]
	public class CatalogRuleTests
	{
		[Test]
		public void LemmaList_MapsEachFormToTheFirstWordOfItsLine()
		{
			// Spaces, commas, colons and full stops split a line; every later word of a line maps
			// to the line's first word.
			var list = new LemmaList(new StringReader("go goes,went:gone.going\nsee saw\nwent wend"));

			Assert.That(list["gone"], Is.EqualTo("go"));
			Assert.That(list["saw"], Is.EqualTo("see"));
			// A form listed twice keeps the lemma read last; a lemma maps to itself.
			Assert.That(list["wend"], Is.EqualTo("went"));
			Assert.That(list["went"], Is.EqualTo("went"));
			Assert.That(list["see"], Is.EqualTo("see"));
		}

		[Test]
		public void LemmaItemizer_AddsLemmasLinkedToTheirWords_DroppingLemmasOfOneVerse()
		{
			// Forms of go sit in verses 0, 1 and 2, and ran only in verse 3.
			CatalogSet set = TestCorpus.Words(TestCorpus.Create("PRJ", new[] { "he goes", "she went", "they go", "he ran" }));

			new LemmaItemizer(new LemmaList(new StringReader("go goes went\nrun ran"))).Itemize(set);

			Catalog lemmas = set[typeof(LemmaItem)];
			// run occurs in a single verse and is dropped; go keeps verse ids 0, 1 and 2.
			Assert.That(lemmas.Entries.Select(e => e.Item), Is.EqualTo(new[] { new LemmaItem("go") }));
			Assert.That(lemmas.Reverse.LookupItemVerseSeqIds(new LemmaItem("go")), Is.EqualTo(new[] { 0, 1, 2 }));
			// Each lemma instance points back to the word instance it was built from.
			var instance = (LemmaInstance)lemmas.GetVerseInstances(1).Single();
			Assert.That(instance.OriginInstance.Entry.Item, Is.EqualTo(new WordItem("went")));
			Assert.That(lemmas.Reverse.LookupItemOriginEntries(lemmas.Entries[0]).Select(e => e.Item),
				Is.EquivalentTo(new[] { new WordItem("goes"), new WordItem("went"), new WordItem("go") }));
		}

		[Test]
		public void Catalog_CountsVersesNotOccurrences_AndPrunesBelowTheMinimum()
		{
			// Verse 0 holds a twice and b once, verse 1 holds a and c, verse 2 holds c.
			Corpus corpus = TestCorpus.Create("PRJ", new[] { "a a b", "a c", "c" });
			var catalog = new Catalog(corpus, typeof(WordItem));
			for (int v = 0; v < corpus.Verses.Count; v++)
			{
				Verse verse = corpus.Verses[v];
				catalog.AddVerseInstances(v, verse.WordRanges.Select(r =>
					new Instance(catalog.GenerateEntry(new WordItem(verse.Text.Substring(r.Index, r.Length))), r.Index, r.Length)).ToList());
			}

			// Seal(2) keeps items found in at least two verses: a (verses 0 and 1) and c (1 and
			// 2), each counted 2 although a occurs three times; b goes. The survivors get SeqIds 0
			// and 1, verse 0 keeps its two a instances, and a sealed catalog refuses new entries.
			catalog.Seal(2);

			Assert.That(catalog.Entries.Select(e => ((WordItem)e.Item).Str + e.Count + "@" + e.SeqId), Is.EqualTo(new[] { "a2@0", "c2@1" }));
			Assert.That(catalog.GetVerseInstances(0).Count, Is.EqualTo(2));
			Assert.That(catalog[new WordItem("b")], Is.Null);
			Assert.Throws<InvalidOperationException>(() => catalog.GenerateEntry(new WordItem("d")));
		}

		[Test]
		public void ReverseCatalog_SetOperationsOnSortedVerseIds()
		{
			int[] a = { 1, 3, 5 }, b = { 3, 4, 5 };

			// Inputs must be sorted ascending: 1,3,5 against 3,4,5 gives intersection 3,5, union
			// 1,3,4,5, difference 1 and an intersection count of 2.
			Assert.That(ReverseCatalog.Intersection(a, b), Is.EqualTo(new[] { 3, 5 }));
			Assert.That(ReverseCatalog.Union(a, b), Is.EqualTo(new[] { 1, 3, 4, 5 }));
			Assert.That(ReverseCatalog.Difference(a, b), Is.EqualTo(new[] { 1 }));
			Assert.That(ReverseCatalog.CountIntersections(a, b), Is.EqualTo(2));
		}

		[Test]
		public void Corpus_IntersectKeepsSharedVersesInOrder_AndASealedCorpusTakesNoVerse()
		{
			Corpus a = TestCorpus.Create("A", new[] { "x", "y", "z" });
			var b = new Corpus("B", "B", "B", "Arial", 10, DateTime.Now);
			// b gets verses out of order and GEN 1:1 twice; b2 is expected in reference order with
			// one and three only, so GEN 1:3 has seq id 1.
			b.AddVerse(TestCorpus.Ref(3), "three", new PtxUtils.StringRange[0]);
			b.AddVerse(TestCorpus.Ref(1), "one", new PtxUtils.StringRange[0]);
			b.AddVerse(TestCorpus.Ref(1), "again", new PtxUtils.StringRange[0]);
			b.Seal();

			Corpus.IntersectCorpuses(a, b, out Corpus a2, out Corpus b2);

			Assert.That(a2.Verses.Select(v => v.Text), Is.EqualTo(new[] { "x", "z" }));
			Assert.That(b2.Verses.Select(v => v.Text), Is.EqualTo(new[] { "one", "three" }));
			Assert.That(b2.LookupVerseSeqId(TestCorpus.Ref(3)), Is.EqualTo(1));
			Assert.Throws<InvalidOperationException>(() => b.AddVerse("GEN 2:1", "late", new PtxUtils.StringRange[0]));
		}

		[Test]
		public void PhraseItemizer_EmitsRareWordRunsNotBrokenByPunctuation()
		{
			// Verses 1-5 read "el buen pastor", verse 6 "buen, pastor", and the other 54 "el" plus
			// one word made unique by two letters from v.
			var texts = Enumerable.Range(1, 60).Select(v => v <= 5 ? "el buen pastor" : v == 6 ? "buen, pastor" : "el dia" + (char)('a' + v % 26) + (char)('a' + v / 26));
			CatalogSet set = TestCorpus.Words(TestCorpus.Create("PRJ", texts));

			new PhraseItemizer(2, 3).Itemize(set);

			Catalog phrases = set[typeof(PhraseItem)];
			// "el" is in more than a tenth of the verses, so no phrase starts with it.
			Assert.That(phrases.Entries.Select(e => e.Item.ToSimpleString()), Is.EqualTo(new[] { "buen pastor" }));
			// Seq ids are zero-based, so verses 1-5 are 0-4; verse 6 is left out because the comma
			// breaks the run.
			Assert.That(phrases.Reverse.LookupItemVerseSeqIds(new PhraseItem("buen pastor")), Is.EqualTo(new[] { 0, 1, 2, 3, 4 }));
			// The phrase instance spans from buen to the end of pastor.
			Assert.That(phrases.GetVerseInstances(0).Single().Length, Is.EqualTo("buen pastor".Length));
		}

		[Test]
		public void BetaInvScorer_PenalizesLemmaAndPhraseMatches()
		{
			var scorer = new BetaInvScorer();
			Item word = new WordItem("w"), lemma = new LemmaItem("l"), phrase = new PhraseItem("p q");
			// Against this word-to-word score, the test expects 0.8 times for a lemma source with
			// a stem target, 0.7 for a lemma source with a word target, 0.8 for a phrase target,
			// and 0 when the last argument is 1.
			double plain = scorer.Score(word, word, 100, 10, 10, 8);

			Assert.That(plain, Is.GreaterThan(0));
			Assert.That(scorer.Score(lemma, new StemItem("s"), 100, 10, 10, 8), Is.EqualTo(plain * 0.8).Within(1e-9));
			Assert.That(scorer.Score(lemma, word, 100, 10, 10, 8), Is.EqualTo(plain * 0.7).Within(1e-9));
			Assert.That(scorer.Score(word, phrase, 100, 10, 10, 8), Is.EqualTo(plain * 0.8).Within(1e-9));
			Assert.That(scorer.Score(word, word, 100, 10, 10, 1), Is.EqualTo(0));
			Assert.That(new ReverseScorer(scorer).Score(lemma, word, 100, 10, 10, 8), Is.EqualTo(plain).Within(1e-9), "source and target swap, so only the target is a lemma");
		}
	}
}
