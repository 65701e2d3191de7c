// Replacement of outside code: the word/punctuation rules of a project's language, written from the
// callers in this repo (VerseParser, MorphologicalMatcher, UsfmSelection, PAHyphenate).
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace Paratext.Data
{
	/// <summary>
	/// Tells which characters form words: letters, marks and the language's extra word-forming characters;
	/// word-medial punctuation (e.g. an apostrophe) joins two word parts.
	/// </summary>
	public class CharacterCategorizer
	{
		private readonly HashSet<char> wordFormingExtra;
		private readonly string wordMedialPunctuation;

		/// <summary>The default rules: letters and marks form words, no word-medial punctuation.</summary>
		public CharacterCategorizer() : this("", "")
		{
		}

		/// <param name="wordFormingCharacters">extra word-forming characters (space separated or run together)</param>
		/// <param name="wordMedialPunctuation">characters that join word parts (space separated or run together)</param>
		public CharacterCategorizer(string wordFormingCharacters, string wordMedialPunctuation)
		{
			wordFormingExtra = new HashSet<char>((wordFormingCharacters ?? "").Where(c => !char.IsWhiteSpace(c)));
			this.wordMedialPunctuation = new string((wordMedialPunctuation ?? "").Where(c => !char.IsWhiteSpace(c)).Distinct().ToArray());
			string letter = @"[\p{L}\p{Mn}\p{Mc}\p{Nd}" + Escaped(wordFormingExtra) + "]";
			WordMedialRegex = this.wordMedialPunctuation.Length == 0 ? "" : "[" + Escaped(this.wordMedialPunctuation) + "]";
			WordRegex = WordMedialRegex.Length == 0 ? letter + "+" : letter + "+(" + WordMedialRegex + letter + "+)*";
		}

		private static string Escaped(IEnumerable<char> chars)
		{
			var sb = new StringBuilder();
			foreach (char c in chars)
			{
				if (c == ']' || c == '\\' || c == '^' || c == '-' || c == '[')
					sb.Append('\\');
				sb.Append(c);
			}
			return sb.ToString();
		}

		/// <summary>A regular expression matching one word.</summary>
		public string WordRegex { get; }

		/// <summary>A regular expression (a character class) matching one word-medial punctuation character; "" when there is none.</summary>
		public string WordMedialRegex { get; }

		/// <summary>A regular expression matching what may stand between two words.</summary>
		public string WordBreakRegex => @"[^\p{L}\p{Mn}\p{Mc}\p{Nd}" + Escaped(wordFormingExtra) + "]+";

		public bool IsWordFormingCharacter(char c)
		{
			var category = char.GetUnicodeCategory(c);
			return char.IsLetterOrDigit(c) || category == UnicodeCategory.NonSpacingMark ||
				category == UnicodeCategory.SpacingCombiningMark || wordFormingExtra.Contains(c);
		}

		public bool IsWordMedialPunctuation(char c) => wordMedialPunctuation.IndexOf(c) >= 0;

		public bool IsPunctuation(char c) => !IsWordFormingCharacter(c) && (char.IsPunctuation(c) || char.IsSymbol(c));

		/// <summary>A word made of one character that is not word-forming (e.g. a symbol searched for alone).</summary>
		public bool IsSingleCharacterWord(char c) => !IsWordFormingCharacter(c) && !char.IsWhiteSpace(c);

		public string ToLower(string text) => text?.ToLowerInvariant();

		public char ToLower(char c) => char.ToLowerInvariant(c);

		public string ToUpper(string text) => text?.ToUpperInvariant();

		/// <summary>
		/// The words of a text. With includePunctuation, the runs between white space, with the punctuation
		/// attached to them ("wal*", "a/b", "*"); else only the words (runs of word-forming characters, joined
		/// by word-medial punctuation).
		/// </summary>
		public IEnumerable<string> SplitWords(string text, bool includePunctuation = false)
		{
			int i = 0;
			while (i < text.Length)
			{
				if (char.IsWhiteSpace(text[i]) || (!includePunctuation && !IsWordFormingCharacter(text[i])))
				{
					i++;
					continue;
				}
				int start = i;
				while (i < text.Length && !char.IsWhiteSpace(text[i]) &&
					(includePunctuation || IsWordFormingCharacter(text[i]) || IsMedialBetweenLetters(text, i)))
					i++;
				yield return text.Substring(start, i - start);
			}
		}

		private bool IsMedialBetweenLetters(string text, int i) =>
			IsWordMedialPunctuation(text[i]) && i + 1 < text.Length && IsWordFormingCharacter(text[i + 1]);

		/// <summary>
		/// A regular expression matching the text without regard to case: each letter becomes a class of its
		/// lower and upper forms, everything else is escaped.
		/// </summary>
		public string CreateCaseInsensitiveRegex(string text)
		{
			var sb = new StringBuilder();
			foreach (char c in text ?? "")
			{
				char lower = char.ToLowerInvariant(c), upper = char.ToUpperInvariant(c);
				if (lower != upper)
					sb.Append('[').Append(lower).Append(upper).Append(']');
				else
					sb.Append(Regex.Escape(c.ToString()));
			}
			return sb.ToString();
		}
	}
}
