/*
 * Turns the tagged text that InDesign exports for each book into USFM files. CreateUSFM picks the
 * import and export folders, clears old output, loads the verse and chapter number tables and then
 * calls CreateUSFMForBook for each body file in sorted order. For each book, CreateUSFMForBook
 * reads the body, intro and notes files and converts the notes first with ExtractNotes. It then
 * runs ConvertText over the intro and the body, runs AdjustBody over the body alone, and cleans
 * and writes or appends the joined result. The notes dictionary, the number tables, the separator
 * and the current preferences are instance fields, so the order of these calls matters.
 */
#region // using statements
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;
using System.Globalization;
using Paratext.Data;
using NetLoc;
using PublishingAssistant.Utilities;
#endregion // using statements

namespace PublishingAssistant
{
	/// ----------------------------------------------------------------------------------------
	/// <summary>
	/// Create USFM data from tagged body exported from InDesign
	/// </summary>
	/// ----------------------------------------------------------------------------------------
	public class CreateUSFMFromInDesign
	{
		/// <summary>
		/// Output extension. CreateUSFM deletes every file with it in the export folder before any
		/// book is written, so appends within one run start from nothing.
		/// </summary>
		private const string EXTENSION = ".sfm";

		/// <summary>
		/// Lines of the temp file VerseNumbers.txt; the text at index v is replaced by the digits
		/// of v in note references, but only when the table has more than 150 entries.
		/// </summary>
		private string[] verseNumbers;
		/// <summary>
		/// Same role as verseNumbers, for chapter numbers, loaded from ChapterNumbers.txt.
		/// </summary>
		private string[] chapterNumbers;
		/// <summary>
		/// Splits a note reference into its chapter and verse parts in ConvertNoteReference; it
		/// comes from the ppRunningHeaderChapterVerseSeparator preference.
		/// </summary>
		private string runningHeaderChapterVerseSeparator;

		/// <summary>
		/// Preferences of the book being converted: first the first entry of the whole set, then
		/// replaced per book in CreateUSFMForBook; its keys and values feed the undo-changes
		/// mapping.
		/// </summary>
		private NameValueCollection vrs;
		/// <summary>
		/// Maps each note id to its finished USFM note; ExtractNotes rebuilds it for each book and
		/// FetchNote reads it, so notes must be extracted before ConvertText runs.
		/// </summary>
		private Dictionary<string, string> notesDict;
		#region Converting

		/// ------------------------------------------------------------------------------------
		private static string ConvertParaStyles(string text)
		{
			// The two specific styles are replaced before the general rule below, which would
			// otherwise turn them into "\mt space before " and "\liv ".
			text = text.Replace("<ParaStyle:mt space before>", "\\id ");
			text = text.Replace("<ParaStyle:liv>", "\\li ");
			// Every other paragraph tag becomes a marker named after its style, for example
			// "<ParaStyle:s1>" becomes "\s1 ".
			text = Regex.Replace(text, "<ParaStyle:([^>]+)>", @"\$1 ");
			return text;
		}

		/// ------------------------------------------------------------------------------------
		private static string ConvertCharStyles(string text)
		{
			var text2 = text;
			var overlyEmbeddedStyles = new HashSet<string>();
			// Collects style names that contain two or more plus signs, such as "a\+b\+c", which
			// nest deeper than the one level USFM allows.
			foreach (Match m in Regex.Matches(text2, @"<CharStyle:([^>+]*\+[^>+]*\+[^>]*)>"))
				overlyEmbeddedStyles.Add(m.Groups[1].Value);
			if (overlyEmbeddedStyles.Count > 0)
			{
				PALog.Warning(
					String.Format(
						Localizer.Str(
							"Paratext only allows one level of embedding so these character styles are invalid and will be reduced: {0}."),
						String.Join(", ", overlyEmbeddedStyles.Select(x => "\"" + x.Replace(@"\+", "+") + "\""))));
				// Each over-nested tag is rewritten with only its first two levels before the
				// general conversion below runs.
				foreach (var s in overlyEmbeddedStyles)
					text2 = text2.Replace("<CharStyle:" + s + ">", "<CharStyle:" + ReduceEmbedding(s) + ">");
			}
			// A style run with no tag inside becomes an opening and closing marker pair, for
			// example "<CharStyle:nd>word<CharStyle:>" becomes "\nd word\nd*"; (?s) lets the run
			// cross line breaks.
			text2 = Regex.Replace(text2, @"(?s)<CharStyle:([^>]+)>([^<]*)<CharStyle:>", @"\$1 $2\$1*");

			return text2;
		}

		/// <summary>
		/// Reduces the embedding level of a character style by keeping only its first two elements.
		/// For example, ReduceEmbedding("a\+b\+c") will return "a\+b"
		/// </summary>
		protected static string ReduceEmbedding(string style)
		{
			// Keeps the text up to the second part after the first "\+". If the style has no
			// backslash-escaped plus, the match fails and an empty string is returned.
			return Regex.Match(style, @"^[^+\\]*\\\+[^+\\]*").Groups[0].Value;
		}

		private string FetchNote(Match match)
		{
			// The match comes from InsertNotes: group 1 is the character just before the hidden
			// note text (possibly empty), group 2 is the note id, and group 3 is the character
			// just after it.
			var idmatch = match.Groups[2].Value.Trim();
			PALog.Progress("FetchNote", "id", idmatch);

			string note;
			// The chosen branch decides which neighbouring characters, consumed by the match, are
			// written back around the note. Word joiners next to the note are dropped, and a space
			// before it is dropped when a space or line end follows. For example, an empty group 1
			// with "," after gives the note followed by ",". An unknown id logs an error and
			// yields an empty string.
			if (!notesDict.TryGetValue(idmatch, out note))
			{
				PALog.Error(string.Format(Localizer.Str("Could not find note id: {0}."), idmatch));
				note = "";
			}
			else if (match.Groups[1].Value == "⁠" && (match.Groups[3].Value == " " || match.Groups[3].Value == @"\r"))
			{
				note += match.Groups[3];
			}
			else if (match.Groups[1].Value == " " && match.Groups[3].Value == "⁠")
			{
				note = match.Groups[1].Value + note;
			}
			else if (match.Groups[1].Value == " " && (match.Groups[3].Value == " " || match.Groups[3].Value == "\r"))
			{
				note += match.Groups[3].Value;
			}
			else if (!(match.Groups[1].Value == "⁠" && match.Groups[3].Value == "⁠"))
			{
				if (match.Groups[1].Value == "⁠")
				{
					note += match.Groups[3].Value;
				}
				else if (match.Groups[3].Value == "⁠")
				{
					note = match.Groups[1].Value + note;
				}
				else
				{
					note = match.Groups[1].Value + note + match.Groups[3].Value;
				}
			}
			PALog.Progress("FetchNote", "note", note);
			return note;
		}

		private string InsertNotes(string text)
		{
			// The visible caller runs are removed because ConvertNote already starts each note
			// with its own "+ " or "- " caller; without (?s), a caller and its closing tag must be
			// on one line.
			text = Regex.Replace(text, "<CharStyle:noteCaller>.*?<CharStyle:>", "");
			text = Regex.Replace(text, "<CharStyle:noteCallerSpace>.*?<CharStyle:>", "");
			text = Regex.Replace(text, "<CharStyle:crossReferenceCaller>.*?<CharStyle:>", "");
			text = Regex.Replace(text, "<CharStyle:crossReferenceCallerSpace>.*?<CharStyle:>", "");
			// Each hidden note text is swapped for the converted note through FetchNote, so
			// notesDict must already be filled.
			text = Regex.Replace(text, "(.?)<CharStyle:noteText>([^<]+)<CharStyle:>(.?)", FetchNote);
			return text;
		}

