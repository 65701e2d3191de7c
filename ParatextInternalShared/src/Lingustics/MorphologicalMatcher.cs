using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.Linguistics;
using Paratext.LexicalContracts;
using SIL.Linq;
using PtxUtils;

namespace Paratext.InternalShared.Lingustics
{
	// Determines whether a word or phrase matches a search string.
	// When a lexical analyser is available and morphological matching is on, the roots of the search
	// string are compared with the roots of the phrase. Otherwise a regex is built from the search string,
	// which (when morphological matching is on) also allows the prefixes and suffixes given in the
	// project settings. In those settings a slash separates alternate forms of an affix, e.g. the
	// forms of a noun class prefix:
	//	Surface Form	Actual Morphemes
	//	muntu 	m- "noun class prefix" + muntu "person"
	//	motho 	mo- "noun class prefix" + tho "person" 
	//	mokgoro 	mo- "noun class prefix" + kgoro "assembly" 
	//	m'mangwana 	mu- "noun class prefix" + mangwana "tomorrow" 

	public sealed class MorphologicalMatcher
	{
		public sealed class Phrase
		{
			#region Member Variables
			/// <summary>
			/// Null when the phrase was built without an analyser; root matching then dereferences
			/// it, so phrases for an analyser-based matcher need an analyser too.
			/// </summary>
			internal readonly List<RootInfo> PhraseMorphology;
			internal readonly string SurfaceForm;
			#endregion

			#region Constructors

			/// ------------------------------------------------------------------------------------
			public Phrase(string phrase, LexicalAnalyser analyser)
			{
				SurfaceForm = phrase;
				if (analyser != null)
					PhraseMorphology = GetRoots(phrase, analyser, false);
			}

			#endregion
		}

		internal sealed class RootInfo
		{
			#region Member Variables
			public readonly Lexeme[] Lexemes;
			public readonly StringRange RootRange;
			#endregion

			#region Constructors
			/// ------------------------------------------------------------------------------------
			public RootInfo(IEnumerable<Lexeme> lexemes, StringRange rootRange)
			{
				Lexemes = lexemes.ToArray();
				RootRange = rootRange;
			}
			#endregion

			public bool MatchOne
			{
				// A lone "*" token in the search string becomes a wildcard root that stands for
				// exactly one phrase root.
				get { return Lexemes.Length > 0 && Lexemes[0].LexicalForm == "*"; }
			}

			public bool MatchMany
			{
				// A lone "**" token stands for any number of phrase roots, bounded by kMatchMany.
				get { return Lexemes.Length > 0 && Lexemes[0].LexicalForm == "**"; }
			}

			public override bool Equals(object obj)
			{
				// Assumes obj is a RootInfo; any other type throws on the cast. Lexemes are
				// compared with their own Equals, while RootsMatch compares forms
				// case-insensitively.
				var ri2 = (RootInfo)obj;
				return Lexemes.SequenceEqual(ri2.Lexemes);
			}

			public override String ToString()
			{
				return String.Join(" ", Lexemes.Select(l => l.LexicalForm));
			}
		}

		/// <summary>
		/// Placeholder root for "*" and "**" tokens, so wildcards can sit in the root list next to
		/// real lexemes.
		/// </summary>
		private sealed class WildcardLexeme : Lexeme
		{
			public WildcardLexeme(string form)
			{
				LexicalForm = form;
			}

			#region Implementation of ILexeme
			public string Id { get { return LexicalForm; } }
			public LexemeType Type { get { return LexemeType.Root; } }
			public string LexicalForm { get; private set; }
			public string DisplayString { get { return LexicalForm; } }
			public string CitationForm { get { return LexicalForm; } }
			public int HomographNumber { get { return 0; } }
			public IEnumerable<LexiconSense> Senses { get { return Enumerable.Empty<LexiconSense>(); } }
			public LexiconSense AddSense() { throw new NotSupportedException("A wildcard has no senses."); }
			public void RemoveSense(LexiconSense sense) { throw new NotSupportedException("A wildcard has no senses."); }
			public IEnumerable<LexicalRelation> LexicalRelations { get { return Enumerable.Empty<LexicalRelation>(); } }
			public IEnumerable<string> AlternateForms { get { return Enumerable.Empty<string>(); } }
			#endregion
		}
		#region Member Variables
		private readonly LexicalAnalyser analyser;
		private readonly ScrText scrText;
		private readonly List<string> suffixes;
		private readonly List<string> prefixes;
		private readonly string searchString;
		private readonly List<WordAnalysis> segments;
		private readonly Regex regex;
		private readonly List<RootInfo> searchStringMorphology;
        private readonly bool doMorphologicalMatching;
		#endregion

