/*
 * Splits a word into prefix, stem and suffix in every way the length limits allow, and keeps only
 * the splits whose parts pass the optional filter sets. LimitInfls and LimitRoots fill those sets,
 * and a null set means that part is not filtered. Each kept split becomes a ParsedWord whose
 * InflSet holds a PrefixInfl followed by a SuffixInfl; either may wrap an empty string.
 */
using System;
using System.Collections.Generic;

namespace Linguistics.Morph
{
	public class AffixInflSystem : InflSystem
	{
		/// <summary>
		/// A word shorter than 4 characters yields no parses. Prefix and suffix are each capped at
		/// 6, so a word longer than its stem plus 12 has no split at that stem length.
		/// </summary>
		private const int minStemLen = 4;
		private const int maxPrefixLen = 6;
		private const int maxSuffixLen = 6;

		private HashSet<string> prefixes;
		private HashSet<string> suffixes;
		private HashSet<string> stems;

		/// <summary>
		/// Results come out ordered by stem length, then prefix length. Example: for a 9-letter
		/// word, stemLen 4 and prefixLen 2 give prefix [0,2), stem [2,6) and suffix [6,9).
		/// prefixLen 0 gives an empty prefix, and stemLen + prefixLen == word.Length gives an empty
		/// suffix.
		/// </summary>
		public List<ParsedWord> ParseWord(string word)
		{
			List<ParsedWord> parsedWords = new List<ParsedWord>();
			for (int stemLen = minStemLen; stemLen <= word.Length; stemLen++)
			{
				for (int prefixLen = 0; prefixLen <= word.Length - stemLen; prefixLen++)
				{
					if (word.Length - stemLen - prefixLen > maxSuffixLen || prefixLen > maxPrefixLen)
						continue;

					string stem = word.Substring(prefixLen, stemLen);
					if (stems != null && !stems.Contains(stem))
						continue;

					string suffix = word.Substring(stemLen + prefixLen);
					if (suffixes != null && !suffixes.Contains(suffix))
						continue;

					string prefix = word.Substring(0, prefixLen);
					if (prefixes != null && !prefixes.Contains(prefix))
						continue;

					parsedWords.Add(new ParsedWord(word, new StemRoot(stem), new InflSet(new PrefixInfl(prefix), new SuffixInfl(suffix))));
				}
			}
			return parsedWords;
		}

		/// <summary>
		/// Null clears both filters. Otherwise infls of neither type are skipped, so an empty
		/// sequence leaves both sets empty and every split fails, even those with empty affixes.
		/// </summary>
		public void LimitInfls(IEnumerable<Infl> infls)
		{
			if (infls == null)
			{
				prefixes = null;
				suffixes = null;
				return;
			}
			prefixes = new HashSet<string>();
			suffixes = new HashSet<string>();
			foreach (Infl infl in infls)
			{
				if (infl is SuffixInfl)
					suffixes.Add(((SuffixInfl)infl).Suffix);
				if (infl is PrefixInfl)
					prefixes.Add(((PrefixInfl) infl).Prefix);
			}
		}

		public void LimitRoots(IEnumerable<Root> roots)
		{
			if (roots == null)
			{
				stems = null;
				return;
			}

			stems = new HashSet<string>();
			// Each element is cast to StemRoot by the foreach, so any other Root subtype throws
			// InvalidCastException.
			foreach (StemRoot root in roots)
				stems.Add(root.Stem);
		}

		/// <summary>
		/// Fixed per-system thresholds: 10 and 3 here, against 5 and 2 in the prefix and suffix
		/// systems.
		/// </summary>
		public int MinInflConnectivity
		{
			get { return 10; }
		}

		public int MinRootConnectivity
		{
			get { return 3; }
		}
	}
}
