using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using NetLoc;
using PtxUtils;
using SIL.Scripture;
using PtxUtils.Progress;

namespace Linguistics
{
	/// <summary>
	/// Picks the target word or item most likely to render a proper name, mixing alignment
	/// statistics with spelling and sound likeness to a model name.
	/// </summary>
	public static class NameGlosser
	{
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Guesses a gloss for the specified name, given a morphologically analyzed drawing
		/// corpus, an estimate of where the name occurs, and the current scoring algorithm.
		/// </summary>
		/// <param name="trgtCatSet">The target catalog set.</param>
		/// <param name="scorer">The algorithm for scoring alignments.</param>
		/// <param name="verseRefs">The verses in which the name occurs.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static Item GlossName(CatalogSet trgtCatSet, Scorer scorer, List<SIL.Scripture.VerseRef> verseRefs, string modelName, out double glossScore)
		{
			return GlossName(trgtCatSet, scorer, GlossingEngine.VerseRefsToVerseCollection(verseRefs), modelName, out glossScore);
		}
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Guesses a gloss for the specified name, given a morphologically analyzed drawing
		/// corpus, an estimate of where the name occurs, and the current scoring algorithm.
		/// </summary>
		/// <param name="trgtCatSet">The target catalog set.</param>
		/// <param name="scorer">The algorithm for scoring alignments.</param>
		/// <param name="verserefs">The verses in which the name occurs.</param>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static Item GlossName(CatalogSet trgtCatSet, Scorer scorer, List<object> verserefs, string modelName, out double glossScore)
		{
			glossScore = 0;
			// No verses gives no guess and a score of zero.
			if (verserefs.Count == 0)
				return null;

			CatalogSet srcCatSet = GlossingEngine.CreateVersesCatalogSet(trgtCatSet, verserefs);
			JunctureFinder jf = new JunctureFinder(srcCatSet, trgtCatSet, scorer);
			Item result = null;

			// With one verse there is nothing to align across verses, so each word of that verse
			// is scored only on likeness to the model name and capitalization.
			if (verserefs.Count == 1)
			{
				Verse fVerse = trgtCatSet.Corpus.LookupVerse(verserefs[0]);
				Catalog wordCat = trgtCatSet[typeof(WordItem)];
				foreach (Instance fWordInstance in wordCat.GetVerseInstances(fVerse))
				{
					// Words seen 200 or more times in the corpus are treated as too common to be
					// names and are never scored here.
					if (fWordInstance.Entry.Count < 200)
					{
						string fWord = fVerse.Text.Substring(fWordInstance.Index, (int)fWordInstance.Length);
						double wordScore = 0;
						if (modelName != null)
							wordScore += (ScoreSoundSimilarity(fWord, modelName) + ScoreSimilarity(fWord, modelName)) / 2;
						// A word that changes under lowercasing has a capital letter, worth 0.5,
						// as much as a perfect half of the likeness score.
						if (fWord != fWord.ToLowerInvariant())
							wordScore += .5;
						if (wordScore > glossScore)
						{
							result = fWordInstance.Entry.Item;
							glossScore = wordScore;
						}
					}
					// A word seen only once is kept as a fallback when nothing scored above zero;
					// the first such word wins.
					if (fWordInstance.Entry.Count == 1)
					{
						if (result == null)
							result = fWordInstance.Entry.Item;
					}
				}
			}
			else
			{
				List<int> vrSeqIds = new List<int>(verserefs.Count);
				// In this branch every element must be a string verse reference, or the cast
				// fails.
				foreach (string vr in verserefs)
					vrSeqIds.Add(trgtCatSet.Corpus.LookupVerseSeqId(vr));
				List<Juncture> junctures = jf.FindJunctures(null, null, vrSeqIds.ToArray());
				foreach (Juncture juncture in junctures)
				{
					string englishWord = juncture.TrgtItem.ToString();
					// Likeness, between 0 and 1, is added on top of the alignment score, so its
					// weight depends on the scorer's scale.
					double score = scorer.Score(juncture);
					if (modelName != null)
					{
						score += (ScoreSoundSimilarity(englishWord, modelName) + ScoreSimilarity(englishWord, modelName)) / 2;
					}
					// Strictly greater, so on a tie the earlier juncture is kept.
					if (score > glossScore)
					{
						glossScore = score;
						result = juncture.TrgtItem;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Compares the sound skeletons of two words, so "Philip" and "Filip" both become "flf" and
		/// score 1.
		/// </summary>
		private static double ScoreSoundSimilarity(string a, string b)
		{
			return ScoreSimilarity(FindSoundsOfString(a), FindSoundsOfString(b));
		}

		/// <summary>
		/// Levenshtein distance over the shorter length, clamped to 0..1; "Jon" vs "John" gives 1 -
		/// 1/3 = 0.67.
		/// </summary>
		private static double ScoreSimilarity(string a, string b)
		{
			// If either string is empty, the score is zero
			if (a.Length == 0 || b.Length == 0)
				return 0;
			// Get the number of differences between the two strings using the Levenshtein Distance algorithm
			int lDist = StringUtils.LevenshteinDistance(a, b);
			// The score is the complement of the number of differences divided by the length of the shortest string
			double result = 1 - ((double)lDist / Math.Min(a.Length, b.Length));
			// The result should never be more than one, but we can't be too careful
			if (result > 1) result = 1;
			// Distance can exceed the shorter length, e.g. "a" vs "xyz" gives 1 - 3/1 = -2,
			// clamped to 0.
			if (result < 0) result = 0;
			return result;
		}

		private static string FindSoundsOfString(string str)
		{
			str = str.ToLowerInvariant();
			// These rewrites run before doubled letters collapse, so "ph" inside "pph" becomes
			// "pf" and then "f" again via p.
			str = str.Replace("x", "cs");
			str = str.Replace("ph", "f");
			str = str.Replace("aia", "aya");

			StringBuilder sounds = new StringBuilder(str.Length);
			int i = 0;
			// Builds a consonant skeleton: vowels and h are dropped, and similar consonants merge
			// into one letter.
			while (i < str.Length)
			{
				// replace repetitions with single letters
				if (i < str.Length - 1 && str[i] == str[i + 1])
				{
					i++;
					continue;
				}

				char c = str[i];
				if (!char.IsLetter(c))
				{
					i++;
					continue;
				}

				switch (c)
				{
				// Vowels
				case 'a':
				case 'e':
				case 'i':
				case 'o':
				case 'u':
				case 'à':
				case 'á':
				case 'ä':
				case 'è':
				case 'é':
				case 'ë':
				case 'ì':
				case 'í':
				case 'ï':
				case 'ò':
				case 'ó':
				case 'ö':
				case 'ù':
				case 'ú':
				case 'ü':
				case 'ɑ':
				case 'ɒ':
				case 'ɔ':
				case 'ɘ':
				case 'ə':
				case 'ɚ':
				case 'ɛ':
				case 'ɜ':
				case 'ɝ':
					break;
				case 'h':
					break;
				case 'k':
				case 'q':
					sounds.Append('c');
					break;
				case 'p':
					sounds.Append('f');
					break;
				case 'r':
					sounds.Append('l');
					break;
				case 't':
					sounds.Append('d');
					break;
				case 'v':
				case 'w':
					sounds.Append('c');
					break;
				case 'z':
					sounds.Append('s');
					break;
				case 'y':
				case 'j':
					sounds.Append('g');
					break;
				// Any other letter, including b, d, g, s and non-Latin letters, passes through
				// unchanged.
				default:
					sounds.Append(c);
					break;
				}
				i++;
			}

			return sounds.ToString();
		}
	}
}