		#region Constructors

		/// ------------------------------------------------------------------------------------
		public MorphologicalMatcher(string searchString, ScrText scrText, LexicalAnalyser analyser, bool doMorphologicalSearching)
		{
			this.scrText = scrText;
			this.searchString = searchString;
		    doMorphologicalMatching = doMorphologicalSearching;

            // A search word with an attached wildcard such as "walk*" cannot be analysed into
            // roots, so it always takes the regex route.
            if (analyser != null && !HasAttachedWildcards(searchString) && doMorphologicalSearching)
			{
				this.analyser = analyser;
				segments = analyser.GetWordAnalyses(searchString).ToList();
				searchStringMorphology = GetRoots(searchString, analyser, true);
			}
			else
			{
				// The affix lists are kept even when morphology is off, because IsDirty compares
				// them against the settings later.
				suffixes = scrText.Settings.WordSuffixesList;
				prefixes = scrText.Settings.WordPrefixesList;
				regex = CreateRegex(searchString, scrText,
                    doMorphologicalSearching ? prefixes : new List<string>(),
                    doMorphologicalSearching ? suffixes : new List<string>());
			}
		}

		#endregion

		/// <summary>Check if the analysis or the morphology settings have changed.</summary>
		public bool IsDirty(LexicalAnalyser newAnalyser, bool newDoMorphMatching)
		{
			// if we started from a different analyzer, or the morph matching internal variable changed
			if (this.analyser != newAnalyser || this.doMorphologicalMatching != newDoMorphMatching)
				return true;
			// if we had an analysis, was it the same?
			if (analyser != null)
				return !analyser.GetWordAnalyses(searchString).SequenceEqual(segments);
			// if we had a pattern, was it the same?
			return !suffixes.SequenceEqual(scrText.Settings.WordSuffixesList) || !prefixes.SequenceEqual(scrText.Settings.WordPrefixesList);
		}

		/// ------------------------------------------------------------------------------------
		public bool IsMatch(Phrase phrase)
		{
			// Both fields are set together in the constructor; either being null means the matcher
			// was built for regex matching.
			if (analyser != null && searchStringMorphology != null)
			{
				var phraseRoots = phrase.PhraseMorphology;
				// Only the first match is needed, starting from the first root.
				return FindSearchStringRoot(phraseRoots, searchStringMorphology, 0).StartIndex != -1;
			}
			return regex.IsMatch(phrase.SurfaceForm);
		}

		/// ------------------------------------------------------------------------------------
		public string ReplaceMatch(Phrase phrase, Func<string, string, int, string> evaluator)
		{	// evaluator gets the current surface form, the matching portion of the original surface form and
			// the index of the match in the current surface form, adjusted for earlier replacements.
			string surfaceForm = phrase.SurfaceForm;
			// Running difference in length between the edited and the original surface form. E.g.
			// replacing "ab" at 2 with "xyz" makes offset 1, so a later match at 6 is applied at
			// 7.
			int offset = 0;
			// Matches are applied left to right so that offset always describes text before the
			// current match; overlapping ranges would corrupt the result.
			foreach (var r in GetMatches(phrase).OrderBy(r => r.Index))
			{
				// The matched text is taken from the original surface form, since match indices
				// refer to it.
				string matchedTextString = r.Substring(phrase.SurfaceForm);
				var replacementSurfaceForm = evaluator(surfaceForm, matchedTextString, r.Index + offset);
				surfaceForm = surfaceForm.Substring(0, r.Index + offset)
					+ replacementSurfaceForm + surfaceForm.Substring(r.End + offset);
				offset += replacementSurfaceForm.Length - matchedTextString.Length;
			}

			return surfaceForm;
		}

