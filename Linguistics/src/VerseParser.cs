/*
 * Finds the words of a text with the word regex from a CharacterCategorizer, given directly or
 * taken from a ScrText, and returns their positions.
 */
using System.Text.RegularExpressions;
using Paratext.Data;
using PtxUtils;

namespace Linguistics
{
	public class VerseParser
	{
		private readonly Regex wordRegex;

		public VerseParser(ScrText scrText) : this(scrText.CharacterCategorizer)
		{
		}

		public VerseParser(CharacterCategorizer cc)
		{
			// RegexOptions.Compiled makes construction slower in exchange for faster matching,
			// which pays off when one parser handles many verses.
			wordRegex = new Regex(cc.WordRegex, RegexOptions.Compiled);
		}

		/// <summary>
		/// Returns index and length pairs in match order, and an empty array when nothing matches.
		/// </summary>
		public StringRange[] ParseWords(string text)
		{
			MatchCollection wordMatches = wordRegex.Matches(text);
			StringRange[] wordRanges = new StringRange[wordMatches.Count];
			int i = 0;
			foreach (Match wordMatch in wordMatches)
				wordRanges[i++] = new StringRange(wordMatch.Index, wordMatch.Length);
			return wordRanges;
		}
	}
}
