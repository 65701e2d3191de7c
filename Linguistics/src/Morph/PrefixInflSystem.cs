/*
 * Splits a word into a leading prefix and a trailing stem at least 3 characters long, and keeps
 * the splits that pass the optional prefix and stem filters. Each kept split becomes a ParsedWord
 * whose InflSet holds only a PrefixInfl.
 */
using System.Collections.Generic;

namespace Linguistics.Morph
{
	public class PrefixInflSystem : InflSystem
	{
		private int minStemLen = 3;

		private HashSet<string> prefixes;
		private HashSet<string> stems;

		public List<ParsedWord> ParseWord(string word)
		{
			List<ParsedWord> parsedWords = new List<ParsedWord>();
			// The prefix takes whatever precedes the last lenStem characters and has no length
			// cap. Example: a 7-letter word gives prefixes of lengths 4 down to 0, the last being
			// the whole word as stem.
			for (int lenStem = minStemLen; lenStem <= word.Length; lenStem++)
			{
				string prefix = word.Substring(0, word.Length - lenStem);
				if (prefixes != null && !prefixes.Contains(prefix))
					continue;

				string stem = word.Substring(word.Length - lenStem);
				if (stems != null && !stems.Contains(stem))
					continue;

				parsedWords.Add(new ParsedWord(word, new StemRoot(stem), new InflSet(new PrefixInfl(prefix))));
			}
			return parsedWords;
		}

		/// <summary>
		/// Null removes the filter. Each element is cast to PrefixInfl, so a SuffixInfl in the
		/// sequence throws InvalidCastException.
		/// </summary>
		public void LimitInfls(IEnumerable<Infl> infls)
		{
			if (infls == null)
			{
				prefixes = null;
				return;
			}
			prefixes = new HashSet<string>();
			foreach (PrefixInfl infl in infls)
				prefixes.Add(infl.Prefix);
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

		/// <summary>
		/// Fixed thresholds, lower than the affix system's 3 and 10.
		/// </summary>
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