		/// ------------------------------------------------------------------------------------
		public IEnumerable<StringRange> GetMatches(Phrase phrase)
		{
			string phraseStr = phrase.SurfaceForm;
			if (analyser != null && searchStringMorphology != null)
			{
				var phraseRoots = phrase.PhraseMorphology;
				var foundMatchesInPhrase = new List<PhraseMatchRange>();

				int startIndex = 0;
				for (;;)
				{
					PhraseMatchRange found = FindSearchStringRoot(phraseRoots, searchStringMorphology, startIndex);
					if (!found.IsValid)
						break;
					foundMatchesInPhrase.Add(found);
					// The next search starts after the last root of this match, so matches never
					// share a root.
					startIndex = found.EndIndex + 1;
				}

				if (foundMatchesInPhrase.Count == 0)
					yield break;

				// Ranges are yielded last to first; callers that need ascending order must sort
				// them, as ReplaceMatch does.
				for (int i = foundMatchesInPhrase.Count - 1; i >= 0; i--)
				{
					var m = foundMatchesInPhrase[i];
					// Roots of wildcards have empty ranges, but start and end indices always point
					// to real phrase roots, because a search may not start or end with "**".
					int startOfMatch = phraseRoots[m.StartIndex].RootRange.Index;
					int endOfMatch = phraseRoots[m.EndIndex].RootRange.End;
					yield return new StringRange(startOfMatch, endOfMatch - startOfMatch);
				}
			}
			else
			{
				foreach (Match m in regex.Matches(phraseStr))
					yield return new StringRange(m.Index, m.Length);
			}
		}

		/// ------------------------------------------------------------------------------------
		private static Regex CreateRegex(string searchString, ScrText scrText, List<string> prefixes, List<string> suffixes)
		{
			var cc = scrText.CharacterCategorizer;
			var bldr = new StringBuilder();
			// A search string starting with a single-character word is matched literally,
			// with * matching any run of word characters.
			if (searchString.Length > 0 && cc.IsSingleCharacterWord(searchString[0]))
			{
				// Matched as a literal run with "*" expanded, skipping the word-boundary and affix
				// handling below.
				bldr.Append(Regex.Escape(searchString).Replace("\\*", $"({cc.WordRegex})*"));
				return new Regex(bldr.ToString());
			}

			// Don't allow a match to start in the middle of a word.
			bldr.AppendFormat("(?<!{0})", SimpleWordRegex(cc));
			var words = cc.SplitWords(searchString, true).ToArray();
			for (int i = 0; i < words.Length; i++)
			{
				// Lower-casing is safe because the word patterns are built case-insensitively
				// anyway.
				var tokenText = cc.ToLower(words[i]);
				switch (tokenText)
				{
					case "*":
						// The first token has no preceding word break, so a leading "*" may match
						// a word right at the start.
						bldr.AppendFormat("({0}({1}))?", i > 0 ? cc.WordBreakRegex : "",
							SimpleWordRegex(cc)); // zero or one
						break;
					case "**":
						// Each repetition consumes a word break and a word, so "**" can span any
						// number of whole words, including none.
						bldr.AppendFormat("(({0})({1}))*", cc.WordBreakRegex, SimpleWordRegex(cc)); // zero or more
						break;
					default:
						if (i > 0)
							bldr.Append(cc.WordBreakRegex);
						// When '/' is itself a word-forming character it is never treated as a
						// separator.
						int slashIndex = cc.IsWordFormingCharacter('/') ? -1 : tokenText.IndexOf('/');
						// Only one slash, neither first nor last, makes a swap pair: "a/b" matches
						// either "a b" or "b a".
						if (slashIndex > 0 && slashIndex < (tokenText.Length - 1) && slashIndex == tokenText.LastIndexOf('/'))
						{
							//Build regex for this option: "(pattern1/pattern2~pattern2/pattern1)"
							string regex1 = WordPatternRegex(tokenText.Substring(0, slashIndex), prefixes, suffixes, cc);
							string regex2 = WordPatternRegex(tokenText.Substring(slashIndex + 1), prefixes, suffixes, cc);
							bldr.AppendFormat("(({0}{2}{1})|({1}{2}{0}))", regex1, regex2, cc.WordBreakRegex);
						}
						else
						{
							bldr.Append(WordPatternRegex(tokenText, prefixes, suffixes, cc));
						}
						break;
				}
			}

			// Don't allow a match to end in the middle of a word.
			bldr.AppendFormat("(?!{0})", SimpleWordRegex(cc));
			return new Regex(bldr.ToString());
		}

