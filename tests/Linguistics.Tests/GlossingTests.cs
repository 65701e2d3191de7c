/*
 * Tests the glossing engine and the name glosser against a target corpus of 40 made-up verses
 * built by Target. GlossVerses lists GEN 1:1-8, the verses taken to hold the source term. Both
 * algorithms must pick agua in every one of them, since agua matches those verses exactly while
 * casa overlaps only half. Name glossing is checked with one verse, several verses and none.
 */
using System.Collections.Generic;
using System.Linq;
using Linguistics;
using NUnit.Framework;

namespace Linguistics.Tests
{
	[TestFixture]
	public class GlossingTests
	{
		/// <summary>
		/// 40 verses; "agua" stands in exactly verses 1-8 (where the source term is), "casa" in
		/// 5-12, "la" everywhere, the rest once.
		/// </summary>
		private static CatalogSet Target()
		{
			var texts = Enumerable.Range(1, 40).Select(v =>
				"La " + (v <= 8 ? "agua " : "tierra ") + (v >= 5 && v <= 12 ? "casa " : "") + "uno" + Letters(v)).ToList();
			return TestCorpus.Words(TestCorpus.Create("TRG", texts));
		}

		/// <summary>
		/// n % 26 then n / 26 as letters: 1 gives "ba", 27 gives "bb".
		/// </summary>
		private static string Letters(int n) => new string((char)('a' + n % 26), 1) + (char)('a' + n / 26);

		private static List<object> GlossVerses => Enumerable.Range(1, 8).Select(v => (object)TestCorpus.Ref(v)).ToList();

		[TestCase(GlossingEngine.Algorithms.Simple)]
		[TestCase(GlossingEngine.Algorithms.Bayes)]
		public void GlossVerses_FindsTheWordThatStandsInTheVersesOfTheTerm(GlossingEngine.Algorithms algorithm)
		{
			var engine = new GlossingEngine(Target(), new BetaInvScorer()) { Algorithm = algorithm };

			List<VerseResult> results = engine.GlossVerses(GlossVerses);

			Assert.That(results.Select(r => (string)r.Verse.VerseRef), Is.EqualTo(GlossVerses));
			// ?. lets a verse with no chosen instance reach the assert, where the null fails the
			// equality.
			Assert.That(results.Select(r => r.Instance?.Entry.Item), Has.All.EqualTo(new WordItem("agua")));
			Assert.That(results.Select(r => r.Score), Has.All.GreaterThan(0));
		}

		[Test]
		public void GlossName_OneVerse_PicksTheCapitalizedWordThatSoundsLikeTheModelName()
		{
			var target = TestCorpus.Words(TestCorpus.Create("TRG", new[] { "entonces Pedro habló a la gente" }));

			Item name = NameGlosser.GlossName(target, new BetaInvScorer(), new List<object> { TestCorpus.Ref(1) },
				"Peter", out double score);

			// The single capitalized word is expected back in lower case, with a score above 1.
			Assert.That(name, Is.EqualTo(new WordItem("pedro")));
			Assert.That(score, Is.GreaterThan(1.0));
		}

		[Test]
		public void GlossName_SeveralVerses_PicksTheWordThatFollowsTheVerses()
		{
			Item name = NameGlosser.GlossName(Target(), new BetaInvScorer(), GlossVerses, "Agwa", out double score);

			Assert.That(name, Is.EqualTo(new WordItem("agua")));
		}

		[Test]
		public void GlossName_NoVerses_GivesNothing()
		{
			Assert.That(NameGlosser.GlossName(Target(), new BetaInvScorer(), new List<object>(), "x", out double score), Is.Null);
			Assert.That(score, Is.EqualTo(0));
		}
	}
}
