/*
 * Loads a word list with marked break points and inserts soft hyphens into marker-delimited
 * scripture text. AddWords resets every dictionary and setting, then reads the lines in order.
 * Setting lines apply to the words that follow them, and every other line becomes a dictionary
 * entry keyed by the word without break marks. Hyphenate builds its word regex on the first call
 * after loading and reuses it, checks the dictionary against that regex once, then hyphenates only
 * the text runs whose governing marker is in the hyphenated set.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace PublishingAssistant
{
	public class PAHyphenate
	{
		/// <summary>
		/// Key is the word with break marks removed; value is the same word with softHyphenOut at
		/// each break that survived the edge limits.
		/// </summary>
		private Dictionary<string, string> hyphenDict = new Dictionary<string, string>();
		/// <summary>
		/// 1-based line in the word file for each key, used only to name the line in the warning
		/// that Hyphenate shows.
		/// </summary>
		private Dictionary<string, int> hyphenationLines = new Dictionary<string, int>();
		/// <summary>
		/// Both lists hold markers with their leading backslash; a marker in neither list leaves
		/// Hyphenate's on/off state unchanged.
		/// </summary>
		private List<string> hyphenatedMarkers = new List<string>();
		private List<string> nonHyphenatedMarkers = new List<string>();
		private char softHyphenIn = '=';
		private char softHyphenOut = '\u00AD'; // soft hyphen

		private string wordPattern;
		/// <summary>
		/// Null until the first Hyphenate after AddWords, which builds it from wordPattern or the
		/// project letters and keeps it.
		/// </summary>
		private Regex wordRegex;
		private CharacterCategorizer categorizer;

		public PAHyphenate(ScrText scrText)
		{
			if (scrText == null && UI.TestMode)
			{
				categorizer = new CharacterCategorizer();
			}
			else
			{
				categorizer = scrText.CharacterCategorizer;
			}
		}

		/// <summary>
		/// Returns false when the file couldn't be read.
		/// </summary>
		public bool AddWordsFromFile(string filename,
			List<string> paragraphMarkers,
			int hyphenateWordsWithAtLeast, int hyphenateAfterFirst, int hyphenateBeforeLast)
		{
			string[] words;
			try
			{
				// A read failure is logged and returns false before AddWords runs, so the words
				// and settings already loaded stay in place.
				words = File.ReadAllLines(filename, Encoding.UTF8);
			}
			catch (Exception)
			{
				PALog.Error(string.Format(Localizer.Str("Could not read {0}."), filename));
				return false;
			}
			AddWords(words, paragraphMarkers, hyphenateWordsWithAtLeast, hyphenateAfterFirst, hyphenateBeforeLast);
			return true;
		}

		private static char ConvertValue(string text, char defaultCharacter, string source)
		{
			if (text.StartsWith("\\u", StringComparison.Ordinal))
			{
				var result = UndoEscape(text, defaultCharacter);
				if (result.Item2)
				{
					return result.Item1;
				}
			}
			if (text.Length == 1)
			{
				return text[0];
			}
			var englishMessage = "Unable to parse the following line in hyphenatedWords.txt:" + "\r\n\r\n" +
								 source;
			var localizedMessage =  Localizer.Str("Unable to parse the following line in hyphenatedWords.txt:") + "\r\n\r\n" +
								 source;
			throw new InvalidPADataException(englishMessage, localizedMessage);
		}

		private void SetHyphenatedMarkers(string hyphMarkers, List<string> paragraphMarkers)
		{
			// An empty list is replaced by a built-in marker list; reassigning the parameter
			// leaves the caller's list unchanged.
			if (paragraphMarkers.Count == 0) { 
				paragraphMarkers = ("restore imt4 imt2 imt3 imt1 mte1 mte2 imte phi iex imi imq imt tr1 tr2 cls" +
				" ipi is2 is1 rem ide ipr ipq mt4 mt2 mt3 mt1 iq1 iq3 iq2 psi ms2 ms1 mte io4 io3 io2 io1 ph3 ph2 ph1 pmo pm pmc pmr qm qm1 qm2 qm3" +
				" li4 lit iot pi1 pi2 pi3 li1 li2 li3 q1 q3 q2 qm tr li qr qa qc mr cl h2 h3 ca h1 cd cp pr ps pb pc ph pi mi mt ms iq ip is im ib id" +
				" s3 s2 nb s4 sp s1 d h p c s b r m q").Split(new[] { ' ' }).ToList();
			}
			hyphenatedMarkers = new List<string>();
			nonHyphenatedMarkers = new List<string>();
			var hm = hyphMarkers.Split(new[] { ' ' });
			// Each paragraph marker lands in exactly one of the two lists; names in hyphMarkers
			// that aren't paragraph markers are ignored.
			foreach (var marker in paragraphMarkers)
			{
				if(hm.Contains(marker))
				{
					hyphenatedMarkers.Add("\\" + marker);
				}
				else
				{
					nonHyphenatedMarkers.Add("\\" + marker);
				}
			}
		}

		protected void AddWords(string[] words,
			List<string> paragraphMarkers,
			int hyphenateWordsWithAtLeast, int hyphenateAfterFirst, int hyphenateBeforeLast)
		{
			// Default set of markers to hyphenate, replaced when the file has a HyphenatedMarkers
			// line.
			var paraMarkers = "ip ipi im imi ipq imq ipr iex iq iq1 iq2 iq3 cd p m pmo pm pmc pmr pi pi1 pi2 pi3 mi nb li li1 li2 li3 ph ph1 ph2 ph3 q q1 q2 q3 qr qm p1 p2 p3";
			SetHyphenatedMarkers(paraMarkers, paragraphMarkers);
			hyphenDict = new Dictionary<string, string>();
			hyphenationLines = new Dictionary<string, int>();
			wordPattern = "";
			wordRegex = null;
			softHyphenIn = '=';

			for (var i = 0; i < words.Length; ++i)
			{
				var line = words[i];
				// Settings are read in file order, so a SoftHyphen line changes the break mark
				// only for words listed after it. This pattern can't match a SoftHyphenOut line,
				// because it needs whitespace or '=' right after the name.
				var m = Regex.Match(line, @"(?i)\s*SoftHyphen\s*=\s*""(\S+)""");
				if (m.Success)
				{
					softHyphenIn = ConvertValue(m.Groups[1].Captures[0].Value, '=', line);
					continue;
				}

				m = Regex.Match(line, @"(?i)\s*SoftHyphenOut\s*=\s*""(\S+)""");
				if (m.Success)
				{
					softHyphenOut = ConvertValue(m.Groups[1].Captures[0].Value, '\u00AD', line);
					continue;
				}

				// HardHyphen lines are recognised only so they aren't stored as words.
				m = Regex.Match(line, @"(?i)\s*HardHyphen\s*=\s*""(\S+)""");
				if (m.Success)
				{
					continue;
				}

				m = Regex.Match(line, "(?i)\\s*HyphenatedMarkers\\s*=\\s*\"(.*)\"");
				if (m.Success)
				{
					// Backslashes are dropped so that markers written as \p compare equal to the
					// bare names in the paragraph list.
					paraMarkers = m.Groups[1].Captures[0].Value.Replace("\\", "");
					SetHyphenatedMarkers(paraMarkers, paragraphMarkers);
					continue;
				}

				m = Regex.Match(line, @"(?i)\s*WordPattern\s*=\s*""(\S+)""");
				if (m.Success)
				{ 
					wordPattern = m.Groups[1].Captures[0].Value;
					wordPattern = Regex.Replace(wordPattern, @"\\u....", UndoEscape);
					continue;
				}

				var text = line.Trim();
				if (text.Length == 0 || text[0] == '#')
				{
					continue;
				}

				if (text[0] == '*')
				{
					text = text.Substring(1);
				}
				// With SoftHyphen '=', hyphenateAfterFirst 2 and hyphenateBeforeLast 2,
				// "a=bun=dan=ce" is keyed as "abundance". The break after "a" has one letter
				// before it and is dropped. The break before "ce" has exactly two letters after it
				// and stays, so the result is abun, dan, ce joined by soft hyphens.
				var nohyphen = text.Replace(softHyphenIn.ToString(), "");
				text = text.Replace(softHyphenIn, softHyphenOut);
				// Words shorter than the minimum aren't stored, so they are never hyphenated; a
				// repeated word overwrites the earlier entry and its line number.
				if (nohyphen.Length >= hyphenateWordsWithAtLeast)
				{
					var index = text.IndexOf(softHyphenOut);
					// Trimming from each end keeps every index equal to the letters on the trimmed
					// side, so a break survives only with at least hyphenateAfterFirst letters
					// before it and hyphenateBeforeLast letters after it.
					while (index >= 0 && index < hyphenateAfterFirst)
					{
						text = text.Substring(0, index) + text.Substring(index + 1);
						index = text.IndexOf(softHyphenOut);
					}
					index = text.LastIndexOf(softHyphenOut);
					while (index >= 0 && index >= (text.Length - hyphenateBeforeLast))
					{
						text = text.Substring(0, index) + text.Substring(index + 1);
						index = text.LastIndexOf(softHyphenOut);
					}
					hyphenDict[nohyphen] = text;
					hyphenationLines[nohyphen] = i + 1; // line numbers in the file are 1 based (used for error reporting)
				}
			}
		}

		private string HyphenateNonMarkerText(string text, Regex wordPatternRegex)
		{
			// With a word regex that has one capturing group, as the built-in one does, Split puts
			// non-word runs at even indexes and matched words at odd ones, which is why only odd
			// entries are looked up.
			var components = wordPatternRegex.Split(text).ToList();

			for (var j = 1; j < components.Count; j += 2)
			{
				string result;
				if (hyphenDict.TryGetValue(components[j], out result))
				{
					components[j] = result;
				}
				else if (hyphenDict.TryGetValue(categorizer.ToLower(components[j]), out result))
				{
					// In the lower-case fallback, the stored form supplies the syllable lengths
					// and the letters are copied from the original word. So "Abundance" against
					// stored abun-dan-ce splits 4, 3, 2 and keeps its capital, provided
					// lower-casing doesn't change the word's length.
					var hyphens = result.Split(softHyphenOut).ToList();
					var newWord = "";
					var pos = 0;
					for (var i = 0; i < hyphens.Count; i++)
					{
						newWord += components[j].Substring(pos, hyphens[i].Length);
						// put the soft hyphen between syllables, but don't put a hyphen at the end.
						newWord += (i == hyphens.Count - 1) ? "" : softHyphenOut.ToString(CultureInfo.InvariantCulture);
						pos += hyphens[i].Length;
					}
					components[j] = newWord;
				}
			}
			var hyphenated = string.Join("", components);
			return hyphenated;
		}

		public string Hyphenate(string text, NameValueCollection vrs, bool hyphenateOn)
		{
			// With no words loaded, the text is returned untouched and no regex is built.
			if (hyphenDict.Count == 0)
			{
				return text;
			}

			List<string> components;

			if (wordRegex == null)
			{
				// A WordPattern from the file takes precedence over the project's Letters setting.
				if (wordPattern.Length > 0)
				{
					wordRegex = new Regex(wordPattern);
				}
				else
				{
					wordRegex = new Regex(@"(" + EscapeWordFormingLetters(vrs["Letters"]) + @"+)");
				}
				// Anchored copy of the word regex: its match is the longest accepted prefix of a
				// dictionary word, which locates the first character the regex rejects.
				var toRegex = new Regex("^(" + wordRegex + ")");

				var erroneous = new List<string>();
				var firstChar = ' ';
				var firstWord = "";
				foreach (var d in hyphenDict.Keys)
				{
					// Words without a break, and words the regex matches whole, can't be split
					// wrongly; any remaining word contains a character the regex treats as a
					// boundary.
					if (d == hyphenDict[d] || d == wordRegex.Match(d).Value)
					{
						continue;
					}

					// A word is reported only if this first call's text contains it standalone.
					// The probe is the character before the occurrence, then "a", then the
					// character after it. For " abc'd " the probe " a " matches just "a" and
					// counts; for "zabc'd" it matches "za", so the next occurrence is tried.
					var textParts = text.Split(new[] { d }, StringSplitOptions.None);
					var foundCount = false;
					var textPartsIndex = 1;
					var runningTextPartsLength = textParts[0].Length;
					while (!foundCount && textPartsIndex < textParts.Length)
					{
						var toCheck = "a";
						if (runningTextPartsLength > 0)
						{
							toCheck = text[runningTextPartsLength - 1] + toCheck;
						}
						if (runningTextPartsLength + d.Length < text.Length)
						{
							toCheck += text[runningTextPartsLength + d.Length];
						}
						if ("a" == wordRegex.Match(toCheck).Value)
						{
							foundCount = true;
						}
						else
						{
							runningTextPartsLength += textParts[textPartsIndex].Length + d.Length;
							++textPartsIndex;
						}
					}
					if (foundCount)
					{
						// For "abc'd" with a letters-only regex, the prefix is "abc", the example
						// becomes "abc^'d", and the problem character is the apostrophe.
						var a = toRegex.Match(d).Value;
						var aIndex = a.Length;
						a = a + "^" + d.Substring(aIndex);
						erroneous.Add(a);
						if (erroneous.Count == 1)
						{
							firstWord = d;
							firstChar = d[aIndex];
						}
					}
				}
				if (erroneous.Count > 0)
				{
					var message = string.Format(Localizer.Str("HyphenatedWords.txt contains {0} words that will not hyphenate correctly because they contain letters not defined for this orthography."), erroneous.Count);
					var englishMessage = string.Format("HyphenatedWords.txt contains {0} words that will not hyphenate correctly because they contain letters not defined for this orthography.", erroneous.Count);
					// The count covers every bad word, but at most ten are listed.
					erroneous = erroneous.Take(10).ToList();
					message += " " + string.Format(Localizer.Str("Here are some examples with the problem character preceded by a caret (^): {0}"), string.Join(", ", erroneous));
					englishMessage += " " + string.Format("Here are some examples with the problem character preceded by a caret (^): {0}", string.Join(", ", erroneous));
					message += "\r\n\r\n" + Localizer.Str("You can fix the problem in " +
					"Paratext > Project > Language Settings > Alphabetic Characters --OR-- Paratext > Project > Language Settings > Other Characters > Word-medial Punctuation. " +
					"You need to restart Paratext and " +
						"Publishing Assistant after changing Paratext settings.");
					englishMessage += "\r\n\r\nGeek details for the first example:\r\n\r\n";
					message += "\r\n\r\n" + Localizer.Str("Geek details for the first example:") + "\r\n\r\n";
					var theChar = firstChar + " (U+" + $"{(int)firstChar:X4}" + ")";
					englishMessage += string.Format("The problem character is {0} in {1} on line {2} of {3}.", theChar, firstWord, hyphenationLines[firstWord], "hyphenatedWords.txt");
					message += string.Format(Localizer.Str("The problem character is {0} in {1} on line {2} of {3}."), theChar, firstWord, hyphenationLines[firstWord], "hyphenatedWords.txt");
					UI.TestableMessageBox(englishMessage, message,
						Localizer.Str("Hyphenation problem"),
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			// Captured markers (a backslash plus non-space, non-asterisk characters) sit at odd
			// indexes with text runs at even ones: "\p text \q1 more" gives "", "\p", " text ",
			// "\q1", " more".
			components = Regex.Split(text, @"(\\[^\s*]+)").ToList();
			for (var i = 0; i < components.Count; i += 2)
			{
				// The marker before a run switches hyphenation on or off, and the state carries
				// past unlisted markers; the run before the first marker uses the caller's
				// hyphenateOn.
				if (i > 0)
				{
					if (hyphenatedMarkers.Contains(components[i - 1]))
					{
						hyphenateOn = true;
					}
					else if (nonHyphenatedMarkers.Contains(components[i - 1]))
					{
						hyphenateOn = false;
					}
				}
				if (hyphenateOn)
				{
					components[i] = HyphenateNonMarkerText(components[i], wordRegex);
				}
			}

			return string.Join("", components);
		}

		/// <summary>
		/// Always accepts Unicode letters, marks and format characters. Extra project letters join
		/// a bracket class with ']' moved first and '-' moved last, so both stay literal; null or
		/// blank input adds nothing.
		/// </summary>
		public static string EscapeWordFormingLetters(string letters)
		{
			if (string.IsNullOrWhiteSpace(letters))
			{
				return "(?:[\\p{L}\\p{M}\\p{Cf}])";
			}
			letters = Regex.Escape(letters);
			if (letters.Contains("]"))
			{
				letters = "]" + letters.Replace("]", "");
			}
			if (letters.Contains("-"))
			{
				letters = letters.Replace("-", "") + "-";
			}
			return "(?:(?:[\\p{L}\\p{M}\\p{Cf}])|[" + letters + "])";
		}

		private static string UndoEscape(Match m)
		{
			// MatchEvaluator form; a failed parse is logged and yields 'Z'.
			return UndoEscape(m.Value, 'Z').Item1.ToString();
		}
		private static Tuple<char, bool> UndoEscape(string hex, char dflt)
		{
			if (hex.Length == 6)
			{
				int value = 0;
				for (var i = 2; i < 6; ++i)
				{
					if (hex[i] >= '0' && hex[i] <= '9')
					{
						value = (16 * value) + Convert.ToInt16(hex[i]) - Convert.ToInt16('0');
					}
					else if (hex[i] >= 'a' && hex[i] <= 'f')
					{
						value = (16 * value) + 10 + Convert.ToInt16(hex[i]) - Convert.ToInt16('a');
					}
					else if (hex[i] >= 'A' && hex[i] <= 'F')
					{
						value = (16 * value) + 10 + Convert.ToInt16(hex[i]) - Convert.ToInt16('A');
					}
					else
					{
						PALog.Error(string.Format(Localizer.Str("Invalid character ({0}) in hex value ({1})"), hex[i], hex));
						return Tuple.Create(dflt, false);
					}
				}
				return Tuple.Create(Convert.ToChar(value), true);
			}
			PALog.Error(string.Format(Localizer.Str("Invalid hex value ({0})"), hex));
			return Tuple.Create(dflt, false);
		}

		public static string RemoveHyphenation(string text, char softHyphen)
		{ 
			text = Regex.Replace(text, softHyphen.ToString(), "");
			return text;
		}
	}
}