		/// ------------------------------------------------------------------------------------
		private static string WordPatternRegex(string pattern, IEnumerable<string> prefixList, IEnumerable<string> suffixList,
			CharacterCategorizer cc)
		{
			string optionalStart = "";
			string startGroup = "";
			string optionalMiddleGroup = "";
			string endGroup = "";
			string optionalEnd = "";
			// Leading and trailing stars become optional runs of word characters, e.g. "*ing"
			// matches "ing" and "walking".
			if (pattern.StartsWith("*", StringComparison.Ordinal))
			{
				pattern = pattern.Substring(1);
				optionalStart = "(" + SimpleWordRegex(cc) + ")?";
			}
			if (pattern.EndsWith("*", StringComparison.Ordinal))
			{
				pattern = pattern.Substring(0, pattern.Length - 1);
				optionalEnd = "(" + SimpleWordRegex(cc) + ")?";
			}
			int middleIndex = pattern.IndexOf('*');
			// Only the first inner star is handled; a later star stays in the text passed to
			// CreateCaseInsensitiveRegex.
			if (middleIndex > 0)
			{
				optionalMiddleGroup = "(" + SimpleWordRegex(cc) + ")?";
				startGroup = cc.CreateCaseInsensitiveRegex(pattern.Substring(0, middleIndex));
				endGroup = cc.CreateCaseInsensitiveRegex(pattern.Substring(middleIndex + 1));
			}
			else if (optionalStart + optionalEnd != "")
			{
				startGroup = cc.CreateCaseInsensitiveRegex(pattern);
			}
			if (startGroup != "")
				return optionalStart + startGroup + optionalMiddleGroup + endGroup + optionalEnd;
			return CreateWordRegex(pattern, prefixList, suffixList, cc);
		}

		const int kMatchOne = 1; // * matches a single item.
		/// <summary>
		/// A large bound standing in for an unlimited count; each "**" adds this much to the
		/// reachable distance.
		/// </summary>
		const int kMatchMany = 1000; // ** can match up to 1000 items.