		private static string RemoveMarkers(string text, List<string> markerList)
		{
			// For each name, the whole line starting with that marker and whitespace is deleted up
			// to and including its line feed.
			foreach (var s in markerList)
				text = Regex.Replace(text, @"\\" + s + @"\s.*\n", "");
			return text;
		}

		private static string RemoveStyles(string text)
		{
			// Drops everything before the first paragraph tag, such as the export header and style
			// definitions; text with no paragraph tag is left as it is.
			text = Regex.Replace(text, "(?s)^.*?<ParaStyle:", "<ParaStyle:");
			return text;
		}

		private static string ReinsertVerseOne(string text)
		{
			// The capturing group keeps each hidden chapter tag for a verse 1 at an odd index, so
			// the even chunks are the texts that come just before such a tag.
			string[] chaps = Regex.Split(text, @"(<CharStyle:hiddenChapter>\d+\|1\|)");
			// Stopping before the last chunk leaves the text after the final tag untouched. For
			// "A<tag 3|1|>B", only "A" is checked and gets a verse 1 run appended if it does not
			// already end with one.
			for (var c = 0; c < chaps.Length - 1; c += 2)
			{
				if (!chaps[c].EndsWith(@"<CharStyle:v>1<CharStyle:>", StringComparison.Ordinal))
				{
					chaps[c] += @"<CharStyle:v>1<CharStyle:>";
				}
			}
			text = String.Join("", chaps);
			return text;
		}

		private static string ReinsertChapterOne(string text)
		{
			// Chapter 1 is inserted only when no hidden chapter tag names another chapter's verse 1 (a book
			// of one chapter carries its own 1|1|) and there is no chapter 1 number (a drop cap's or a heading's), but a verse 1 does appear.
			if (Regex.Split(text, @"(<CharStyle:hiddenChapter>(?!1\|)\d+\|1\|)").Length == 1 &&
				!Regex.IsMatch(text, @"(<CharStyle:(cnum|hiddenNumber)>1<CharStyle:>)") &&
				Regex.IsMatch(text, @"<CharStyle:v>1<CharStyle:>"))
			{
				// Every p paragraph that opens with verse 1 gets "\c 1" and "\p" lines before it;
				// if there is none, Split returns one piece and the text does not change.
				var chaps = Regex.Split(text, @"<ParaStyle:p><CharStyle:v>1<CharStyle:>");
				text = String.Join("\\c 1\r\n\\p\r\n<CharStyle:v>1<CharStyle:>", chaps);
			}
			return text;
		}

		private static string FixTableRow(Match m)
		{
			// The input is one "\tr" line. The first cell's start tag is removed, so cells[0]
			// holds the row marker, and each later piece begins with that cell's "rows,columns<"
			// data.
			string[] cells = Regex.Split(m.Groups[1].Value.Replace("<CellStart:1,1>", ""), "<CellStart:");
			cells[0] = cells[0].TrimEnd();
			int col = 1;
			for (int i = 1; i < cells.Length; ++i)
			{
				// The second number is the cell's column span; Int32.Parse throws if a piece does
				// not start with "digits,digits<".
				var span = Int32.Parse(Regex.Match(cells[i], @"^\d+,(\d+)<").Groups[1].Value);
				cells[i] = Regex.Replace(cells[i], "^.*?>>", "");
				cells[i] = cells[i].TrimEnd();
				if (cells[i].Length > 0)
				{
					// Keeps the first character as a backslash and removes any further cell
					// markers inside the cell, so only its leading marker remains.
					cells[i] = @"\" + Regex.Replace(cells[i].Substring(1), @"\\t[ch]r?[fl]? ", "");
					// The leading marker gets its starting column, or a range for spanned cells,
					// and loses a trailing f or l. For example, col 2 with span 3 turns "\tc" into
					// "\tc2-4".
					cells[i] = Regex.Replace(cells[i], @"(\\t[ch]r?)[fl]?",
						"${1}" + col + ((span > 1) ? "-" + (col + span - 1) : ""));
				}
				col += span;
			}
			return String.Join(" ", cells) + "\r\n";
		}

		private static string ConvertTable(Match m)
		{
			// The calls run from the innermost outward: table, column, cell, priority and end tags
			// go first, each row start becomes a new "\tr " line, and paragraph tags become
			// markers. Only after that are the rows passed to FixTableRow, whose pattern depends
			// on the "\tr " lines.
			return Regex.Replace(Regex.Replace(Regex.Replace(Regex.Replace(Regex.Replace(
				Regex.Replace(Regex.Replace(Regex.Replace(Regex.Replace(Regex.Replace(Regex.Replace(
				m.Groups[1].Value, @"(?s)<TableStart:.*?>>", ""),
				@"(?s)<ColStart:.*?>>", ""),
				@"(?s)<CellStyle:[^>]+>", ""),
				@"(?s)<StylePriority:[^>]+>", ""),
				@"(?s)<CellEnd:>", ""),
				@"(?s)<RowEnd:>", ""),
				@"(?s)<TableEnd:>", ""),
				@"(?s)\s*<ParaStyle:th space after>\s*", ""),
				@"(?s)<RowStart:.*?>>", "\r\n\\tr "),
				@"<ParaStyle:([^>]+)>", @"\$1 ").TrimStart(),
				@"(\\tr .*\n)", FixTableRow);
		}

		private static string ConvertUsfm2Figure(Match m)
		{
			// Parses the data of the fig style and writes it back in USFM 2 form, still wrapped in
			// the fig style so ConvertCharStyles later turns it into a \fig pair.
			var figInfo = m.Groups[1].Value;
			var fig = new Figure(null, figInfo, null);
			fig.Parse();
			return "<CharStyle:fig>" + fig.ToUsfm2String() + "<CharStyle:>";
		}

