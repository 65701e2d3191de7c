// Replacement of outside code: USFM tokens, the tokenizer and the parser state, written from the callers
// in this repo (UsfmToken.Tokenize/NormalizeUsfm, token.Type/Marker/EndMarker/Data/Text/Attributes/ToUsfm,
// ScrParserState/UsfmParserState).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using SIL.Scripture;

namespace Paratext.Data
{
	public enum UsfmTokenType
	{
		Unknown,
		Book,
		Chapter,
		Verse,
		Text,
		Paragraph,
		Character,
		Note,
		End,
		Milestone,
		MilestoneEnd,
		/// <summary>\esb, the start of a sidebar.</summary>
		BeginSidebarMarker,
	}

	/// <summary>A string kept once in memory however often it stands in a text (an attribute's name).</summary>
	public struct InternedString : IEquatable<InternedString>
	{
		public InternedString(string value)
		{
			InternalValue = value == null ? null : string.Intern(value);
		}

		public string InternalValue { get; }

		public static implicit operator InternedString(string value) => new InternedString(value);

		public bool Equals(InternedString other) => ReferenceEquals(InternalValue, other.InternalValue);
		public override bool Equals(object obj) => obj is InternedString other && Equals(other);
		public override int GetHashCode() => InternalValue?.GetHashCode() ?? 0;
		public override string ToString() => InternalValue;
	}

	/// <summary>An attribute of a marker (name="value").</summary>
	public sealed class NamedAttribute
	{
		public NamedAttribute(string name, string value)
		{
			Name = name;
			Value = value;
		}

		public InternedString Name { get; }
		public string Value { get; }

		public override string ToString() => Name + "=\"" + Value + "\"";
	}

	/// <summary>One token of USFM text: a marker (with its data, e.g. a chapter number) or a run of text.</summary>
	public class UsfmToken
	{
		public UsfmToken(UsfmTokenType type, string marker, string text, string endMarker, string data = null)
		{
			Type = type;
			Marker = marker;
			Text = text;
			EndMarker = endMarker;
			Data = data;
		}

		public UsfmTokenType Type { get; }
		/// <summary>The marker without its backslash (null for text).</summary>
		public string Marker { get; }
		/// <summary>The text of a text token.</summary>
		public string Text { get; }
		/// <summary>The marker that ends a character style or note ("f*" for "f").</summary>
		public string EndMarker { get; }
		/// <summary>What a marker carries: the book id, chapter or verse number, or note caller.</summary>
		public string Data { get; }
		/// <summary>The attributes of a character marker or milestone; null when it has none.</summary>
		public NamedAttribute[] Attributes { get; internal set; }

		/// <summary>The token as USFM: a marker is followed by its data and a space.</summary>
		/// <param name="newLineBefore">put a new line before paragraph-level markers</param>
		/// <param name="includeAttributes">write the attributes (on the end marker of a character style)</param>
		public string ToUsfm(bool newLineBefore = false, bool includeAttributes = true)
		{
			var sb = new StringBuilder();
			if (newLineBefore && StartsLine)
				sb.Append("\r\n");
			switch (Type)
			{
				case UsfmTokenType.Text:
					sb.Append(Text);
					break;
				case UsfmTokenType.End:
					if (includeAttributes && Attributes != null)
						sb.Append('|').Append(string.Join(" ", Attributes.Select(a => a.ToString())));
					sb.Append('\\').Append(Marker);
					break;
				case UsfmTokenType.Milestone:
				case UsfmTokenType.MilestoneEnd:
					sb.Append('\\').Append(Marker);
					if (includeAttributes && Attributes != null)
						sb.Append(" |").Append(string.Join(" ", Attributes.Select(a => a.ToString())));
					sb.Append("\\*");
					break;
				default:
					sb.Append('\\').Append(Marker).Append(' ');
					if (Data != null)
						sb.Append(Data).Append(' ');
					break;
			}
			return sb.ToString();
		}

		internal bool StartsLine => Type == UsfmTokenType.Book || Type == UsfmTokenType.Chapter ||
			Type == UsfmTokenType.Verse || Type == UsfmTokenType.Paragraph || Type == UsfmTokenType.BeginSidebarMarker;

		public override string ToString() => ToUsfm();

		/// <summary>The tokens of a book's USFM, by the stylesheet of the project's book.</summary>
		public static List<UsfmToken> Tokenize(ScrText scrText, int bookNum, string usfm, bool preserveWhitespace = false)
		{
			return Tokenize(scrText.ScrStylesheet(bookNum), usfm, preserveWhitespace || scrText.Settings.PreserveWhitespace);
		}