		/// ------------------------------------------------------------------------------------
		private static string CreateWordRegex(string word, IEnumerable<string> prefixList,
			IEnumerable<string> suffixList, CharacterCategorizer cc)
		{
			string matchingPrefix;
			string affixedPrefix = CreateAffixRegEx(prefixList, word, true, cc,
				(w, prefix) => w.StartsWith(prefix, StringComparison.Ordinal) && !w.Equals(prefix, StringComparison.Ordinal), out matchingPrefix);

			string matchingSuffix;
			// Rules containing '&' are not ordinary suffixes; they are expanded below as
			// alternatives.
			string affixedSuffix = CreateAffixRegEx(suffixList.Where(suffix => !suffix.Contains('&')), word, false, cc,
				(w, suffix) => w.EndsWith(suffix, StringComparison.Ordinal) && !w.Equals(suffix, StringComparison.Ordinal), out matchingSuffix);

			// If the entire match string is shown as affixes, don't include any affix
			if (matchingPrefix.Length + matchingSuffix.Length >= word.Length)
			{
				affixedPrefix = affixedSuffix = matchingPrefix = matchingSuffix = "";
			}

			int remainingWordLength = word.Length - matchingSuffix.Length - matchingPrefix.Length;
			// The known affix is removed from the word and replaced by the affix regex, so any
			// alternative form can stand in its place.
			string remainingWord = word.Substring(matchingPrefix.Length, remainingWordLength);

			// Group the affixed version of the word (along with all of the alternatives)
			// in its own group
			var wordGroup = new StringBuilder();
			wordGroup.Append('(');
			wordGroup.Append(affixedPrefix);
			wordGroup.Append(cc.CreateCaseInsensitiveRegex(remainingWord));
			wordGroup.Append(affixedSuffix);
			wordGroup.Append(')');

			// Find all of the "combined" suffix rules (i.e. rules with ampersands in them) and create
			// an alternative for each one, in which the word group is followed by the rule with each
			// ampersand replaced by the word group.
			var ampersandSuffixes = suffixList.Where(suffix => suffix.Contains('&')).ToList();
			if (ampersandSuffixes.Count > 0)
			{
				string originalWordGroupContents = wordGroup.ToString();
				wordGroup.Clear();

				wordGroup.Append('(');
				wordGroup.Append(originalWordGroupContents);

				foreach (string ampersandSuffixRule in ampersandSuffixes)
				{
					wordGroup.Append('|');
					wordGroup.Append('(');
					wordGroup.Append(originalWordGroupContents);
					// Each '&' in the rule is replaced by the whole word group, e.g. a rule "-&"
					// lets "word-word" match too.
					wordGroup.Append(ampersandSuffixRule.Replace("&", originalWordGroupContents));
					wordGroup.Append(')');
				}
				wordGroup.Append(')');
			}

			return wordGroup.ToString();
		}

		/// <summary>
		/// Creates a regex for the collection of the specified affix rules against the specified
		/// word.  This function will add capturing groups if multiple of the affix rules apply to the
		/// word.
		/// </summary>
		/// <param name="affixSetList">Prefix/suffix rules</param>
		/// <param name="word">Word against which to match rules</param>
		/// <param name="isPrefixMatch">True if we are doing a prefix match, else false for suffixes</param>
		/// <param name="cc">The character categorizer (for creating case insensitive regexs)</param>
		/// <param name="affixMatches">Should return true if the specified word has the specified
		/// prefix or suffix (depending on what we're matching)</param>
		/// <param name="longestAffixMatch">The longest affix matched</param>
		/// <returns>The prefix or suffix regex found.</returns>
		static string CreateAffixRegEx(IEnumerable<string> affixSetList, string word, bool isPrefixMatch,
			CharacterCategorizer cc, Func<string, string, bool> affixMatches, out string longestAffixMatch)
		{
			var matchingAffixSets = new List<string[]>();
			longestAffixMatch = "";

			// Split up the set list into the individual parts. This handles the slash character
			// for alternate affixes
			foreach (string[] affixSet in affixSetList.Select(affixSetStr => affixSetStr.Split('/')))
			{
				// A single affix is always kept, whether or not the word carries it; it becomes an
				// optional extra before or after the word.
				if (affixSet.Length == 1)
				{
					// Empty affixes are ignored
					if (affixSet[0].Length > 0)
						matchingAffixSets.Add(affixSet);
				}
				else
				{
					// A set of alternate affixes is only used if one of them is found on the word
					foreach (string affixPart in affixSet.Where(part => affixMatches(word, part)))
					{
						// A set may contain several matching parts; it is added only once.
						if (!matchingAffixSets.Contains(affixSet))
							matchingAffixSets.Add(affixSet);
						// The longest matching part across all sets is what gets cut from the word
						// by CreateWordRegex.
						if (affixPart.Length > longestAffixMatch.Length)
							longestAffixMatch = affixPart;
					}
				}
			}

			if (matchingAffixSets.Count == 0)
			{
				// No rule matched, we don't want to try to match an affix
				return "";
			}

			// When there are alternate affixes, each single affix is optional; otherwise the whole group is.
			bool hasAlternateAffixes = matchingAffixSets.Any(affixSet => affixSet.Length > 1);
			bool alreadyStarted = false;

			var affixRegEx = new StringBuilder();
			affixRegEx.Append('(');
			foreach (string[] affixSet in matchingAffixSets)
			{
				if (affixSet.Length > 1)
				{
					// Find the longest prefix/suffix rule we can handle
					string largestMatch = "";
					// The longest part of this set found on the word; the rest of
					// longestAffixMatch beyond it is kept with each alternative.
					foreach (string affix in affixSet.Where(affixPart => affixMatches(word, affixPart)))
					{
						if (affix.Length > largestMatch.Length)
							largestMatch = affix;
					}

					if (alreadyStarted)
					{
						// If we're not the first rule, add a separator to group the rules together
						affixRegEx.Append('|');
					}

					bool groupAlreadyStarted = false;
					affixRegEx.Append('(');
					// Generate a regex for each of the alternative affixes
					foreach (string affix in affixSet)
					{
						if (groupAlreadyStarted)
							affixRegEx.Append('|');

						// E.g. for prefixes "m/mo" on "motho": longest "mo", and the alternatives
						// become "mo" and "m", replacing the cut "mo".
						string regExToUse = isPrefixMatch
							? affix + longestAffixMatch.Substring(largestMatch.Length)
							: longestAffixMatch.Substring(0,
								  longestAffixMatch.Length - largestMatch.Length) + affix;
						affixRegEx.Append(cc.CreateCaseInsensitiveRegex(regExToUse));
						groupAlreadyStarted = true;
					}
					affixRegEx.Append(')');
					alreadyStarted = true;
				}
				else
				{
					if (alreadyStarted)
					{
						// If we already started, add a separator to group the alternatives together
						affixRegEx.Append('|');
					}

					// When alternate sets are present a single affix is optional inside the
					// required group; otherwise the whole group is made optional below.
					string optionalAffixStr = hasAlternateAffixes ? "(" + cc.CreateCaseInsensitiveRegex(affixSet[0]) + ")?" :
						cc.CreateCaseInsensitiveRegex(affixSet[0]);
					var prefixCaseInsensitiveRegEx = cc.CreateCaseInsensitiveRegex(longestAffixMatch);
					affixRegEx.Append(isPrefixMatch ? optionalAffixStr + prefixCaseInsensitiveRegEx : prefixCaseInsensitiveRegEx + optionalAffixStr);
					alreadyStarted = true;
				}
			}
			affixRegEx.Append(')');
			// With alternate affixes the group is required, because the cut affix must be restored
			// through one of the alternatives.
			if (!hasAlternateAffixes)
				affixRegEx.Append('?');

			return affixRegEx.ToString();
		}

