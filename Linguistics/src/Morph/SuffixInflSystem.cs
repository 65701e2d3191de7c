/*
 * Splits a word into a leading stem at least 3 units long and a trailing suffix, and keeps the
 * splits that pass the optional suffix and stem filters. Each kept split becomes a ParsedWord
 * whose InflSet holds only a SuffixInfl.
 */
using System.Collections.Generic;
using PtxUtils;

namespace Linguistics.Morph
{
	public class SuffixInflSystem : InflSystem
	{
		private const int minStemLen = 3;

		private HashSet<string> suffixes;
		private HashSet<string> stems;

		public List<ParsedWord> ParseWord(string baseWord)
		{
			List<ParsedWord> parsedWords = new List<ParsedWord>();
			// Lengths and substrings are taken on the UnicodeString wrapper rather than on the raw
			// string, unlike the prefix and affix systems.
			UnicodeString unicodeWord = UnicodeString.Create(baseWord);
			// Despite its name, the loop variable is the stem length: Substring(suffixLen) is the
			// tail after the stem. Example: a 6-unit word gives stems of 3 to 6 units with
			// suffixes of 3 down to 0, the last suffix being empty.
			for (int suffixLen = minStemLen; suffixLen <= unicodeWord.Length; suffixLen++)
			{
				string suffix = (string) unicodeWord.Substring(suffixLen);
				if (suffixes != null && !suffixes.Contains(suffix))
					continue;

				string stem = (string) unicodeWord.Substring(0, suffixLen);
				if (stems != null && !stems.Contains(stem))
					continue;

				// The ParsedWord keeps the original string, not the wrapper.
				parsedWords.Add(new ParsedWord(baseWord, new StemRoot(stem), new InflSet(new SuffixInfl(suffix))));
			}
			return parsedWords;
		}

		/// <summary>
		/// Null removes the filter. A PrefixInfl element fails the foreach cast with
		/// InvalidCastException.
		/// </summary>
		public void LimitInfls(IEnumerable<Infl> infls)
		{
			if (infls == null)
			{
				suffixes = null;
				return;
			}
			suffixes = new HashSet<string>();
			foreach (SuffixInfl infl in infls)
				suffixes.Add(infl.Suffix);
		}

		/// <summary>
		/// Null removes the stem filter. Non-StemRoot elements fail the cast.
		/// </summary>
		public void LimitRoots(IEnumerable<Root> roots)
		{
			if (roots == null)
			{
				stems = null;
				return;
			}

			stems = new HashSet<string>();
			foreach (StemRoot root in roots)
				stems.Add(root.Stem);
		}

		public int MinRootConnectivity
		{
			get { return 2; }
		}

		public int MinInflConnectivity
		{
			get { return 5; }
		}
	}
}