		/// <summary>
		/// Splits USFM into tokens. A marker is "\" and the name up to white space, "\" or "*" ("*" ends an end
		/// marker); one white space after a marker belongs to it. \id, \c, \v and note markers take the next word
		/// as their data. The stylesheet tells paragraph, character and note markers apart ("+" nested markers
		/// count as their plain marker); a marker ending in -s / -e is a milestone start / end closed by "\*".
		/// Inside a character style, "|" starts its attributes (name="value" pairs, or one value for the
		/// style's default attribute) that last to the next marker. Unless whitespace is preserved, each run of
		/// white space in text becomes one space.
		/// </summary>
		public static List<UsfmToken> Tokenize(ScrStylesheet stylesheet, string usfm, bool preserveWhitespace = false)
		{
			var tokens = new List<UsfmToken>();
			var openCharacters = new Stack<UsfmToken>();
			var text = new StringBuilder();
			int i = 0;
			usfm = usfm ?? "";

			void FlushText()
			{
				if (text.Length == 0)
					return;
				string t = preserveWhitespace ? text.ToString() : Regex.Replace(text.ToString(), @"\s+", " ");
				tokens.Add(new UsfmToken(UsfmTokenType.Text, null, t, null));
				text.Clear();
			}

			while (i < usfm.Length)
			{
				char c = usfm[i];
				if (c == '|' && openCharacters.Count > 0)
				{
					int end = usfm.IndexOf('\\', i);
					if (end < 0)
						end = usfm.Length;
					var tag = stylesheet.GetTag(openCharacters.Peek().Marker.TrimStart('+'));
					openCharacters.Peek().Attributes = ParseAttributes(usfm.Substring(i + 1, end - i - 1), tag?.DefaultAttribute);
					i = end;
					continue;
				}
				if (c != '\\')
				{
					text.Append(c);
					i++;
					continue;
				}

				int j = i + 1;
				while (j < usfm.Length && !char.IsWhiteSpace(usfm[j]) && usfm[j] != '\\' && usfm[j] != '*')
					j++;
				bool isEnd = j < usfm.Length && usfm[j] == '*';
				if (isEnd)
					j++;
				string marker = usfm.Substring(i + 1, j - i - 1);
				FlushText();
				i = j;

				if (marker == "*")
					continue; // closes a milestone: already read with its start
				if (isEnd)
				{
					string start = marker.Substring(0, marker.Length - 1);
					var endToken = new UsfmToken(UsfmTokenType.End, marker, null, null);
					if (openCharacters.Count > 0 && openCharacters.Peek().Marker == start)
						endToken.Attributes = openCharacters.Pop().Attributes;
					tokens.Add(endToken);
					continue;
				}
				i = SkipOneSpace(usfm, i); // the space after a marker
				string plain = marker.TrimStart('+');
				var scrTag = stylesheet.GetTag(plain);

				if (marker.EndsWith("-s", StringComparison.Ordinal) || marker.EndsWith("-e", StringComparison.Ordinal) ||
					scrTag?.StyleType == ScrStyleType.scMilestone)
				{
					var type = marker.EndsWith("-e", StringComparison.Ordinal) ? UsfmTokenType.MilestoneEnd : UsfmTokenType.Milestone;
					var milestone = new UsfmToken(type, marker, null, null);
					int close = usfm.IndexOf("\\*", i, StringComparison.Ordinal);
					int nextMarker = usfm.IndexOf('\\', i);
					if (close >= 0 && close == nextMarker)
					{
						string inside = usfm.Substring(i, close - i).Trim();
						if (inside.StartsWith("|", StringComparison.Ordinal))
							milestone.Attributes = ParseAttributes(inside.Substring(1), scrTag?.DefaultAttribute);
						i = close + 2;
					}
					tokens.Add(milestone);
					continue;
				}

				string data = null;
				UsfmTokenType tokenType;
				if (plain == "id")
					tokenType = UsfmTokenType.Book;
				else if (plain == "c")
					tokenType = UsfmTokenType.Chapter;
				else if (plain == "v")
					tokenType = UsfmTokenType.Verse;
				else if (plain == "esb")
					tokenType = UsfmTokenType.BeginSidebarMarker;
				else if (scrTag == null)
					tokenType = UsfmTokenType.Unknown;
				else if (scrTag.StyleType == ScrStyleType.scNoteStyle)
					tokenType = UsfmTokenType.Note;
				else if (scrTag.StyleType == ScrStyleType.scCharacterStyle)
					tokenType = UsfmTokenType.Character;
				else if (scrTag.StyleType == ScrStyleType.scParagraphStyle)
					tokenType = UsfmTokenType.Paragraph;
				else
					tokenType = UsfmTokenType.Unknown;

				if (tokenType == UsfmTokenType.Book || tokenType == UsfmTokenType.Chapter ||
					tokenType == UsfmTokenType.Verse || tokenType == UsfmTokenType.Note)
				{
					int k = i;
					while (k < usfm.Length && !char.IsWhiteSpace(usfm[k]) && usfm[k] != '\\')
						k++;
					data = usfm.Substring(i, k - i);
					i = SkipOneSpace(usfm, k);
				}

				string endMarker = null;
				if (tokenType == UsfmTokenType.Character || tokenType == UsfmTokenType.Note)
					endMarker = (scrTag?.Endmarker ?? plain + "*");
				if (endMarker != null && marker.StartsWith("+", StringComparison.Ordinal))
					endMarker = "+" + endMarker;
				var token = new UsfmToken(tokenType, marker, null, endMarker, data);
				if (tokenType == UsfmTokenType.Character)
					openCharacters.Push(token);
				else if (tokenType != UsfmTokenType.Unknown)
					openCharacters.Clear();
				tokens.Add(token);
			}
			FlushText();
			if (!preserveWhitespace)
			{
				// White space alone next to a marker that starts a line only separates lines.
				tokens = tokens.Where((t, n) => !(t.Type == UsfmTokenType.Text && t.Text.Trim().Length == 0 &&
					(n == 0 || tokens[n - 1].StartsLine || n == tokens.Count - 1 || tokens[n + 1].StartsLine))).ToList();
			}
			return tokens;
		}