		/// ------------------------------------------------------------------------------------
		private static string SimpleWordRegex(CharacterCategorizer cc)
		{
			// Without word-medial characters a word is a run of letters and combining marks.
			if (string.IsNullOrEmpty(cc.WordMedialRegex))
				return @"[\p{L}\p{Mn}\p{Mc}\p{Lm}]+";
			return @"([\p{L}\p{Mn}\p{Mc}\p{Lm}]|" + cc.WordMedialRegex + @")+";
		}

		/// ------------------------------------------------------------------------------------
		private static List<RootInfo> GetRoots(string text, LexicalAnalyser analyser, bool allowWildcards)
		{
			var matchRanges = new List<RootInfo>();
			// Don't allow guesses.
			var analysis = analyser.AnalyseText(text, false).Where(l => !l.IsGuess).ToList();
			if (analysis.Count == 0)
				return matchRanges;
			// We have parent-child relationship that we need to account for.
			// If a child has no additional morphemes, they won't appear as a root in any way.
			// For each text range we keep the cluster with the most morphemes.
			LexemeCluster currentNode = null;
			foreach (var cluster in analysis)
			{
				if (currentNode == null)
					currentNode = cluster;
				else
				{
					// Clusters sharing a text range are alternative analyses of the same span; a
					// root entry is written once the range changes.
					bool rangesMatch = currentNode.TextRange.Equals(cluster.TextRange);
					if (!rangesMatch)
						matchRanges.Add(new RootInfo(currentNode.Morphology.Where(lex => lex.Type == LexemeType.Root || lex.Type == LexemeType.Stem), currentNode.TextRange));
					// Among clusters for one range, the one with strictly more morphemes wins; a
					// tie keeps the earlier one.
					if (!rangesMatch || cluster.Morphology.Count() > currentNode.Morphology.Count())
						currentNode = cluster;
				}
			}
			// The last range is flushed here because the loop only writes on a change of range.
			matchRanges.Add(new RootInfo(currentNode.Morphology.Where(lex => lex.Type == LexemeType.Root || lex.Type == LexemeType.Stem), currentNode.TextRange));
			if (allowWildcards)
			{
				string[] tokens = text.Split(new[] {' '}, StringSplitOptions.RemoveEmptyEntries);
				for (int i = 0; i < tokens.Length; i++)
				{
					// Wildcards are reinserted at their token positions, clamped to the list end.
					// This assumes one root per token before it; a token with several roots shifts
					// later wildcards.
					if (tokens[i][0] == '*')
						matchRanges.Insert(Math.Min(i, matchRanges.Count),
							new RootInfo(new[] {new WildcardLexeme(tokens[i])}, new StringRange()));
				}
			}
			return matchRanges;
		}

