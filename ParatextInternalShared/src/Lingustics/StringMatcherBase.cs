using System.Collections.Generic;
using System.Linq;
using PtxUtils;
using Paratext.Data;

namespace Paratext.InternalShared.Lingustics
{
	/// <summary>
	/// Base for matching search strings against phrases. One MorphologicalMatcher is cached per
	/// search string, under a lock so callers on several threads share it.
	/// </summary>
	public abstract class StringMatcherBase
	{
		#region Pending Replacement

		/// <summary>
		/// A kept match: its text and its start offset in the unmodified phrase.
		/// </summary>
		private class PendingReplacement
		{
			public readonly string OriginalText;

			public readonly int Offset;

			public PendingReplacement(string text, int offset)
			{
				OriginalText = text;
				Offset = offset;
			}
		}

		#endregion

		private readonly Dictionary<string, MorphologicalMatcher> searchStringMatcherCache = new Dictionary<string, MorphologicalMatcher>();
		protected StringMatcherBase()
		{
		}

		/// <summary>
		/// Gets the search strings (which will be tokenized by whitespace).
		/// </summary>
		protected abstract List<string> SearchStringsInternal { get; }

		public IEnumerable<string> SearchStrings
		{
			get { return SearchStringsInternal; }
		}

		/// <summary>
		/// Called to clear any internal caches if the search strings or any analysis changes
		/// </summary>
		public virtual void ClearCaches()
		{
			lock (searchStringMatcherCache)
			{
				searchStringMatcherCache.Clear();
			}
		}

		/// <summary>
		/// Determines whether [is match] [the specified phrase].
		/// </summary>
		public bool IsMatch(string phraseStr, LexicalAnalyser analyser, ScrText scrText, bool doMorphologicalMatching)
		{
			if (string.IsNullOrEmpty(phraseStr))
				return false;

			var phrase = new MorphologicalMatcher.Phrase(phraseStr, analyser);
			// Empty search strings are skipped. The phrase matches if any search string matches.
			return SearchStrings.Where(s => s.Length > 0).Any(s => GetMatcher(s, scrText, analyser, doMorphologicalMatching).IsMatch(phrase));
		}

		public IEnumerable<StringRange> GetAllMatches(string phraseStr, LexicalAnalyser analyser, ScrText scrText, bool doMorphologicalMatching)
		{
			if (string.IsNullOrEmpty(phraseStr))
				yield break;

			var phrase = new MorphologicalMatcher.Phrase(phraseStr, analyser);
			// Matches come grouped by search string, not in text order.
			foreach (StringRange match in SearchStrings.Where(s => s.Length > 0).SelectMany(s => GetMatcher(s, scrText, analyser, doMorphologicalMatching).GetMatches(phrase)))
				yield return match;
		}

		public string ReplaceAllMatches(string phraseStr, LexicalAnalyser analyser, ScrText scrText, bool doMorphologicalMatching,
			System.Func<string, string, int, string> evaluator)
		{
			if (string.IsNullOrEmpty(phraseStr))
				return "";

			var pendingReplacements = new List<PendingReplacement>();
			foreach (StringRange range in GetAllMatches(phraseStr, analyser, scrText, doMorphologicalMatching))
			{
				//a shorter string can result in a match that overlaps...which isn't allowed
				bool overlapsExistingPendingReplacement = pendingReplacements.Any(m => range.Index >= m.Offset && (range.Index <= (m.Offset + m.OriginalText.Length)));
				if (!overlapsExistingPendingReplacement)
					pendingReplacements.Add(new PendingReplacement(phraseStr.Substring(range.Index, range.Length), range.Index));
			}

			// BT-858: Sort the vector of PendingReplacements by relative position in text
			// (offset plus length of text).
			pendingReplacements.Sort((m1, m2) => m1.Offset + m1.OriginalText.Length - (m2.Offset + m2.OriginalText.Length));

			var resultStr = phraseStr;
			// Starts past the end so the last match is always applied.
			var lastOffset = phraseStr.Length + 1;
			// Work backwards through matches from the tail end to beginning.  We need to do this
			// so that replacing a longer or shorter string of one match won't change the offsets of other matches.
			for (int i = pendingReplacements.Count - 1; i >= 0; i--)
			{
				if (pendingReplacements[i].Offset + pendingReplacements[i].OriginalText.Length < lastOffset)
				{
					// can happen legitimately if match text is "b b" and searching string is "b b".
					resultStr = resultStr.Substring(0, pendingReplacements[i].Offset) +
								evaluator(resultStr, pendingReplacements[i].OriginalText, pendingReplacements[i].Offset) +
								resultStr.Substring(pendingReplacements[i].Offset + pendingReplacements[i].OriginalText.Length);
				}
				lastOffset = pendingReplacements[i].Offset; // In case next match is equal or shorter.
			}
			return resultStr;
		}

		protected MorphologicalMatcher GetMatcher(string searchString, ScrText scrText, LexicalAnalyser analyser, bool doMorphologicalMatching)
		{
			MorphologicalMatcher matcher;
			lock (searchStringMatcherCache)
			{
				searchStringMatcherCache.TryGetValue(searchString, out matcher);
				// BT-2863: Only recreate matcher if it doesn't exist or is dirty.
				// Otherwise, we can reuse the existing search string matcher.
				if (matcher == null || matcher.IsDirty(analyser, doMorphologicalMatching))
					searchStringMatcherCache[searchString] = matcher = new MorphologicalMatcher(searchString, scrText, analyser, doMorphologicalMatching);
			}
			return matcher;
		}
	}
}