		private static string Convert2UnicodeCharacter(Match s)
		{
			// The four characters after "0x" are read as hex, so "<0x00E9>" becomes that single
			// character; a non-hex group or a value in the surrogate range throws.
			var i = Convert.ToInt32(s.Groups[1].Value, 16);
			return Char.ConvertFromUtf32(i);
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Convert tagged text to USFM
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private string ConvertText(string text, bool isUsfm3)
		{
			// Documents keep their hidden entries as conditional text: a chapter's becomes the
			// hiddenChapter style read below, a chapter heading's number the hiddenNumber style AdjustBody reads, a note's
			// the noteText style, an illustration's the fig style, a field's its paragraph's text (the empty paragraph that
			// keeps the space above the titles is no \id of its own).
			text = Regex.Replace(text, @"<cConditionalText:HiddenChapter>\d+:\d+:Chapter:\w*:([^<]*)<cConditionalText:>", "<CharStyle:hiddenChapter>$1<CharStyle:>");
			text = Regex.Replace(text, @"<cConditionalText:HiddenNumber>\d+:\d+:Number::([^<]*)<cConditionalText:>", "<CharStyle:hiddenNumber>$1<CharStyle:>");
			text = Regex.Replace(text, @"<cConditionalText:HiddenNote>\d+:\d+:Note:\w*:([^<]*)<cConditionalText:>", "<CharStyle:noteText>$1<CharStyle:>");
			text = Regex.Replace(text, @"<cConditionalText:HiddenIllustration>\d+:\d+:Illustration::([^<]*)<cConditionalText:>", "<CharStyle:fig>$1<CharStyle:>");
			text = Regex.Replace(text, @"<cConditionalText:HiddenField>\d+:\d+:Field:[^:]*:([^<]*)<cConditionalText:>", "$1");
			text = text.Replace("<ParaStyle:mt space before>\r\n", "");
			// Convert InDesign embedded code into usable font data
			text = Regex.Replace(text, @"<0x(.{4})>", Convert2UnicodeCharacter);

			// Remove styles added by InDesign but not used in the documents
			PALog.Progress("ConvertText", "text 1", text);
			// Removes a "_first" suffix from style definitions and paragraph tags, so
			// "<ParaStyle:q1_first>" is treated as "<ParaStyle:q1>".
			text = Regex.Replace(text, "(<DefineParaStyle:[^_=]+?)_first=", "$1=");
			text = Regex.Replace(text, "(<ParaStyle:[^_>]+?)_first>", "$1>");
			text = RemoveStyles(text);

			PALog.Progress("ConvertText", "text 2", text);
			text = Regex.Replace(text, @"<CharStyle:vmark>[^<]+?<CharStyle:>", "");
			// A line break held in the eol style becomes the USFM "//" break, keeping the spaces
			// around it; this must run before the line below turns line feeds into spaces.
			text = Regex.Replace(text, @"<CharStyle:eol>( *?)" + "\n" + @"( *?)<CharStyle:>", @"$1//$2");
			// Same rewrite for an eol style nested inside another style, where the outer style is
			// closed before it and reopened after it.
			text = Regex.Replace(text,
				@"<CharStyle:><CharStyle:([^>]+)\\\+eol>( *?)" + "\n" + @"( *?)<CharStyle:><CharStyle:\1>", @"$2//$3");
			// A line feed not preceded by a carriage return becomes a space, so only CR LF
			// paragraph ends remain line breaks.
			text = Regex.Replace(text, @"([^" + "\r]" + @")" + "\n", "$1 ");

			PALog.Progress("ConvertText", "text 3", text);
			// An inline chapter's title stands where a drop cap's number does, and takes the number as it does.
			text = Regex.Replace(text, @"<CharStyle:InlineChapter>[^<]*(<CharStyle:><CharStyle:cnumEndSpace>)", "<CharStyle:cnum>$1");
			// The displayed chapter number is replaced by the first field of the nearest following
			// hidden chapter tag on the same line. For example, a cnum run holding any text
			// followed later by "3|1|" ends up holding "3".
			text = Regex.Replace(text, @"<CharStyle:cnum>.*?(<CharStyle:>.*?<CharStyle:hiddenChapter>(.+?)\|)",
				@"<CharStyle:cnum>$2$1");

			PALog.Progress("ConvertText", "text 4", text);
			// Likewise each verse run takes the second field of the next hidden chapter tag, so a
			// tag "3|5|" puts "5" in the verse run; the optional 1 keeps the v1 style for the
			// rename further down.
			text = Regex.Replace(text, @"<CharStyle:v(1?)>.*?(<CharStyle:>.*?<CharStyle:hiddenChapter>.+?\|(.+?)\|)",
				@"<CharStyle:v$1>$3$2");

			PALog.Progress("ConvertText", "text 5", text);
			// A parenthesised inline footnote becomes an f style starting with "- ", so it
			// converts to a \f note without a caller and without the parentheses.
			text = Regex.Replace(text,
				@"\(<CharStyle:Inline Footnote>(.*?)<CharStyle:>\)",
				@"<CharStyle:f> - $1<CharStyle:>");

			PALog.Progress("ConvertText", "text 6", text);
			// Remove Style Modifiers
			text = Regex.Replace(text, @"(<ParaStyle:[^>]+) after \w+>", "$1>");
			PALog.Progress("ConvertText", "text 7", text);
			text = Regex.Replace(text, @"(<ParaStyle:[^>]+) last>", "$1>");
			PALog.Progress("ConvertText", "text 8", text);
			text = Regex.Replace(text, @"(<ParaStyle:[^>]+) before \w+>", "$1>");

			// A paragraph with drop-cap attributes gets a "c1" prefix on its style, for example
			// "<ParaStyle:c1p>". This must happen before the next rule removes every paragraph
			// attribute; AdjustBody_ReverseDropCap later splits the prefix off again.
			PALog.Progress("ConvertText", "text 9", text);
			// Adjust Chapter 1 Drop Cap Style
			text = Regex.Replace(text, @"<ParaStyle:([^>]+)><pDropCapCharacters:[^>]*>", @"<ParaStyle:c1$1>");

			// Remove Paragraph attributes
			PALog.Progress("ConvertText", "text 10", text);
			// Removes every paragraph attribute tag, which has a p followed by a capital letter.
			text = Regex.Replace(text, @"<p[A-Z]\w*?:[^>]*>", "");

			// Remove Character attributes
			PALog.Progress("ConvertText", "text 11", text);
			// Hidden attributes and milestones are read from conditional-text tags, so they must
			// be merged before the next rule removes every character attribute tag.
			text = ConvertHiddenTextToAttributes(text, "w");
			text = ConvertHiddenTextToAttributes(text, "jmp");
			text = ConvertHiddenTextToAttributes(text, "xt");
			text = ConvertHiddenTextToAttributes(text, "rb");
			text = ConvertMilestones(text);

			PALog.Progress("ConvertText", "text 11.5", text);
			// Removes every character attribute tag, which has a c followed by a capital letter,
			// including the remaining conditional-text tags.
			text = Regex.Replace(text, @"<c[A-Z]\w*?:[^>]*>", "");

			// Remove/move certain attributes
			PALog.Progress("ConvertText", "text 12", text);
			// An alternate chapter number loses its parentheses and is moved onto a new line.
			text = Regex.Replace(text, @"<CharStyle:ca>\((.+?)\)<CharStyle:>", "\r\n" + @"<CharStyle:ca>$1<CharStyle:>");
			PALog.Progress("ConvertText", "text 13", text);
			// An alternate verse number only loses its parentheses.
			text = Regex.Replace(text, @"<CharStyle:va>\((.+?)\)<CharStyle:>", @"<CharStyle:va>$1<CharStyle:>");
			PALog.Progress("ConvertText", "text 14", text);
			// The word joiner style is dropped but its single character is kept.
			text = Regex.Replace(text, @"<CharStyle:wordJoiner>([^<])<CharStyle:>", "$1");
			// The whole paragraph is removed together with its line end.
			text = Regex.Replace(text, @"<ParaStyle:enableColTopExtraSpace>.*?" + "\r\n", "");

			// Remove miscellaneous attributes
			PALog.Progress("ConvertText", "text 15", text);
			text = Regex.Replace(text, @"<CharStyle:vsp>.*?<CharStyle:>", "");

			PALog.Progress("ConvertText", "text 19", text);
			// v1 runs are now ordinary verse runs; the v1sp spacer runs are removed on the next
			// line.
			text = Regex.Replace(text, @"<CharStyle:v1>", "<CharStyle:v>");
			PALog.Progress("ConvertText", "text 20", text);
			text = Regex.Replace(text, @"<CharStyle:v1sp>.*?<CharStyle:>", "");

			// Replace pictures
			PALog.Progress("ConvertText", "text 21", text);
			// The four-digit "iNNNN|" prefix (with the book's id before the digits where the job appends
			// books' illustrations) and an optional word joiner before a figure are removed, leaving only the figure data.
			text = Regex.Replace(text, @"(?s)⁠?<CharStyle:fig>i(\w{3})?\d{4}\|(.*?<CharStyle:>)", @"<CharStyle:fig>$2");

			PALog.Progress("ConvertText", "text 22", text);
			// Convert Glossary
			text = ConvertGlossaryCallers(text);

			PALog.Progress("ConvertText", "text 23", text);
			// Special chap intro processing
			text = Regex.Replace(text, @"" + '\x08' + @"(<CharStyle:(qs|rq)>)", "\r\n$1");

			// Insert verse and chapter numbers removed from USFM 3
			PALog.Progress("ConvertText", "text 24", text);
			text = ReinsertVerseOne(text);
			PALog.Progress("ConvertText", "text 25", text);
			text = ReinsertChapterOne(text);

			// Insert footnotes
			PALog.Progress("ConvertText", "text 26", text);
			text = InsertNotes(text);

			// Insert tables
			PALog.Progress("ConvertText", "text 27", text);
			// A table block runs from its start tag to its end tag plus any spaces and the CR LF
			// after it; ConvertTable rewrites it into \tr rows.
			text = Regex.Replace(text, @"(?s)(<TableStart:.*?<TableEnd:> *" + "\r\n)", ConvertTable);
			text = Regex.Replace(text, @"<ParaStyle:table><TableStyle:[^>]+>", "");

			// Convert Paragraph styles
			PALog.Progress("ConvertText", "text 28", text);
			// Paragraph styles are turned into markers only after tables, since ConvertTable does
			// its own paragraph conversion inside a table.
			text = ConvertParaStyles(text);

			// Ensure Table of Contents is adequate
			PALog.Progress("ConvertText", "text 29", text);
			// The toc1 paragraph is split at tabs, and field n becomes the nth entry of toc. For
			// example, "\toc1 Genesis", tab, "Gen" gives "\toc1 Genesis" and "\toc2 Gen" lines.
			// The paragraph must hold no more than six fields; with no toc1 line nothing is added.
			var toc1 = Regex.Match(text, @"\\toc1 (.*?)" + "\r").Groups[1].Value.Split('\t');
			var toc = new[] { "toc1", "toc2", "toc3", "toca1", "toca2", "toca3" };
			var toc1extra = "";
			for (int ti = 0; ti < toc1.Length; ++ti)
				if (toc1[ti] != "")
					toc1extra += @"\" + toc[ti] + " " + toc1[ti].Replace("$", @"\$") + "\r\n";

			text = Regex.Replace(text, @"\\toc1 .*?" + "\r\n", "");
			text = Regex.Replace(text, @"(\\id .*" + "\n" + @"(\\usfm .*" + "\n)?" + @"(\\h .*" + "\n)?)", "${1}" + toc1extra);

			// Remove markers not supported in USFM (Usually markers to help layout)
			PALog.Progress("ConvertText", "text 29.5", text);
			// Must run after ConvertParaStyles, since it matches the converted marker text.
			var removeMarkers = new List<string> { "intro rule" };
			text = RemoveMarkers(text, removeMarkers);

			PALog.Progress("ConvertText", "text 30", text);
			// USFM 2 output needs the figure data rewritten before ConvertCharStyles turns the fig
			// runs into markers.
			if (!isUsfm3)
			{
				text = Regex.Replace(text, @"<CharStyle:fig>([^<]*)<CharStyle:>", ConvertUsfm2Figure);
				PALog.Progress("ConvertText", "text 30.5", text);
			}


			// Convert Character styles
			text = ConvertCharStyles(text);

			PALog.Progress("ConvertText", "text 31", text);
			// Nested style names like "a\+b" are written in USFM form as "\a+b".
			text = Regex.Replace(text, @"\\\+", "+");

			// Move footnote markers inside the footnote
			PALog.Progress("ConvertText", "text 32", text);
			// The \r, \mr and \sr runs that are not at a line start move to their own line and
			// lose their closing marker. The one character just before the marker is replaced by
			// the line break, so " \r (ref)\r*" becomes a new line "\r (ref)".
			text = Regex.Replace(text, "(?s)[^" + "\r\n" + @"]\\r (.*?)\\r\*", "\r\n" + @"\r $1");
			text = Regex.Replace(text, "(?s)[^" + "\r\n" + @"]\\mr (.*?)\\mr\*", "\r\n" + @"\mr $1");
			text = Regex.Replace(text, "(?s)[^" + "\r\n" + @"]\\sr (.*?)\\sr\*", "\r\n" + @"\sr $1");

			// Remove empty styles
			PALog.Progress("ConvertText", "text 33", text);
			text = Regex.Replace(text, @"<cNoBreak:1?>", "");

			PALog.Progress("ConvertText", "text 34", text);

			// Remove miscellaneous Control characters
			text = Regex.Replace(text, "\x0003", "");

			// Remove Tab characters
			PALog.Progress("ConvertText", "text 37", text);
			// Tabs go only after the toc1 fields have been split at them.
			text = Regex.Replace(text, "\t", "");

			PALog.Progress("ConvertText", "text 38", text);
			// Word joiners right next to cross-reference markers are removed.
			text = Regex.Replace(text, @"\\x\*" + '⁠', @"\x*");
			text = Regex.Replace(text, '⁠' + @"\\x ", @"\x ");
			// The xtSpace markers are removed, joining the cross-reference parts around them.
			text = Regex.Replace(text, @"\\xtSpace\s+?\\xt", "");
			text = Regex.Replace(text, @"\\xtSpace\s+?\\", @"\");
			// A \p paragraph holding only an empty hidden_nb pair becomes \nb.
			text = Regex.Replace(text, @"\\p \\hidden_nb  \\hidden_nb\*", @"\nb");


			PALog.Progress("ConvertText", "text 41", text);
			return text;
		}

		private static string ConvertGlossaryCallers(string text)
		{
			// Caller runs, including ones nested with another style, are deleted first.
			text = Regex.Replace(text, @"<CharStyle:(\w+\\?\+)?glossaryCaller(\\?\+\w+)?>.*?<CharStyle:>", "");
			PALog.Progress("ConvertGlossaryCallers", "text 1", text);
			// A word run followed directly by a hidden glossary run merges into one with a "|"
			// between them. For example,
			// "<CharStyle:w>grace<CharStyle:><CharStyle:hiddenGlossary>grace2<CharStyle:>" ends as
			// "\w grace|grace2\w*".
			text = Regex.Replace(text, @"<CharStyle:><CharStyle:hiddenGlossary>", "|");
			PALog.Progress("ConvertGlossaryCallers", "text 2", text);

			// Convert Word markers
			text = Regex.Replace(text, @"<CharStyle:w>(.*?)<CharStyle:>", @"\w $1\w*");

			PALog.Progress("ConvertGlossaryCallers", "text 3", text);
			return text;
		}

		private static string ConvertHiddenTextToAttributes(string text, string marker)
		{
			// The attribute's hidden text starts with its two keys (numbered in the documents, still
			// placeholders in the notes file).
			const string hiddenAttribs = "HiddenAttribute";
			// Only an attribute whose type field names the same marker is merged. For example,
			// with marker w, "<CharStyle:w>word<CharStyle:>" followed by the hidden
			// "1:2:Attribute:w:lemma" text becomes "<CharStyle:w>word|lemma<CharStyle:>".
			text = Regex.Replace(text,
				string.Format(
					@"(<CharStyle:{0}>[^<]*)<CharStyle:><cConditionalText:{1}>\w+:\w+:Attribute:{0}:([^<]*)<cConditionalText:>",
					marker, hiddenAttribs), @"$1|$2<CharStyle:>");
			return text;
		}

		private static string ConvertMilestones(string text)
		{
			const string hiddenMilestone = "HiddenMilestone";
			// Each hidden milestone text is replaced in place by the markers
			// ConvertSingleMilestone builds.
			text = Regex.Replace(text,
				string.Format(@"<cConditionalText:{0}>([^<]*)<cConditionalText:>", hiddenMilestone),
				ConvertSingleMilestone);
			return text;
		}

		private static string ConvertSingleMilestone(Match m)
		{
			// The hidden text may hold several "Milestone:" chunks in a row, and each gives one
			// self-closing marker.
			var milestones = m.Groups[1].Value.Split(new[] { "Milestone:" }, StringSplitOptions.RemoveEmptyEntries);
			var t = "";
			foreach (var mile in milestones)
			{
				// The name runs to the first colon and the rest is the value, so "ts:x" gives "\ts
				// x\*"; a chunk without a colon throws.
				var i = mile.IndexOf(':');
				var start = mile.Substring(0, i);
				var value = mile.Substring(i + 1);
				t += string.Format(@"\{0} {1}\*", start, value);
			}
			return t;
		}

		private string ConvertNote(string id, string body)
		{
			// The marker is the id minus its last four characters, so an id such as "f0012" gives
			// "\f"; ids shorter than four characters throw.
			string marker = @"\" + id.Substring(0, id.Length - 4);
			// Escaped angle brackets in the note text are restored before the tag rules below read
			// it.
			body = Regex.Replace(body, @"\\<", "<");
			body = Regex.Replace(body, @"\\>", ">");
			PALog.Progress("ConvertNote", "body 1", body);
			// Remove Hidden Text
			body = ConvertHiddenTextToAttributes(body, "xt");


			PALog.Progress("ConvertNote", "body 1.5", body);

			// Replace/Remove Callers
			if (body.StartsWith("<CharStyle:callee>", StringComparison.Ordinal) ||
				body.StartsWith("<CharStyle:footnoteCallee>", StringComparison.Ordinal) ||
				body.StartsWith("<CharStyle:crossReferenceCallee>", StringComparison.Ordinal))
			{
				// A note that starts with a callee run gets the "+" automatic caller in place of
				// the callee and its space; any other note gets "-", no caller.
				body = Regex.Replace(body, "<CharStyle:callee>(.*)<CharStyle:><CharStyle:calleeSpace>.*?<CharStyle:>",
					"+ ");
				body = Regex.Replace(body,
					"<CharStyle:footnoteCallee>(.*)<CharStyle:><CharStyle:footnoteCalleeSpace>.*?<CharStyle:>", "+ ");
				body = Regex.Replace(body,
					"<CharStyle:crossReferenceCallee>(.*)<CharStyle:><CharStyle:crossReferenceCalleeSpace>.*?<CharStyle:>",
					"+ ");
			}
			else
			{
				body = "- " + body;
			}

			// Remove following space from Character styles

			PALog.Progress("ConvertNote", "body 2", body);
			// A space style holding a single space after each cross-reference marker becomes a
			// plain space.
			foreach (var s in TaggedTextUtilities.XT_MARKERS)
				body = Regex.Replace(body, "<CharStyle:" + s + @"Space> <CharStyle:>", " ");
			// Removes empty xt runs.
			body = Regex.Replace(body, "<CharStyle:xt><CharStyle:>", "");

			PALog.Progress("ConvertNote", "body 3", body);
			// Convert Glossary
			body = ConvertGlossaryCallers(body);
			body = Regex.Replace(body, @"<ParaStyle:fp>", @"\fp ");

			// Convert Character styles
			body = ConvertCharStyles(body);

			// Add missing spaces to xt
			PALog.Progress("ConvertNote", "body 4", body);
			// Neighbouring runs of the same marker are merged, so "\xt A\xt* \xt B" becomes "\xt A
			// B".
			foreach (var s in TaggedTextUtilities.XT_MARKERS)
				body = Regex.Replace(body, string.Format(@"\\{0}\*( ?)\\{1} ", s, s), @"$1");

			// Remove empty/unnecessary markers (Must be before any markers are converted), but not
			// a closing marker after an attribute, which needs it
			PALog.Progress("ConvertNote", "body 5", body);
			// A closing marker followed, with at most one space between, by another marker is
			// dropped, so "\fq a\fq* \ft b" becomes "\fq a \ft b". The look-behind skips closings
			// after "|" attribute text.
			body = Regex.Replace(body, @"(?<!\|[^\\]*)\\\S+\*( ?)\\", @"$1\");
			PALog.Progress("ConvertNote", "body 6", body);
			// A closing marker at the very end is dropped, because the return line adds the note's
			// own closing marker.
			body = Regex.Replace(body, @"(?<!\|[^\\]*)\\\S+\*\s*$", "");
			PALog.Progress("ConvertNote", "body 8", body);
			body = Regex.Replace(body, @"\\noteEndSpace\s*\*?", "");
			PALog.Progress("ConvertNote", "body 9", body);
			body = Regex.Replace(body, @"\\footnoteReferenceSpace", "");

			PALog.Progress("ConvertNote", "body 10", body);
			// handle xo
			body = body.Replace(@"\hiddenXo", @"\xo");

			// adjust references
			PALog.Progress("ConvertNote", "body 11", body);
			// References are remapped only when a number table has more than 150 entries.
			if (verseNumbers.Length > 150 || chapterNumbers.Length > 150)
			{
				// Group 1 runs through the last \fr or \xo on the line, group 3 is the reference
				// text up to the next backslash, and group 4 is the rest.
				body = Regex.Replace(body, @"(.*\\(fr|xo))([^\\]*)(.*)", ConvertNoteReference);
			}
			PALog.Progress("ConvertNote", "body 12", body);
			// Wraps the body in the note marker, for example "\f + ...\f*".
			return marker + " " + body + marker + "*";
		}

		private string ConvertNoteReference(Match m)
		{
			var rhSep = runningHeaderChapterVerseSeparator;
			// A reference without the separator is treated as a verse number alone.
			if (!m.Groups[3].Value.Contains(rhSep))
			{
				if (verseNumbers.Length > 150)
				{
					// divide
					var verseRef = m.Groups[3].Value;
					// Runs from the highest index down, so a larger number's text is replaced
					// before any shorter text it contains.
					for (int v = verseNumbers.Length - 1; v >= 0; --v)
					{
						// Empty lines are skipped, because String.Replace throws on an empty
						// search string.
						if (verseNumbers[v].Length > 0)
							verseRef = verseRef.Replace(verseNumbers[v], v.ToString(CultureInfo.InvariantCulture));
					}
					return m.Groups[1] + verseRef + m.Groups[4];
				}
				// With a short verse table, a verse-only reference is returned unchanged.
				return m.Groups[0].Value;
			}

			// Splits only at the first separator; the chapter and the verse are each mapped with
			// their own table when it has more than 150 entries.
			var parts = m.Groups[3].Value.Split(new[] { rhSep }, 2, StringSplitOptions.None);
			var chapter = parts[0];
			var verse = parts[1];

			// divide chapter
			if (chapterNumbers.Length > 150)
			{
				for (int c = chapterNumbers.Length - 1; c >= 0; --c)
				{
					if (chapterNumbers[c].Length > 0)
						chapter = chapter.Replace(chapterNumbers[c], c.ToString(CultureInfo.InvariantCulture));
				}
			}

			// divide verse
			if (verseNumbers.Length > 150)
			{
				for (int v = verseNumbers.Length - 1; v >= 0; --v)
				{
					if (verseNumbers[v].Length > 0)
						verse = verse.Replace(verseNumbers[v], v.ToString(CultureInfo.InvariantCulture));
				}
			}
			return m.Groups[1].Value + chapter + rhSep + verse + m.Groups[4].Value;
		}

		private void ExtractNotes(string text)
		{
			// A fresh dictionary for each book, so notes from another book are never reused.
			notesDict = new Dictionary<string, string>();
			// Lines are split at carriage returns, and Trim removes the line feed that is left.
			foreach (var note in text.Split('\r'))
			{
				var n = note.Trim();
				if (string.IsNullOrWhiteSpace(n))
					continue;
				// Each line must be "id|body"; a line without "|" throws, and a repeated id keeps
				// the later note.
				var pts = n.Split(new[] { '|' }, 2);
				notesDict[pts[0]] = ConvertNote(pts[0], pts[1]);
			}
		}

		/// ------------------------------------------------------------------------------------
		private static string AdjustBody(string body)
		{
			// operations on entire body
			// remove cnum
			body = Regex.Replace(body, @"\\cnum( |\*|EndSpace(1|2|3|) |EndSpace(1|2|3|)\*)", "");
			PALog.Progress("AdjustBody", "body 1", body);
			// Removes verse spacer pairs that hold a single character.
			body = Regex.Replace(body, @"\\vsp .\\vsp\*", "");
			PALog.Progress("AdjustBody", "body 2", body);
			// The hidden chapter runs are dropped once their numbers have been copied into the
			// chapter and verse runs.
			body = Regex.Replace(body, @"\\hiddenChapter[^\\]+\\hiddenChapter\*", "");
			PALog.Progress("AdjustBody", "body 3", body);
			// Closing verse markers become a space, so "\v 5\v*text" reads "\v 5 text".
			body = Regex.Replace(body, @"" + @"\\v\*", " ");
			PALog.Progress("AdjustBody", "body 4", body);
			// Must follow the cnum removal above. For example, "\c1p 3 In" becomes a "\c 3" line
			// followed by "\p In".
			body = AdjustBody_ReverseDropCap(body);

			// For DBL, move empty x paragraph(s) up to the beginning of the chapter
			PALog.Progress("AdjustBody", "body 5", body);
			// A run of section-type lines directly before a \c line is placed after it. For
			// example, "\s Title" then "\c 2" becomes "\c 2" then "\s Title".
			body = Regex.Replace(body, @"((?:\\(?:ef|ex|esb|ms[1-9]?|mr|s[1-9rp]?|r|d|cl|cd) .*?" + '\n' + @")+)(\\c .*" + '\n' + ")", "$2$1");

			// Move protoverse above the chapter number in INDML output
			PALog.Progress("AdjustBody", "body 6", body);
			// Splitting at "\c " makes each piece start with its chapter number; an
			// alternate-chapter pair later in the piece is moved right after that number.
			var chaps = body.Split(new[] { @"\c " }, StringSplitOptions.None);
			for (int i = 0; i < chaps.Length; i++)
				chaps[i] = Regex.Replace(chaps[i], @"(?s)^(\d+)(.*)(\\ca .*\\ca\*)(.*)$", "$1 $3$2$4");
			body = String.Join(@"\c ", chaps);
			PALog.Progress("AdjustBody", "body 6.5", body);
			// Each \v marker other than \va that follows whitespace starts a new line.
			body = Regex.Replace(body, @"\s+(?!\\va)\\v", "\r\n" + @"\v");

			// Verse 1
			// Handle FCIV
			PALog.Progress("AdjustBody", "body 7", body);
			// These two rules drop a trailing v from poetry and list markers, so "\q2v" becomes
			// "\q2" and "\li1v" becomes "\li1".
			body = Regex.Replace(body, @"(\\q\d*)v", "$1");
			PALog.Progress("AdjustBody", "body 8", body);
			body = Regex.Replace(body, @"(\\lim?\d+)v", "$1");

			// Handle Canonical Reference Numbering (CRN)
			PALog.Progress("AdjustBody", "body 9", body);
			// The capture keeps each \c or \cl line as a delimiter at an odd index. Canonical
			// numbering is used only when the pieces alternate \c line, text, \cl line, text,
			// which gives a count of 1 mod 4.
			var clBits = Regex.Split(body, @"(\\c[l]?\b[^\r]*" + "\r" + "\n)");
			var useCL = clBits.Length % 4 == 1;
			for (var i = 1; useCL && i < clBits.Length; i += 2)
			{
				if (i % 4 == 1)
					useCL = clBits[i].StartsWith(@"\c", StringComparison.Ordinal) && !clBits[i].StartsWith(@"\cl", StringComparison.Ordinal);
				else if (i % 4 == 3)
					useCL = clBits[i].StartsWith(@"\cl", StringComparison.Ordinal);
			}
			if (useCL)
			{
				for (int i = 2; i < clBits.Length; i += 4)
				{
					// When the \c line holds a hidden number, the text after it replaces the
					// following \cl line, and the \c line keeps only the hidden number.
					var p = clBits[i - 1].IndexOf(@"\hiddenNumber*", StringComparison.Ordinal);
					if (p >= 0)
					{
						p += @"\hiddenNumber*".Length;
						clBits[i + 1] = @"\cl " + clBits[i - 1].Substring(p);
						clBits[i - 1] = clBits[i - 1].Substring(0, p) + "\r\n";
					}
				}
				body = string.Join("", clBits);
			}
			// "\c \hiddenNumber 2\hiddenNumber*" becomes "\c 2 ".
			body = Regex.Replace(body, @"(\\c )\\hiddenNumber (\d+)\\hiddenNumber\*", "$1$2 ");

			// Remove any other extra text after chapter
			PALog.Progress("AdjustBody", "body 10", body);
			// Drops the text after the chapter number but keeps a note, cross reference or \ca on
			// the line, so "\c 2 extra" becomes "\c 2 ".
			body = Regex.Replace(body, @"(\\c \d+) .*?(\s*(?:\\(?:f|x|ca) .*)?" + "\r" + "\n)", "$1 $2");
			PALog.Progress("AdjustBody", "body 11", body);
			// Drops words before the chapter number, such as a heading word left in front of "2".
			body = Regex.Replace(body, @"(\\c ).* (\d+\s*(?:\\(?:f|x|ca) .*)?" + "\r" + "\n)", "$1 $2");


			// Remove footnote markers outside the footnote
			PALog.Progress("AdjustBody", "body 12", body);
			// Closing \r and \sr markers left outside the notes are removed; ConvertText already
			// moved the openings onto their own lines.
			body = Regex.Replace(body, @"\\r\*", "");
			PALog.Progress("AdjustBody", "body 13", body);
			body = Regex.Replace(body, @"\\sr\*", "");
			PALog.Progress("AdjustBody", "body 14", body);

			return body;
		}

		/// <summary>
		/// Splits the c1 drop-cap prefix made in ConvertText into a \c line holding the number and
		/// the paragraph marker that follows.
		/// </summary>
		protected static string AdjustBody_ReverseDropCap(string body)
		{
			// move dropcap tag inside verse in USFM2
			return Regex.Replace(body, @"\\c[\di]+([^\\]+) (\d+) ", "\\c $2\r\n\\$1 ");
		}

		private static string FinalCleanup(string text)
		{
			// Removes word joiners after verse numbers and after whitespace, removes the
			// whitespace between adjacent notes, and puts a space between a verse number and a
			// note that follows it.
			text = Regex.Replace(text, @"(\\v \d+? )" + '⁠', "$1");
			text = Regex.Replace(text, @"(\\[xf] .*?\\[xf]\*)\s(\\[xf] .*?\\[xf]\*)", "$1$2");
			text = Regex.Replace(text, @"(\s)" + '⁠', "$1");
			text = Regex.Replace(text, @"(\\v \d+?)(\\[xf] .*?\\[xf]\*)", "$1 $2");
			// A verse that starts straight after a note's closing marker is moved to a new line.
			text = Regex.Replace(text, @"(\\[xf]\*)(\\v \d+?)", "$1" + "\r\n" + "$2");
			return text;
		}

		#endregion

		private static void CheckConversion(string text)
		{
			// Finds leftover tag-like text; the character ranges allow any printable ASCII inside
			// the tag except ">" and characters above "z". Text escaped as "\<" earlier survives
			// the tag removal and is unescaped before this check, which is why real data can be
			// reported.
			var failures = Regex.Matches(text, "<[a-zA-Z]+:[ -=?-z]*>").Cast<Match>().Select(fail => fail.Value).ToList();
			foreach (var fail in failures)
				PALog.Warning(String.Format(Localizer.Str("Possible conversion problem: \"{0}\". If this looks like your data, don't worry about it. If this looks like computer codes, report a problem."), fail));
		}

		/// ------------------------------------------------------------------------------------
		private void CreateUSFMForBook(string bodyFile, string exportDir, Dictionary<string, NameValueCollection> allPreferences)
		{
			// Maps lower-case peripheral names to USFM book ids; names sharing an id are appended
			// into one output file.
			var periphIds = new Dictionary<string, string>{
				{"pub", @"FRT"},
				{"toc", @"FRT"},
				{"pref", @"FRT"},
				{"intro", @"FRT"},
				{"cnc", @"CNC"},
				{"idx", @"BAK"},
				{"ndx", @"NDX"},
				{"chron", @"BAK"},
				{"wm", @"BAK"},
				{"maps", @"BAK"},
				{"cov", @"OTH"},
				{"spine", @"OTH"}
			};

			// an alternative id used for protochap xx ids
			var match = Regex.Match(bodyFile, @"[a-zA-Z0-9]+_([a-zA-Z0-9]+?)\d+periph\s(.+?)_out");
			// File has _nn in name
			var altId = "";
			string id;
			string bookNum;
			// A name with a number and "periph" before "_out" is a peripheral merged into its
			// book; its id is the captured text and bookNum its first two characters.
			if (match.Success)
			{
				id = match.Groups[1].Value;
				bookNum = id.Substring(0, 2);
			}
			else
			{
				// file does not have _nn in path
				id = bodyFile.Substring(bodyFile.Length - 14);
				// Otherwise the last 14 characters of the path are cut down to the text between
				// the first and the last underscore; if there are fewer than two underscores, all
				// 14 characters stay.
				id = Regex.Replace(id, @".*?_([a-zA-Z0-9_]+)_.*", "$1");

				bookNum = id.Substring(0, 2);
				if (!periphIds.TryGetValue(id.ToLowerInvariant(), out altId))
					altId = "";
			}
			// The preferences must hold an entry keyed by the full id. The notes file is named
			// from that id before a prefix of "A0" or above, in ordinal order, is stripped for
			// non-peripheral books; digit prefixes such as "41" sort below "A0" and stay.
			vrs = allPreferences[id];
			// The notes are in the file the document was made with, named after the document.
			var notesFile = Path.Combine(Path.GetDirectoryName(bodyFile), id + "_notes.txt");
			// If this is an actual book modify the ID as requested
			if (altId == "" && String.Compare(bookNum, "A0", StringComparison.Ordinal) >= 0)
				id = id.Substring(2);

			PALog.Progress("CreateUSFMForBook", "id", id);
			PALog.Progress("CreateUSFMForBook", "bookNum", bookNum);
			PALog.Progress("CreateUSFMForBook", "altId 1", altId);

			// read book file
			string body;
			try
			{
				// Export files are read as UTF-16, and backspace characters are removed from each
				// file before conversion.
				body = File.ReadAllText(bodyFile, Encoding.Unicode);
				body = body.Replace(new string('\x08', 1), "");
			}
			catch
			{
				PALog.Error(string.Format(Localizer.Str("Could not open {0}."), bodyFile));
				return;
			}

			// Three leading digits are removed before the peripheral lookup, so "123cov" maps
			// through "cov"; this result replaces the altId found earlier.
			var id2 = Regex.Replace(id, @"[0-9][0-9][0-9]([a-zA-Z]+)", "$1");
			if (!periphIds.TryGetValue(id2.ToLowerInvariant(), out altId))
				altId = "";
			PALog.Progress("CreateUSFMForBook", "altId 2", altId);

			PALog.Progress("CreateUSFMForBook", "body 1", body);
			// read intro file
			var introFile = bodyFile.Substring(0, bodyFile.Length - 7) + "intro_out.txt";
			// The intro path replaces the last seven characters, "out.txt", so "X_out.txt" pairs
			// with "X_intro_out.txt".
			string intro;
			try
			{
				// A missing intro file gives an empty intro without an error.
				intro = File.Exists(introFile) ? File.ReadAllText(introFile, Encoding.Unicode) : "";
				intro = intro.Replace(new string('\x08', 1), "");
			}
			catch
			{
				// A failed read is tolerated for peripherals, merged files and book numbers above
				// "93"; otherwise the book is skipped.
				if (altId != "" || match.Success || String.Compare(bookNum, "93", StringComparison.Ordinal) > 0)
				{
					intro = "";
				}
				else
				{
					PALog.Error(string.Format(Localizer.Str("Could not open {0}."), introFile));
					return;
				}
			}
            // The USFM version is taken only from the intro's usfm paragraph, so a book without an
            // intro is converted as USFM 2.
            bool isUsfm3 = intro.Contains(@"<ParaStyle:usfm>3");

            PALog.Progress("CreateUSFMForBook", "intro 1", intro);
			// read notes file
			string notes;
			try
			{
				// A missing or unreadable notes file gives no notes.
				notes = File.Exists(notesFile) ? File.ReadAllText(notesFile, Encoding.Unicode) : "";
				notes = notes.Replace(new string('\x08', 1), "");
			}
			catch
			{
				notes = "";
			}
			PALog.Progress("CreateUSFMForBook", "notes 1", notes);

			// remove protects from control characters
			body = Regex.Replace(body, @"\\_", "_");
			PALog.Progress("CreateUSFMForBook", "body 2", body);
			intro = Regex.Replace(intro, @"\\_", "_");
			PALog.Progress("CreateUSFMForBook", "intro 2", intro);
			notes = Regex.Replace(notes, @"\\_", "_");
			PALog.Progress("CreateUSFMForBook", "notes 2", notes);

			// remove hyphenations
			body = PAHyphenate.RemoveHyphenation(body, '\x00AD');
			PALog.Progress("CreateUSFMForBook", "body 3", body);
			if (!string.IsNullOrEmpty(intro))
				intro = PAHyphenate.RemoveHyphenation(intro, '\x00AD');
			PALog.Progress("CreateUSFMForBook", "intro 3", intro);
			if (!string.IsNullOrEmpty(notes))
			{
				notes = PAHyphenate.RemoveHyphenation(notes, '\x00AD');
				PALog.Progress("CreateUSFMForBook", "notes 3", notes);
				// Remove Paragraph attributes
				notes = Regex.Replace(notes, @"<p[A-Z]\w*?:[^>]*>", "");
				PALog.Progress("CreateUSFMForBook", "notes 4", notes);
				// Conditional-text tags are renamed for a moment so the removal of character
				// attributes skips them; ConvertNote still needs them to merge hidden attributes.
				notes = notes.Replace("cConditionalText", "ConditionalText");
				notes = Regex.Replace(notes, @"<c[A-Z]\w*?:[^>]*>", "");
				notes = notes.Replace("ConditionalText", "cConditionalText");
				PALog.Progress("CreateUSFMForBook", "notes 5", notes);
			}

			// Must come before the body conversion, whose InsertNotes reads the dictionary filled
			// here.
			ExtractNotes(notes);

			// ignore contents after intro rule
			intro = Regex.Replace(intro, "(?s)" + @"<ParaStyle:intro rule>.*", "");
			PALog.Progress("CreateUSFMForBook", "intro 4", intro);
			// remove tracking attributes
			intro = Regex.Replace(intro, @"<cTracking:.*?>", "");
			PALog.Progress("CreateUSFMForBook", "intro 5", intro);
			body = Regex.Replace(body, @"<cTracking:.*?>", "");
			PALog.Progress("CreateUSFMForBook", "body 4", body);

			// convert intro
			intro = ConvertText(intro, isUsfm3);
			PALog.Progress("CreateUSFMForBook", "intro 6", intro);

			// convert body
			body = ConvertText(body, isUsfm3);
			PALog.Progress("CreateUSFMForBook", "body 5", body);

			// adjust body
			body = AdjustBody(body);
			PALog.Progress("CreateUSFMForBook", "body 6", body);

			PALog.Progress("CreateUSFMForBook", "body 7", body);

			PALog.Progress("CreateUSFMForBook", "intro 7", intro);
			// The intro is converted like the body but skips AdjustBody.
			var text = intro + body;

			// remove unknown markers (future doc processing changes)
			PALog.Progress("CreateUSFMForBook", "text 1", text);
			// Removes any tag still left unless it is escaped with a backslash.
			text = Regex.Replace(text, @"(?<!\\)<\w+:[^>]*>", "");

			PALog.Progress("CreateUSFMForBook", "text 2", text);
			text = Regex.Replace(text, @"\\hidden_nb\s+\\hidden_nb\*", "");

			PALog.Progress("CreateUSFMForBook", "text 3", text);
			// Escaped angle brackets are restored only after the tag removal above, so they
			// survive as text.
			text = Regex.Replace(text, @"\\<", "<");
			PALog.Progress("CreateUSFMForBook", "text 4", text);
			text = Regex.Replace(text, @"\\>", ">");

			PALog.Progress("CreateUSFMForBook", "text 5", text);
			text = FinalCleanup(text);

			// Handle Undo Changes
			PALog.Progress("CreateUSFMForBook", "text 6", text);
			// The book's preference pairs are passed as a dictionary for the undo-changes mapping.
			text = ChangesTables.MapText(text, "UndoChanges", vrs.AllKeys.ToDictionary(key => key, key => vrs[key]), "Text");

			// Remove Nonbreaking space and NarrowSpace
			PALog.Progress("CreateUSFMForBook", "text 7", text);
			// Non-breaking and thin spaces become plain spaces before the space runs are
			// collapsed.
			text = Regex.Replace(text, "\x00A0", " ");
			PALog.Progress("ConvertText", "text 39", text);
			text = Regex.Replace(text, "\x2009", " ");
			PALog.Progress("ConvertText", "text 40", text);
			// Runs of three or more spaces become two first.
			text = Regex.Replace(text, "   +", "  ");
			// Two spaces become one unless they directly follow a marker name of one to six
			// characters, which keeps a double space after "\c" from the chapter cleanup.
			text = Regex.Replace(text, @"(?<!\\[^\s*])(?<!\\\S[^\s*])(?<!\\\S\S[^\s*])(?<!\\\S\S\S[^\s*])(?<!\\\S\S\S\S[^\s*])(?<!\\\S\S\S\S\S[^\s*])  ", " ");

			// write book file
			PALog.Progress("CreateUSFMForBook", "text 8", text);
			// Logs a warning for each possible leftover tag; the file is still written.
			CheckConversion(text);

			string outFile;
			// Merged peripheral parts are appended to their book's file and skip the writing
			// below.
			if (match.Success)
			{
				CreateMergePeriph(id, exportDir, text);
				return;
			}
			// Peripheral texts sharing an altId go into one file named after it.
			if (altId != "")
			{
				outFile = Path.Combine(exportDir, altId + EXTENSION);
				PALog.Progress("CreateUSFMForBook", "outFile 1", outFile);
				try
				{
					// Later parts append to the file, with their \id line replaced by a line
					// naming this id, so the file keeps its first \id.
					if (File.Exists(outFile))
					{
						text = Regex.Replace(text, @"(\\id .*?" + "\n" + ")", @"\ " + id + "\r\n");
						PALog.Progress("CreateUSFMForBook", "text 8", text);
						File.AppendAllText(outFile, text, Encoding.Unicode);
					}
					else
					{
						// The first part puts the altId in front of the \id text and adds a line
						// made of a backslash and the id.
						text = Regex.Replace(text, @"(\\id )(.*?\n)", "$1" + altId + @" $2" + @"\" + id + "\r\n");
						PALog.Progress("CreateUSFMForBook", "text 9", text);
						File.WriteAllText(outFile, text, Encoding.Unicode);
					}

				}
				catch (Exception)
				{
					PALog.Error(string.Format(Localizer.Str("Could not write to {0}."), outFile));
				}
			}
			else
			{
				// A book file overwrites any file of the same name.
				outFile = Path.Combine(exportDir, id + EXTENSION);
				PALog.Progress("CreateUSFMForBook", "outFile 2", outFile);
				try
				{
					File.WriteAllText(outFile, text, Encoding.Unicode);
				}
				catch (Exception)
				{
					PALog.Error(string.Format(Localizer.Str("Could not write to {0}."), outFile));
				}
			}
		}

		private static void CreateMergePeriph(string id, string exportDir, string text)
		{
			// append file
			string outFile;
			outFile = Path.Combine(exportDir, id + EXTENSION);
			PALog.Progress("CreateMergePeriph", "outFile", outFile);
			// append body to existing book
			try
			{
				if (File.Exists(outFile))
				{
					text = Regex.Replace(text, @"\\id.*?" + "\n", "");
					text = Regex.Replace(text, @"\\usfm.*?" + "\n", "");
					PALog.Progress("CreateMergePeriph", "text 1", text);
					File.AppendAllText(outFile, text, Encoding.Unicode);
				}
				else
				{
					File.WriteAllText(outFile, text, Encoding.Unicode);
				}
			}
			catch
			{
				PALog.Error(string.Format(Localizer.Str("Could not write to {0}."), outFile));
			}
		}

		public void CreateUSFM(Dictionary<string, NameValueCollection> allPreferences, ScrText scrText)
		{
			// The first preference set supplies the job-wide settings read here.
			vrs = allPreferences.First().Value;
			// Directories
			string jobFolder;
			string exportDir;
			string importDir;
			// A job flagged "True" uses its own Export and Import folders; otherwise the project's
			// InDesign folders are used.
			if (vrs["ppPA3Job"] == "True")
			{
				jobFolder = vrs["ppJobFolder"];
				exportDir = Path.Combine(jobFolder, "Export");
				importDir = Path.Combine(jobFolder, "Import");
			}
			else
			{
				exportDir = scrText.Directory + @"\InDesign\Export";
				importDir = scrText.Directory + @"\InDesign\Import";
			}


			if (!Directory.Exists(exportDir))
				Directory.CreateDirectory(exportDir);
			// Old output is deleted, so peripheral appends in this run start from new files.
			foreach (var f in Directory.GetFiles(exportDir, @"*" + EXTENSION))
				File.Delete(f);

			// Empty tables turn off the reference remapping when the temp files are absent.
			verseNumbers = new string[0];
			chapterNumbers = new string[0];
			var path = Path.Combine(Path.GetTempPath(), "VerseNumbers.txt");
			if (File.Exists(path))
				verseNumbers = File.ReadAllLines(path);

			path = Path.Combine(Path.GetTempPath(), "ChapterNumbers.txt");
			if (File.Exists(path))
				chapterNumbers = File.ReadAllLines(path);

			runningHeaderChapterVerseSeparator = vrs["ppRunningHeaderChapterVerseSeparator"];

			var fileNames = new List<string>();
			// Intro files are left out because each book loads its own intro; notes files do not
			// match the pattern.
			foreach (var f in Directory.GetFiles(importDir, @"*_out.txt"))
			{
				if (!f.EndsWith(@"_intro_out.txt", StringComparison.Ordinal))
					fileNames.Add(f);
			}

			// Sorting fixes the order in which appended parts land in the shared output files.
			fileNames.Sort();
			foreach (var fName in fileNames)
			{
				// The file is in a job's Import folder (its project and job taken apart at the system's
				// separator; the VB program's jobs stand in the project's InDesign folder) and its name
				// holds an underscore; otherwise the Substring call throws.
				PALog.Progress("CreateUSFM", "fName", fName);
				var pieces = new PathPieces(fName, true);
				var b = pieces.Name.IndexOf("_", StringComparison.Ordinal);
				// The five characters after the first underscore of the name are recorded as the
				// short book name, so file names are expected to keep that layout.
				var shortBook = pieces.Name.Substring(b + 1, 5);
				ActiveCacheUtilities.RecordActiveNames(pieces.ProjectDirectory, pieces.JobName, shortBook);
				// Each book reads vrs and the number tables and rebuilds notesDict, so books must
				// be converted one at a time.
				CreateUSFMForBook(fName, exportDir, allPreferences);
			}
		}
	}
}