		/// <param name="phraseSeq">The sequence of morphemes that make up the phrase,
		/// possibly expanded with * or ** wildcards</param>
		/// <param name="searchStringSeq">The sequence of morphemes constituting the search string in morphemes</param>
		/// <param name="phraseRootStartIndex">Where in the phrase's index of roots to start looking for the search string</param>
		/// <returns>The first match of the search string's sequence of roots to the phrase</returns>
		private static PhraseMatchRange FindSearchStringRoot(IList<RootInfo> phraseSeq, IList<RootInfo> searchStringSeq, int phraseRootStartIndex)
		{
			if (searchStringSeq.Count == 0)
				return new PhraseMatchRange(-1, -1);
			// Leading or trailing "**" could match without limit, so it is rejected instead of
			// matched.
			if (searchStringSeq[0].MatchMany || searchStringSeq.Last().MatchMany)
				throw new InvalidOperationException("Matching multiple words at the start or end of the search string is not allowed");
			// Only real roots need phrase positions, so the last start index allows for these
			// alone.
			int requiredLength = searchStringSeq.Count(ri => !ri.MatchOne && !ri.MatchMany);
			for (int phraseIndex = phraseRootStartIndex; phraseIndex < (phraseSeq.Count - requiredLength) + 1; phraseIndex++)
			{
				bool found = true;
				int currIndex = phraseIndex;
				int searchIndex = 0;
				while (searchIndex < searchStringSeq.Count && found)
				{
					if (currIndex >= phraseSeq.Count) // We've at the end of the list of roots
					{
						// In which case the rest of the pattern has to be WildCardOne
						found = searchStringSeq.Skip(searchIndex).All(ren => ren.MatchOne);
						break;
					}

					int maxMatchDistance = GetMaxMatchDistance(searchStringSeq, searchIndex, out int nextMatchIndex);
					if (maxMatchDistance > 0)
					{
						// We encountered a wildcard of any sort
						if (nextMatchIndex == -1)
						{
							// There isn't anything ahead of the wildcard at the end, so move to the end of the list
							currIndex = Math.Min(phraseSeq.Count - 1, currIndex + maxMatchDistance);
							break;
						}
						int nextMatch = FindNextMatch(phraseSeq, currIndex, searchStringSeq[nextMatchIndex], maxMatchDistance);
						if (nextMatch == -1)
							found = false;
						// On failure currIndex becomes -1, but found is false and the loop exits
						// before it is used.
						currIndex = nextMatch;
						// searchIndex points to the real root just found, so it is compared again
						// in the next pass and then stepped over.
						searchIndex = nextMatchIndex;
					}
					else
					{
						// This is a real match, compare for a match
						if (!RootsMatch(phraseSeq[currIndex], searchStringSeq[searchIndex]))
							found = false;
						currIndex++;
						searchIndex++;
					}
				}
				if (found)
					return new PhraseMatchRange(phraseIndex, currIndex - 1);
			}
			return new PhraseMatchRange(-1, -1);
		}