		/// <summary>Steps over one white space character ("\r\n" counting as one).</summary>
		private static int SkipOneSpace(string usfm, int i)
		{
			if (i < usfm.Length && usfm[i] == '\r' && i + 1 < usfm.Length && usfm[i + 1] == '\n')
				return i + 2;
			return i < usfm.Length && char.IsWhiteSpace(usfm[i]) ? i + 1 : i;
		}

		private static readonly Regex attributeRegex = new Regex(@"([\w-]+)\s*=\s*""([^""]*)""", RegexOptions.CultureInvariant);

		/// <summary>name="value" pairs; a text without any is the value of the default attribute.</summary>
		private static NamedAttribute[] ParseAttributes(string text, string defaultAttribute)
		{
			var matches = attributeRegex.Matches(text);
			if (matches.Count > 0)
				return matches.Cast<Match>().Select(m => new NamedAttribute(m.Groups[1].Value, m.Groups[2].Value)).ToArray();
			text = text.Trim();
			return text.Length == 0 ? null : new[] { new NamedAttribute(defaultAttribute ?? "lemma", text) };
		}

		/// <summary>The USFM in standard form, by the stylesheet of the project's book.</summary>
		public static string NormalizeUsfm(ScrText scrText, int bookNum, string usfm)
		{
			return NormalizeUsfm(scrText.ScrStylesheet(bookNum), usfm, scrText.RightToLeft, scrText);
		}

		/// <summary>
		/// The USFM in standard form: every book, chapter, verse and paragraph marker starts a new line,
		/// white space in text is one space (unless the project preserves it), no space stands before a
		/// new line, and right-to-left text gets direction marks where they are needed.
		/// </summary>
		public static string NormalizeUsfm(ScrStylesheet stylesheet, string usfm, bool rightToLeft, ScrText scrText = null,
			bool preserveWhitespace = false)
		{
			var tokens = Tokenize(stylesheet, usfm, preserveWhitespace || (scrText?.Settings.PreserveWhitespace ?? false));
			var sb = new StringBuilder();
			foreach (var token in tokens)
			{
				string part = token.ToUsfm();
				if (token.StartsLine && sb.Length > 0)
				{
					while (sb.Length > 0 && sb[sb.Length - 1] == ' ')
						sb.Length--;
					sb.Append("\r\n");
				}
				else if (token.Type == UsfmTokenType.Text && sb.Length > 0 && sb[sb.Length - 1] == ' ' && part.StartsWith(" ", StringComparison.Ordinal))
					part = part.TrimStart(' ');
				sb.Append(part);
			}
			string result = sb.ToString().TrimEnd(' ');
			return AddDirectionMarksAsNeeded(result, rightToLeft, scrText);
		}

		private const char RightToLeftMark = '\u200F';

