/*
 * Helpers that turn plain verse texts into sealed corpora with word ranges, and into catalog sets
 * holding a word catalog, for the linguistics tests.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Linguistics;
using PtxUtils;

namespace Linguistics.Tests
{
	/// <summary>Builds small sealed corpora and catalog sets from plain verse texts.</summary>
	internal static class TestCorpus
	{
		/// <summary>
		/// A word is a run of letters and combining marks; digits, spaces and punctuation split
		/// words.
		/// </summary>
		private static readonly Regex word = new Regex(@"[\p{L}\p{M}]+");

		public static string Ref(int verse) => "GEN 1:" + verse;

		public static Corpus Create(string id, IEnumerable<string> verseTexts)
		{
			var corpus = new Corpus(id, id, id, "Arial", 10, DateTime.Now);
			int v = 1;
			foreach (string text in verseTexts)
			{
				StringRange[] ranges = word.Matches(text).Cast<Match>()
					.Select(m => new StringRange(m.Index, m.Length)).ToArray();
				// Verse numbers start at 1 and follow the order of the texts, so the third text
				// becomes GEN 1:3.
				corpus.AddVerse(Ref(v++), text, ranges);
			}
			// After Seal no verse can be added, as the corpus test checks.
			corpus.Seal();
			return corpus;
		}

		public static CatalogSet Words(Corpus corpus)
		{
			var set = new CatalogSet(corpus);
			new WordItemizer().Itemize(set);
			return set;
		}
	}
}
