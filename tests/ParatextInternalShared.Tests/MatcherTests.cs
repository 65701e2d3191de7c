/*
 * Tests the search matcher base through a minimal subclass that only supplies its search strings.
 * The project TST declares the prefix un and the suffixes ed and ing, which morphological matching
 * lets a search word take. Matches runs the matcher and cuts each result range out of the phrase,
 * so that results can be compared as strings. The tests cover wildcards, swapped pairs,
 * replacement of overlapping hits, and matching by root through a small analyser.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Linguistics.Tests;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.Linguistics;
using Paratext.InternalShared.Lingustics;
using Paratext.LexicalContracts;
using PtxUtils;

namespace ParatextInternalShared.Tests
{
	[TestFixture]
	public class MatcherTests
	{
		private TestProjects projects;
		private ScrText scrText;

		[SetUp]
		public void SetUp()
		{
			projects = new TestProjects();
			// The bar separates suffixes, so ed|ing gives two.
			scrText = projects.Add("TST", "en", "<WordPrefixes>un</WordPrefixes><WordSuffixes>ed|ing</WordSuffixes>");
		}

		[TearDown]
		public void TearDown() => projects.Dispose();

		private sealed class Matcher : StringMatcherBase
		{
			private readonly List<string> searchStrings;
			public Matcher(params string[] searchStrings) => this.searchStrings = searchStrings.ToList();
			/// <summary>
			/// The base class searches with the list returned here.
			/// </summary>
			protected override List<string> SearchStringsInternal => searchStrings;
		}

		/// <summary>
		/// Each match is a range into phrase; Substring cuts that span out, in the order
		/// GetAllMatches gives.
		/// </summary>
		private string[] Matches(string search, string phrase, LexicalAnalyser analyser = null, bool morph = true) =>
			new Matcher(search).GetAllMatches(phrase, analyser, scrText, morph).Select(r => r.Substring(phrase)).ToArray();

		[Test]
		public void IsMatch_FindsTheSearchWordWithTheProjectsAffixes()
		{
			// An empty search string is given alongside walk; in these texts it matches nothing,
			// not even the empty one.
			var matcher = new Matcher("", "walk");

			// "Walked" matches walk through the project's suffix ed, without regard to case.
			Assert.That(matcher.IsMatch("They Walked home", null, scrText, true), Is.True);
			Assert.That(matcher.IsMatch("They walked home", null, scrText, false), Is.False, "affixes only with morphological matching");
			Assert.That(matcher.IsMatch("a sidewalk", null, scrText, true), Is.False, "no match inside a word");
			// -s is not among the project's suffixes.
			Assert.That(matcher.IsMatch("he walks", null, scrText, true), Is.False, "only the listed suffixes");
			Assert.That(matcher.IsMatch("", null, scrText, true), Is.False);
		}

		[Test]
		public void SearchPatterns_WildcardsAndSwappedPairs()
		{
			// A * attached to a word lets the word go on, so wal* covers walking and walls.
			Assert.That(Matches("wal*", "walking and walls"), Is.EqualTo(new[] { "walking", "walls" }));
			// A standalone * matches no word ("the home") or one word ("the big home").
			Assert.That(Matches("the * home", "the home, the big home"), Is.EqualTo(new[] { "the home", "the big home" }));
			// ** spans more words: two in "the very big home".
			Assert.That(Matches("the ** home", "the very big home"), Is.EqualTo(new[] { "the very big home" }));
			// walk/home matches the two words in either order.
			Assert.That(Matches("walk/home", "home walk and walk home"), Is.EqualTo(new[] { "home walk", "walk home" }));
		}

		[Test]
		public void ReplaceAllMatches_ReplacesEachMatchOnce()
		{
			// "unwalking" is matched through both the project's prefix un and its suffix ing.
			string result = new Matcher("walk", "walk home").ReplaceAllMatches("we walked home and unwalking", null, scrText, true,
				(text, match, offset) => "[" + match + "]");

			// "walked home" and the "walked" inside it overlap; the first one found is kept.
			Assert.That(result, Is.EqualTo("we [walked] home and [unwalking]"));
		}

		/// <summary>Analyses each word as the stem left when -ed or -ing is taken off.</summary>
		private sealed class Analyser : LexicalAnalyser
		{
			private readonly Lexicon lexicon;
			public Analyser(Lexicon lexicon) => this.lexicon = lexicon;

			/// <summary>
			/// Each run of letters becomes one cluster with its own range and a single stem lexeme
			/// from the lexicon, so walked and walking both give stem walk.
			/// </summary>
			public IEnumerable<LexemeCluster> AnalyseText(string text, bool analysePhrases) =>
				Regex.Matches(text, @"\p{L}+").Cast<Match>().Select(m => new LexemeCluster(new StringRange(m.Index, m.Length),
					new[] { lexicon.FindOrCreateLexeme(LexemeType.Stem, Regex.Replace(m.Value, "(ed|ing)$", "")) }, false));

			public IEnumerable<WordAnalysis> GetWordAnalyses(string word) => Enumerable.Empty<WordAnalysis>();
			public IEnumerable<WordAnalysis> GuessWordAnalyses(string word) => Enumerable.Empty<WordAnalysis>();
			public WordAnalysis CreateWordAnalysis(string word, IEnumerable<Lexeme> lexemes) => null;
			public void AddWordAnalysis(WordAnalysis analysis) { }
			public void RemoveWordAnalysis(WordAnalysis analysis) { }
			public WordAnalysis AddWordAnalysis(string word, bool allowOnlyOne) => null;
			public WordAnalysis AddWordAnalysis(string word, string data, bool allowOnlyOne) => null;
		}

		[Test]
		public void WithAnAnalyser_RootsAreMatched()
		{
			var analyser = new Analyser(XmlLexicon.Get(scrText));

			// By stem, walk * home matches "walking home" (no word between) and "walked the home";
			// the expected order lists "walking home" first.
			Assert.That(Matches("walk * home", "we walked the home, we walking home", analyser), Is.EqualTo(new[] { "walking home", "walked the home" }));
			// walk home needs the two stems side by side, and "the" stands between them here.
			Assert.That(Matches("walk home", "we walked the home", analyser), Is.Empty);
			Assert.That(Matches("walk* home", "walkers home", analyser), Is.EqualTo(new[] { "walkers home" }), "an attached wildcard falls back to the pattern");
		}
	}
}
