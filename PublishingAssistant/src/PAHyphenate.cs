using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Properties;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Hyphenates words
	/// </summary>
	public class PAHyphenate
	{
		/// <summary>
		/// This maps a word without soft hyphens to the same word with softHyphenOut at each
		/// allowed break.
		/// </summary>
		private Dictionary<string, string> hyphenDict = new Dictionary<string, string>();
		/// <summary>
		/// This maps a word to its 1-based line in the word file, for error messages.
		/// </summary>
		private Dictionary<string, int> hyphenationLines = new Dictionary<string, int>();
		private string wordPattern; // Regular expression pattern string for matching words (assuming the text may have non-word text that shouldn't hyphenate such as italicized text).
		private Regex wordRegex;
		private CharacterCategorizer categorizer;
		private List<string> hyphenatedMarkers = new List<string>();
		private List<string> nonHyphenatedMarkers = new List<string>();
		private char softHyphenIn = '=';
		private char softHyphenOut = '\u00ad'; // Unicode character SOFT-HYPHEN (https://en.wikipedia.org/wiki/Soft_hyphen)

		/// <summary>
		/// Constructor
		/// </summary>
		public PAHyphenate(ScrText scrText)
		{
			// A null ScrText only falls back to a default categorizer in test mode.
			if (scrText == null && UI.TestMode) // Paratext null value can only happen in test mode
				categorizer = new CharacterCategorizer();
			else
				categorizer = scrText.CharacterCategorizer;
		}

		/// <summary>
		/// Read the words from a file.
		/// </summary>
		/// <param name="filename">A text file</param>
		/// <param name="paragraphMarkers">Markers that indicate paragraphs (if HyphenatedMarkers are not specified in the file)</param>
		/// <param name="hyphenateWordsWithAtLeast">Minimum length of word eligible for hyphenating</param>
		/// <param name="hyphenateAfterFirst">Don't allow hyphenation before this many letters</param>
		/// <param name="hyphenateBeforeLast">Don't allow hyphenation after this many letters</param>
		/// <param name="ignoreUnapprovedHyphenation">If true, skip the user supplied words that don't have an asterisk in front</param>
		/// <returns>False if there's a problem reading the file</returns>
		public bool AddWordsFromFile(string filename, List<string> paragraphMarkers, int hyphenateWordsWithAtLeast, int hyphenateAfterFirst, int hyphenateBeforeLast, bool ignoreUnapprovedHyphenation)
		{
			string[] lines;
			try
			{
				// Any read failure is logged through PALog and reported as false, so callers never
				// see the exception.
				lines = File.ReadAllLines(filename, System.Text.Encoding.UTF8);
			}
			catch (Exception)
			{
				PALog.Error(String.Format("Could not read \"{0}\".", filename), String.Format(Localizer.Str("Could not read \"{0}\"."), filename));
				return false;
			}
			AddWords(lines, paragraphMarkers, hyphenateWordsWithAtLeast, hyphenateAfterFirst, hyphenateBeforeLast, ignoreUnapprovedHyphenation);
			return true;
		}

		// convert a string to a char, guarding against exceptions
		private static char ConvertValue(string text, char defaultCharacter, string source)
		{
			if (text.StartsWith(@"\u", StringComparison.Ordinal))
			{
				var result = UndoEscape(text, defaultCharacter);
				if (result.Item2)
				{
					return result.Item1;
				}
			}

			if (text.Length == 1)
				return text[0];

			string rawIfpMessage = "Unable to parse the following line in hyphenatedWords.txt:: " + source;
			string locIfpMessage = Localizer.Str("Unable to parse the following line in hyphenatedWords.txt:") + "\r\n\r\n" + source;
			throw new InvalidPADataException(rawIfpMessage, locIfpMessage);
		}

		private void SetHyphenatedMarkers(string hyphMarkers, List<string> paraMarkers)
		{
			// An empty paragraph-marker list is replaced with this built-in set. Markers not named
			// in hyphMarkers end up in the non-hyphenated list.
			if (paraMarkers.Count == 0)
				paraMarkers = "restore imt4 imt2 imt3 imt1 mte1 mte2 imte phi iex imi imq imt tr1 tr2 cls ipi is2 is1 rem ide ipr ipq mt4 mt2 mt3 mt1 iq1 iq3 iq2 psi ms2 ms1 mte io4 io3 io2 io1 ph3 ph2 ph1 pmo pm pmc pmr qm qm1 qm2 qm3 li4 lit iot pi1 pi2 pi3 li1 li2 li3 q1 q3 q2 qm tr li qr qa qc mr cl h2 h3 ca h1 cd cp pr ps pb pc ph pi mi mt ms iq ip is im ib id s3 s2 nb s4 sp s1 d h p c s b r m q".Split(' ').ToList();
			hyphenatedMarkers = new List<string>();
			nonHyphenatedMarkers = new List<string>();
			// Names are compared without a backslash. The stored entries get one prepended, to
			// match the marker tokens split out of the text.
			string[] markers = hyphMarkers.Split(' ');
			foreach (string paraMarker in paraMarkers)
			{
				if (markers.Contains(paraMarker))
					hyphenatedMarkers.Add(@"\" + paraMarker);
				else
					nonHyphenatedMarkers.Add(@"\" + paraMarker);
			}
		}

		/// <summary>
		/// This is the MatchEvaluator for WordPattern escapes. A bad escape becomes 'Z', and the
		/// error is logged.
		/// </summary>
		static string UndoEscape(Match m)
		{
			return UndoEscape(m.Value, 'Z').Item1.ToString();
		}

		// convert 6-character hex to Unicode: \uFFFF --> U+FFFF, hexValueDefault for bad input
		private static Tuple<char, bool> UndoEscape(string hex, char dflt)
		{
			if (hex.Length != 6)
			{
				PALog.Error(String.Format("Invalid hex value: \"{0}\".", hex), String.Format(Localizer.Str("Invalid hex value: \"{0}\"."), hex));
				return new Tuple<char, bool>(dflt, false);
			}

			int value = 0;
			for (int i = 2; i < 6; i++)
			{
				if ((hex[i] >= '0') && (hex[i] <= '9'))
					value = (value * 16) + Convert.ToInt16(hex[i]) - Convert.ToInt16('0');
				else if ((hex[i] >= 'a') && (hex[i] <= 'f'))
					value = (value * 16) + 10 + Convert.ToInt16(hex[i]) - Convert.ToInt16('a');
				else if ((hex[i] >= 'A') && (hex[i] <= 'F'))
					value = (value * 16) + 10 + Convert.ToInt16(hex[i]) - Convert.ToInt16('A');
				else
				{
					PALog.Error(String.Format("Invalid character \"{0}\" in hex value \"{1}\".", hex[i], hex), String.Format(Localizer.Str("Invalid character \"{0}\" in hex value \"{1}\"."), hex[i], hex));
					return new Tuple<char, bool>(dflt, false);
				}
			}
			return new Tuple<char, bool>(Convert.ToChar(value), true);
		}

		/// <summary>
		/// Use a collection of words to hyphenate.
		/// </summary>
		/// <param name="words">The words which may contain soft hyphen places</param>
		/// <param name="paragraphMarkers">Markers that indicate paragraphs (if HyphenatedMarkers are not specified in the file)</param>
		/// <param name="hyphenateWordsWithAtLeast">Minimum length of word eligible for hyphenating</param>
		/// <param name="hyphenateAfterFirst">Don't allow hyphenation before this many letters</param>
		/// <param name="hyphenateBeforeLast">Don't allow hyphenation after this many letters</param>
		/// <param name="ignoreUnapprovedGuesses">If true, skip the user supplied words that don't have an asterisk in front</param>
		protected void AddWords(string[] words, List<string> paragraphMarkers, int hyphenateWordsWithAtLeast, int hyphenateAfterFirst, int hyphenateBeforeLast, bool ignoreUnapprovedGuesses)
		{
			const string defaultHyphenatedMarkers = @"ip ipi im imi ipq imq ipr iex iq iq1 iq2 iq3 cd p m pmo pm pmc pmr pi pi1 pi2 pi3 mi nb li li1 li2 li3 ph ph1 ph2 ph3 q q1 q2 q3 qr qm p1 p2 p3";
			// This state is reset on every call, so settings from an earlier file never carry
			// over. softHyphenOut is not reset.
			string HyphenatedMarkers = defaultHyphenatedMarkers;
			SetHyphenatedMarkers(HyphenatedMarkers, paragraphMarkers);
			hyphenDict = new Dictionary<string, string>();
			hyphenationLines = new Dictionary<string, int>();
			wordPattern = "";
			wordRegex = null;
			softHyphenIn = '=';

			for (int lineNumIndex = 0; lineNumIndex < words.Length; lineNumIndex++)
			{
				string line = words[lineNumIndex];
				// Setting lines are checked before word lines, and a matching line is never
				// treated as a word. The "SoftHyphen" pattern has no anchor, so it also matches
				// "SoftHyphenOut" lines and claims them first.
				var matchResult = Regex.Match(line, @"(?i)\s*SoftHyphen\s*=\s*""(\S+)""");
				if (matchResult.Success)
				{
					softHyphenIn = ConvertValue(matchResult.Groups[1].Captures[0].Value, '=', line);
					continue;
				}

				matchResult = Regex.Match(line, @"(?i)\s*SoftHyphenOut\s*=\s*""(\S+)""");
				if (matchResult.Success)
				{
					softHyphenOut = ConvertValue(matchResult.Groups[1].Captures[0].Value, '\u00ad', line);
					continue;
				}

				matchResult = Regex.Match(line, @"(?i)\s*HardHyphen\s*=\s*""(\S+)""");
				if (matchResult.Success)
				{
					// always ignore this -- included to maintain back-compatibility
					continue;
				}

				matchResult = Regex.Match(line, @"(?i)\s*HyphenatedMarkers\s*=\s*""(.*)""");
				if (matchResult.Success)
				{
					// Backslashes are stripped, so both "\p" and "p" name the same marker.
					HyphenatedMarkers = matchResult.Groups[1].Captures[0].Value.Replace("\\", "");
					SetHyphenatedMarkers(HyphenatedMarkers, paragraphMarkers);
					continue;
				}

				matchResult = Regex.Match(line, @"(?i)\s*WordPattern\s*=\s*""(\S+)""");
				if (matchResult.Success)
				{
					wordPattern = matchResult.Groups[1].Captures[0].Value;
					// Escapes are decoded before the pattern is compiled lazily in Hyphenate.
					wordPattern = Regex.Replace(wordPattern, @"\\u....", UndoEscape);	// \uFFFF --> U+FFFF
					continue;
				}

				string word = line.Trim();
				// Blank lines and lines starting with '#' are skipped.
				if (word.Length == 0 || word[0] == '#')
					continue;
				if (word[0] == '*')
					word = word.Substring(1);	// It was approved by user through UI.
				else if (ignoreUnapprovedGuesses)
					continue;

				// The lookup key is the word with every softHyphenIn removed. The value keeps the
				// break points as softHyphenOut.
				string unhyphenatedWord = word.Replace(softHyphenIn.ToString(), "");
				word = word.Replace(softHyphenIn, softHyphenOut);
				// The length check counts letters only, not hyphen marks.
				if (unhyphenatedWord.Length < hyphenateWordsWithAtLeast)
					continue;

				int i = word.IndexOf(softHyphenOut);
				// Hyphens in the first hyphenateAfterFirst positions are dropped. For example,
				// with a value of 2, "a-bcd-ef" becomes "abcd-ef".
				while (i >= 0 && i < hyphenateAfterFirst)
				{
					word = word.Substring(0, i) + word.Substring(i + 1);
					i = word.IndexOf(softHyphenOut);
				}

				i = word.LastIndexOf(softHyphenOut);
				// Hyphens whose index is at least Length minus hyphenateBeforeLast are dropped.
				// This index counts the hyphen characters still present.
				while (i >= 0 && i >= (word.Length - hyphenateBeforeLast))
				{
					word = word.Substring(0, i) + word.Substring(i + 1);
					i = word.LastIndexOf(softHyphenOut);
				}

				// If a word appears twice, the later line wins for both the hyphenation and the
				// reported line number.
				hyphenDict[unhyphenatedWord] = word;
				hyphenationLines[unhyphenatedWord] = lineNumIndex + 1;
			}
		}

		/// <summary>
		/// Insert the soft hyphen character according to the user provided hyphenation places in
		/// the file and/or dictionary.
		/// </summary>
		/// <param name="text">Source text</param>
		/// <param name="wordPatternRegex">Pull out the words using this regular expression</param>
		/// <returns>The hyphenated words</returns>
		private string HyphenateNonMarkerText(string text, Regex wordPatternRegex)
		{
			// Regex.Split keeps captured groups, so the odd indexes are words and the even indexes
			// are the text between them. The pattern must have a capturing group.
			List<string> result = wordPatternRegex.Split(text).ToList();
			string LocalHyphenateByParts(string hyphenatedWord, string source)
			{
				// hyphenatedWord comes from the dictionary. It contains soft hyphens.
				// source is a word from the text. We have to mimic the hyphenatedWord but with
				// the case shown in 'source'.
				var parts = hyphenatedWord.Split(softHyphenOut).ToList();
				string final = "";
				int sourceIndex = 0;
				for (var i = 0; i < parts.Count; i++)
				{
					// The case of the source word is copied piece by piece, using the part lengths
					// from the dictionary word. The source must be at least as long as the
					// dictionary word without hyphens.
					final += source.Substring(sourceIndex, parts[i].Length);
					final += i == parts.Count - 1 ? "" : softHyphenOut.ToString();
					sourceIndex += parts[i].Length;
				}
				return final;
			}

			// Examine all the words in the text.
			for (var i = 1; i < result.Count; i += 2)
			{
				string hyphenatedWord;
				// An exact match is tried first. Then only the first letter is lowered, then the
				// whole word, so capitalized words reuse lowercase entries.
				if (hyphenDict.TryGetValue(result[i], out hyphenatedWord))
				{
					result[i] = hyphenatedWord;
					continue;
				}

				// For example, "Israel's"
				if (hyphenDict.TryGetValue(categorizer.ToLower(result[i][0]) + result[i].Substring(1), out hyphenatedWord))
					result[i] = LocalHyphenateByParts(hyphenatedWord, result[i]);
				else if (hyphenDict.TryGetValue(categorizer.ToLower(result[i]), out hyphenatedWord))
					result[i] = LocalHyphenateByParts(hyphenatedWord, result[i]);
			}
			return String.Join("", result);
		}

		/// <summary>
		/// Hyphenate the text. Paragraphs look like "...\extag(t\ttext\t*...\extag*)...".
		/// </summary>
		/// <param name="text">Source text</param>
		/// <param name="vrs">Info from .SSF file</param>
		/// <param name="hyphenateOn">True if it's okay to hyphenate</param>
		/// <returns>The hyphenated text</returns>
		public string Hyphenate(string text, Dictionary<string, string> vrs, bool hyphenateOn)
		{
			// With an empty dictionary, the text comes back unchanged and no regex is built.
			if (hyphenDict.Count == 0)
				return text;

			// The regex and the word-list check run only once per loaded word list, because
			// AddWords resets wordRegex.
			if (wordRegex == null)
			{
				if (wordPattern.Length > 0)
				{
					try
					{
						wordRegex = new Regex(wordPattern);
					}
					catch (ArgumentException e)
					{
						var message = String.Format("There is a problem with the word pattern regular expression: \"{0}\". The exception says \"{1}\".", wordPattern, e.Message);
						var localizedMessage = String.Format(Localizer.Str("There is a problem with the word pattern regular expression: \"{0}\". The exception says \"{1}\"."), wordPattern, e.Message);
						PtxUtils.ErrorUtils.LogException(e);
						throw new InvalidPADataException(message, localizedMessage);
					}
				}
				else
				{
					// With no WordPattern, words are runs of general letters plus the project's
					// Letters characters. vrs must contain the "Letters" key.
					wordRegex = new Regex("(" + EscapeWordFormingLetters(vrs["Letters"]) + "+)");
				}

				// E.g.: (?i)^(((?:[\p{L}\p{M}\p{Cf}])|['])+) for English
				Regex regexWordPattern = new Regex("^(" + wordRegex + ")");

				List<string> errors = new List<string>();
				char badChar = ' ';
				string firstWord = "";
				foreach (var unhyphenatedWord in hyphenDict.Keys)
				{
					// A word passes if it has no hyphens, or if the regex matches it whole.
					if (unhyphenatedWord == hyphenDict[unhyphenatedWord] || unhyphenatedWord == wordRegex.Match(unhyphenatedWord).Value)
						;	// good
					else
					{
						// Look for an occurrence of the word in the text that is such that it is not preceded or succeeded by a letter.
						// If it exists, add it to the list of words that the user should know about.
						var parts = text.Split(new[] {unhyphenatedWord}, StringSplitOptions.None);
						bool found = false;
						int i = 1;
						int index = parts[0].Length;
						while (!found && i < parts.Length)
						{
							var testWord = "a";
							if (index > 0)
								testWord = text[index - 1] + testWord;
							if ((index + unhyphenatedWord.Length) < text.Length)
								testWord = testWord + text[index + unhyphenatedWord.Length];
							if ("a" == wordRegex.Match(testWord).Value)
								found = true;
							else
							{
								index += parts[i].Length + unhyphenatedWord.Length;
								i++;
							}
						}

						if (found)
						{
							// problem! Show a caret (^) before the first character that's not recognized.
							string word = regexWordPattern.Match(unhyphenatedWord).Value;
							// The caret goes where the anchored word pattern stops matching, which
							// is at the first unrecognized character.
							int index1 = word.Length;
							word = word + "^" + unhyphenatedWord.Substring(index1);
							errors.Add(word);
							if (errors.Count == 1)
							{
								firstWord = unhyphenatedWord;
								badChar = unhyphenatedWord[index1];
							}
						}
					}
				}
				if (errors.Count > 0)
				{
					string message = String.Format(Localizer.Str("HyphenatedWords.txt contains {0} words that will not hyphenate correctly because they contain letters not defined for this orthography."), errors.Count);
					string messageRaw = String.Format("HyphenatedWords.txt contains {0} words that will not hyphenate correctly because they contain letters not defined for this orthography.", errors.Count);
					// Only the first 10 examples are listed, but the count covers them all.
					errors = errors.Take(10).ToList();
					message += " " + String.Format(Localizer.Str("Here are some examples with the problem character preceded by a caret (^): {0}"), String.Join(", ", errors));
					messageRaw += " " + String.Format("Here are some examples with the problem character preceded by a caret (^): {0}", String.Join(", ", errors));
					message += "\r\n\r\n" + Localizer.Str("You can fix the problem in Paratext > Project > Language Settings > Alphabetic Characters --OR-- Paratext > Project > Language Settings > Other Characters > Word-medial Punctuation. You need to restart Paratext and Publishing Assistant after changing Paratext settings.");
					messageRaw += "\r\n\r\nGeek details for the first example:\r\n\r\n";
					message += "\r\n\r\n" + Localizer.Str("Geek details for the first example:") + "\r\n\r\n";
					string badCharDescription = badChar + String.Format(" (U+{0:X4})", (int)badChar);
					messageRaw += String.Format("The problem character is {0} in {1} on line {2} of {3}.", badCharDescription, firstWord, hyphenationLines[firstWord], "hyphenatedWords.txt");
					message += String.Format(Localizer.Str("The problem character is {0} in {1} on line {2} of {3}."), badCharDescription, firstWord, hyphenationLines[firstWord], "hyphenatedWords.txt");
					UI.TestableMessageBox(messageRaw,
						message,
						Localizer.Str("Hyphenation problem"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}

			// Make a list by splitting paragraph text into parts that are marker-sequences and parts that are not.
			List<string> result = Regex.Split(text, @"(\\[^\s*]+)").ToList();

			for (var i = 0; i < result.Count; i += 2) // So "\para1 word1 word2 \p word3" becomes "", "\para1", " word1 word2 ", "\p", " word3"
			{
				if (i > 0) // Examine a marker
				{
					// A marker in neither list leaves the current state unchanged. The hyphenateOn
					// argument only covers text before the first marker.
					if (hyphenatedMarkers.Contains(result[i-1]))
						hyphenateOn = true;
					else if (nonHyphenatedMarkers.Contains(result[i-1]))
						hyphenateOn = false;
				}
				if (hyphenateOn)
					// process the text that follows the marker
					result[i] = HyphenateNonMarkerText(result[i], wordRegex);
			}

			return String.Join("", result);
		}

		/// <summary>
		/// Return a regular expression that describes how to match a word-forming Unicode character.
		/// </summary>
		/// <param name="letters">The content of the Letters field in the SSF file</param>
		/// <returns>a regular expression string for matching</returns>
		/// <remarks>
		/// A ']' is moved to the front and a '-' to the end of the character class.
		/// e.g. 'abcf' ="(?:(?:[\p{L}\p{M}\p{Cf}])|[abcf])"
		/// </remarks>
		public static string EscapeWordFormingLetters(string letters)
		{
			// Blank Letters falls back to general Unicode letters, marks and format characters.
			if (String.IsNullOrWhiteSpace(letters))
				return @"(?:[\p{L}\p{M}\p{Cf}])";
			letters = Regex.Escape(letters);
			// A ']' is put first and a '-' last, so both are read as literal members of the class
			// rather than as its end or a range.
			if (letters.Contains("]")) letters = "]" + letters.Replace("]", "");
			if (letters.Contains("-")) letters = letters.Replace("-", "") + "-";
			return @"(?:(?:[\p{L}\p{M}\p{Cf}])|[" + letters + "])";
		}
		public static string RemoveHyphenation(string text, char softHyphen)
		{
			// The character is escaped, so a regex metacharacter used as the soft hyphen is
			// removed literally.
			text = Regex.Replace(text, Regex.Escape(softHyphen.ToString()), "");	// Soft hyphen
			return text;
		}
	}
}