		/// <summary>
		/// In right-to-left text, puts a right-to-left mark after each verse number and after punctuation
		/// that ends a run before a marker, so that the numbers and punctuation show on the right side;
		/// marks already there are kept. Left-to-right text is returned as it is.
		/// </summary>
		public static string AddDirectionMarksAsNeeded(string usfm, bool rightToLeft, ScrText scrText = null)
		{
			if (!rightToLeft || string.IsNullOrEmpty(usfm))
				return usfm;
			string marked = Regex.Replace(usfm, @"(\\v [^\s\\]+ )(?!\u200F)", "$1" + RightToLeftMark);
			return Regex.Replace(marked, @"([\p{P}])(?=\s*\\)(?!\u200F)", "$1" + RightToLeftMark);
		}
	}

	/// <summary>Where the parsing of USFM tokens has got to: the verse and the open paragraph and character styles.</summary>
	public class UsfmParserState
	{
		private readonly ScrStylesheet stylesheet;
		private readonly List<ScrTag> characterTags = new List<ScrTag>();

		public UsfmParserState(ScrStylesheet stylesheet, VerseRef verseRef)
		{
			this.stylesheet = stylesheet;
			VerseRef = verseRef.Clone();
		}

		public ScrStylesheet Stylesheet => stylesheet;

		/// <summary>The verse the last token is in.</summary>
		public VerseRef VerseRef;

		/// <summary>How far into the verse's text the state is (characters of USFM since the verse's start).</summary>
		public int VerseOffset { get; set; }

		/// <summary>The style of the open paragraph, or null.</summary>
		public ScrTag ParaTag { get; private set; }

		/// <summary>The open character styles, innermost last.</summary>
		public IEnumerable<ScrTag> CharTags => characterTags;

		/// <summary>The style of the open note, or null.</summary>
		public ScrTag NoteTag { get; private set; }

		/// <summary>Moves the state past tokens[index].</summary>
		public void UpdateState(IList<UsfmToken> tokens, int index)
		{
			var token = tokens[index];
			switch (token.Type)
			{
				case UsfmTokenType.Book:
					VerseRef.BookNum = Canon.BookIdToNumber(token.Data);
					VerseRef.ChapterNum = 1;
					VerseRef.VerseNum = 0;
					VerseOffset = 0;
					break;
				case UsfmTokenType.Chapter:
					if (int.TryParse(token.Data, out int chapter))
						VerseRef.ChapterNum = chapter;
					VerseRef.VerseNum = 0;
					VerseOffset = 0;
					characterTags.Clear();
					ParaTag = null;
					break;
				case UsfmTokenType.Verse:
					VerseRef.Verse = token.Data;
					VerseOffset = 0;
					characterTags.Clear();
					break;
				case UsfmTokenType.Paragraph:
				case UsfmTokenType.BeginSidebarMarker:
					ParaTag = stylesheet.GetTag(token.Marker);
					characterTags.Clear();
					NoteTag = null;
					break;
				case UsfmTokenType.Note:
					NoteTag = stylesheet.GetTag(token.Marker);
					break;
				case UsfmTokenType.Character:
					if (!token.Marker.StartsWith("+", StringComparison.Ordinal))
						characterTags.Clear();
					characterTags.Add(stylesheet.GetOrCreateTag(token.Marker.TrimStart('+')));
					break;
				case UsfmTokenType.End:
					string start = token.Marker.TrimEnd('*').TrimStart('+');
					if (NoteTag != null && NoteTag.Marker == start)
					{
						NoteTag = null;
						characterTags.Clear();
					}
					else
					{
						int open = characterTags.FindLastIndex(t => t.Marker == start);
						if (open >= 0)
							characterTags.RemoveRange(open, characterTags.Count - open);
					}
					break;
			}
			if (token.Type != UsfmTokenType.Verse && token.Type != UsfmTokenType.Chapter && token.Type != UsfmTokenType.Book)
				VerseOffset += token.ToUsfm().Length;
		}
	}

	/// <summary>The parser state of a project's text, starting at a reference.</summary>
	public class ScrParserState : UsfmParserState
	{
		public ScrParserState(ScrText scrText, VerseRef verseRef) : base(scrText.ScrStylesheet(verseRef.BookNum), verseRef)
		{
		}

		public ScrParserState(ScrStylesheet stylesheet, VerseRef verseRef) : base(stylesheet, verseRef)
		{
		}

		/// <summary>
		/// The verse that text after a section heading belongs to: the state moved past tokens from
		/// startIndex up to the first verse marker (the state's own verse when there is none).
		/// </summary>
		public static VerseRef GetVerseAfterSection(ScrParserState state, IList<UsfmToken> tokens, int startIndex)
		{
			for (int i = startIndex; i < tokens.Count; i++)
			{
				state.UpdateState(tokens, i);
				if (tokens[i].Type == UsfmTokenType.Verse)
					break;
			}
			return state.VerseRef;
		}
	}
}