		/// <summary>
		/// Finds the next index to start looping from to continue to search for a match.
		/// </summary>
		/// <param name="phraseSeq">Phrase Morphology</param>
		/// <param name="startIndex">Current position in the phrase we're searching for a match on</param>
		/// <param name="desiredRoot">The root we're searching for where it occurrs in the phrase</param>
		/// <param name="maxMatchDistance">Maximum we will search (due to wildcards) before declaring
		/// that there isn't a match.</param>
		/// <returns>The index of the next matching entry in the phraseSeq, or -1 if there is none within reach.</returns>
		private static int FindNextMatch(IList<RootInfo> phraseSeq, int startIndex, RootInfo desiredRoot, int maxMatchDistance)
		{
			// We encountered a wildcard, which can match one or many items
			int nextMatch = -1;
			for (int i = startIndex; i < phraseSeq.Count; i++)
			{
				if (RootsMatch(phraseSeq[i], desiredRoot))
				{
					nextMatch = i;
					break;
				}
			}
			// With "*" the next root must lie within one position of the current one; "**" allows
			// up to 1000.
			if (nextMatch == -1 || nextMatch > startIndex + maxMatchDistance)
			{
				// We reached the end of the list without finding a match or
				// we exceeded the maximum number of unknown matches we can have (important for *)
				return -1;
			}
			return nextMatch;
		}

		/// <summary>
		/// Returns the maximum number of entries the wildcards can match.  This can be either
		/// 1 or an infinite number (later represented by a large number) depending on the 
		/// type of wildcard(s) we have in the search string.
		/// </summary>
		/// <param name="searchStringSeq">The search string roots.</param>
		/// <param name="currentIndex">The current index we are search at searching on wildcards.</param>
		/// <param name="nextMatchIndex">The index in the search string where we've encountered
		/// a rooted morpheme in the search string, or -1 if the end of the string was reached.</param>
		/// <returns>The maximum distance we can match before we try to match the searchStringSeq[nextMatchIndex];
		/// or 0 for distance if no more wildcards remain.</returns>
		private static int GetMaxMatchDistance(IList<RootInfo> searchStringSeq, int currentIndex, out int nextMatchIndex)
		{
			nextMatchIndex = -1;
			int result = 0;
			for (int i = currentIndex; i < searchStringSeq.Count; i++)
			{
				if (searchStringSeq[i].MatchMany)
				{
					// Consecutive wildcards add up, e.g. "* **" reaches 1001 roots.
					result += kMatchMany;
				}
				else if (searchStringSeq[i].MatchOne)
				{
					result += kMatchOne;
				}
				else
				{
					// Now found a real root
					nextMatchIndex = i;
					break;
				}
			}
			return result;
		}

		/// ------------------------------------------------------------------------------------
		private static bool RootsMatch(RootInfo ri1, RootInfo ri2)
		{
			// A root with a different number of lexemes never matches, even if the forms overlap.
			if (ri1.Lexemes.Length != ri2.Lexemes.Length)
				return false;

			// If none of the roots do not match (e.g., all of them match),
			// then the roots match; otherwise they don't.
			return !ri1.Lexemes.Where((lex, ind) => !String.Equals(ri2.Lexemes[ind].LexicalForm, lex.LexicalForm,
				StringComparison.OrdinalIgnoreCase)).Any();
		}

		private static bool HasAttachedWildcards(string searchString)
		{
			// A bare "*" or "**" token is a whole-word wildcard handled by root matching; any
			// other star is attached.
			return searchString.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Any(w => w != "*" && w != "**" && w.Contains('*'));
		}

		private struct PhraseMatchRange
		{
			public readonly int StartIndex;
			public readonly int EndIndex;

			public PhraseMatchRange(int startIndex, int endIndex)
			{
				StartIndex = startIndex;
				EndIndex = endIndex;
			}

			public bool IsValid
			{
				// The range (-1, -1) is the not-found value.
				get { return StartIndex != -1 && EndIndex >= StartIndex; }
			}

			public override string ToString()
			{
				return String.Format("{0}-{1}", StartIndex, EndIndex);
			}
		}
	}
}
