/*
 * Turns one selected book's USFM text, taken from the settings dictionary, into InDesign
 * tagged-text import files. GenerateDocumentImportFiles prepares hyphenation, number tables, the
 * stylesheet and the page geometry, splits the book into parts with PrepareToConvertBooks, and
 * hands each part to ConvertMarkers. ConvertMarkers is a long, ordered chain of regex passes over
 * notes, figures, glossary words, chapter and verse numbers, tables, paragraph and character
 * styles, and spacing. The shared inDesignStylesheet gains styles and used flags during those
 * passes and is serialized only near the end, so any pass that adds a style must run before then.
 * Note text builds up in NotesText and goes to separate files; for diglots, the secondary
 * project's files are copied with _Diglot style names.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;

using NetLoc;

using Newtonsoft.Json;
using Paratext.Data;

using PtxUtils;
using PtxUtils.Progress;

using PublishingAssistant.Utilities;

using SIL.Scripture;

namespace PublishingAssistant
{
	/// <summary>
	/// One instance converts the book selected in vrs. Its fields carry state from step to step, so
	/// ConvertMarkers and its helpers expect CreateInDesignStylesheet and SetupDocumentProperties
	/// to have run first, as GenerateDocumentImportFiles and ConvertPeriphBook arrange.
	/// </summary>
	public class CreateInDesignTaggedText
	{
		/// <summary>
		/// Gets one line per note, in the form "key|caller markup and text", with angle brackets
		/// escaped. ConvertMarkers resets it to empty, and at the end of ConvertMarkers it is
		/// written to the _notes, _fnotes and _xrefs files.
		/// </summary>
		private string NotesText { get; set; }
		private readonly ScrText scrText;
		/// <summary>
		/// These hold lines read from temp files and are indexed by number. When a table has more
		/// than 150 entries, each run of digits in a verse or chapter number is replaced by the
		/// entry at that index; with fewer entries, numbers are left as they are. chapterTitles is
		/// used when the title index is within its length.
		/// </summary>
		protected string[] verseNumbers;
		protected string[] chapterNumbers;
		protected string[] chapterTitles;
		private readonly ScrStylesheet scrStylesheet;
		/// <summary>
		/// Created in GenerateDocumentImportFiles. GetUSFMText and ConvertSBNotes use it to
		/// hyphenate body and note text before markup conversion.
		/// </summary>
		private PAHyphenate paHyphenate;
		/// <summary>
		/// Set by ValidateDiglot. DiglotJobFolder reads it, so that property only works after
		/// validation has succeeded.
		/// </summary>
		private ScrText scrDiglot;
		// The secondary job is in its project's jobs folder of the same name as this job's (PA7, or InDesign for an older version's job)
		private string DiglotJobFolder => Path.Combine(scrDiglot.Directory, Path.GetFileName(Path.GetDirectoryName(vrs["ppJobFolder"])), vrs["ppDiglotSecondaryProjectJob"]);
		/// <summary>
		/// Counter behind note keys such as "f0001" (marker plus four digits). ConvertMarkers
		/// resets it to 1 for each part. In study Bible jobs, GetSBNoteInfo overwrites it through
		/// its out parameter.
		/// </summary>
		private int noteIdNumber;
		/// <summary>
		/// Filled by ReplaceUnconvertedMarker during CheckForUnconvertedMarkers. ConvertMarkers
		/// counts the duplicates in it for a single warning.
		/// </summary>
		private List<string> unconvertedMarkers;
		private PrimaryInDesignStylesheet inDesignStylesheet;
		/// <summary>
		/// Built lazily by ConvertCharacterStyleMarkers from the Paratext stylesheet, and only when
		/// cmsBegin is null. GenerateDocumentImportFiles nulls cmsBegin so that all three are
		/// rebuilt together on the next run.
		/// </summary>
		private Regex cmsBegin;
		private Regex cmsFinal;
		private Regex cmsEnd;
		/// <summary>
		/// Caller sequences, split on whitespace from the settings. GetCaller cycles through them
		/// using the matching index fields.
		/// </summary>
		protected string[] fNoteCallerSequence;
		private string[] efNoteCallerSequence;
		protected string[] xRefCallerSequence;
		/// <summary>
		/// When true, cross references draw from the footnote sequence and advance
		/// fNoteCallerIndex, so footnotes and cross references share one running series of callers.
		/// </summary>
		private bool xRefUseFootnoteSequence;
		private readonly JobTypes jobType;
		/// <summary>
		/// These positions in the caller sequences are reset to 0 at the start of ConvertMarkers
		/// (footnote and cross reference) and at each chapter when that note type's numbering is
		/// "Chapter".
		/// </summary>
		private int fNoteCallerIndex;
		private int efNoteCallerIndex;
		private int xRefCallerIndex;
		/// <summary>
		/// Paragraph markers already warned about in ConvertParagraphMarker. HashSet.Add returns
		/// false for a repeat, so each marker is warned about only once per instance.
		/// </summary>
		private readonly HashSet<string> registrationProblems = new HashSet<string>();
		/// <summary>
		/// A private copy of the settings. ConvertPeriphBook still changes ppDefaultHeader and
		/// ppBookNameInfos in it for each part, and WriteIniFile writes those changed values out.
		/// </summary>
		private readonly Dictionary<string, string> vrs;
		private Dictionary<string, string> vrsDiglot;
		/// <summary>
		/// Column width in millimetres, computed by SetupDocumentProperties. MakeColumnHeaders
		/// converts it to points for table column widths outside study Bible jobs.
		/// </summary>
		private double columnWidth;
		/// <summary>
		/// Width of the printable area in points, less one point, computed by
		/// SetupDocumentProperties. Study Bible frame edges given as percentages are taken as
		/// fractions of this width.
		/// </summary>
		private double textImageWidthPts;
		/// <summary>
		/// These are caches behind the properties at the end of the class.
		/// GenerateDocumentImportFiles nulls them so they are rebuilt from the current stylesheet.
		/// </summary>
		private List<string> sectionAndHeadingMarkers;
		private List<string> levelMarkers;
		private List<string> paragraphMarkers;
		private List<string> characterMarkers;
		/// <summary>
		/// Set by MergeDiglotStyles and prepended to secondary files by
		/// ConvertOneDiglotSecondaryFile. ConvertBookDiglotSecondaryFiles therefore merges the
		/// styles before converting any other file.
		/// </summary>
		private string secondaryStylesheetString;
		/// <summary>
		/// Characters kept in peripheral labels used for file names; PrepareToConvertBooks replaces
		/// any other character with a space. The string is also indexed to give a one-character
		/// label when nothing is left, for example index 1 gives "A".
		/// </summary>
		private const string validPeripheralNameCharacters = "@ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789[]^`{}~ !#%&'()+,-.;<=>";
		private Regex endsWithParagraphMarkerRegex;
		private const string spacePattern = @"[\s�]";
		/// <summary>
		/// eolSpace and bolSpace test whether a carrier text piece ends or starts with whitespace
		/// or with the character GetUSFMText inserts after closing markers. eolSpaceStyle tests
		/// whether it ends with such a space followed by one closing marker.
		/// DiscoverConsecutiveNotes uses these tests to decide whether a note touches the word next
		/// to it.
		/// </summary>
		private const string eolSpace = @"[\s�]$";
		private const string bolSpace = @"^[\s�]";
		private const string eolSpaceStyle = @"[\s�]\\[^\\]+?\*$";
		/// <summary>
		/// Static, so its value carries over between calls and between instances.
		/// ConvertParagraphMarker sets it after each paragraph marker, and when it is true a
		/// following \p or \ip becomes the p_first or ip_first style.
		/// </summary>
		private static bool lastMarkerWasSection;

		/// <summary>
		/// Only copies the settings and the Paratext objects here. The stylesheet, geometry, marker
		/// caches and caller sequences are filled later by GenerateDocumentImportFiles.
		/// </summary>
		public CreateInDesignTaggedText(ScrText scrText, ScrStylesheet stylesheet, Dictionary<string, string> vrs)
		{
			// Be sure to get a snapshot of the values before they start changing:
			// (This avoids a "Collection was modified; enumeration operation may not execute." error.)
			this.vrs = new Dictionary<string, string>(vrs);
			this.scrText = scrText;
			this.scrStylesheet = stylesheet;
			// If ppJobType does not parse, TryParse leaves jobType at the enum's default value.
			Enum.TryParse(vrs["ppJobType"], out jobType);
		}

		/// <summary>
		/// The custom layout job types use the study Bible paths: notes taken from ppSBNotes, the
		/// frame-based table widths, and the intro merged into the body file.
		/// </summary>
		private bool IsStudyBible => jobType == JobTypes.CustomLayoutExtended ||
									 jobType == JobTypes.CustomLayoutStandard;

		/// <summary>
		/// Called for each \th/\tc/\thr/\tcr cell. Group 1 is h or c, group 2 is r or empty, group
		/// 3 is a column number or a range, and group 4 is the cell text. For "\tc2-4 x", colSpan
		/// is 4-2+1=3, so one cell opens as 1 row by 3 columns with paragraph style "tc", followed
		/// by two empty cells.
		/// </summary>
		private static string HandleTableCellFormats(Match tableData)
		{
			var numberOfColumns = tableData.Groups[3].Value.Split('-');
			var colSpan = 1;
			if (numberOfColumns.Length > 1)
				colSpan = int.Parse(numberOfColumns[1]) - int.Parse(numberOfColumns[0]) + 1;
			var result = $"<CellStart:1,{colSpan}<tCellAttrTopInset:0><tCellAttrBottomInset:0><tCellAttrLeftInset:0><tCellAttrRightInset:0><tTextCellFirstLineOffset:0>><ParaStyle:t{tableData.Groups[1].Value}{tableData.Groups[2].Value}>{tableData.Groups[4].Value}" +
						"<CellEnd:>";
			for (var i = 0; i < colSpan - 1; i++)
				result += "<CellStart:1,1><CellEnd:>";
			return result;
		}

		/// <summary>
		/// Applies HandleRowFirstLastParaFormats to every row inside one converted table. The match
		/// comes from the TableStart…TableEnd pass at the end of ConvertTable.
		/// </summary>
		private static string HandleTableRowsFirstLastParaFormats(Match tableData)
		{
			var result = tableData.Value;
			result = Regex.Replace(result, "(?s)(RowStart:.+?RowEnd:)+", HandleRowFirstLastParaFormats);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "table", result);
			return result;
		}

		/// <summary>
		/// Splitting on "&lt;ParaStyle:" leaves the row prefix in rowParts[0]. The first cell's
		/// style name gets "f" inserted before its "&gt;", and, when there are at least two cells,
		/// the last cell's gets "l". For example, "tc" becomes "tcf" and "tcl". A one-cell row only
		/// gets "f".
		/// </summary>
		private static string HandleRowFirstLastParaFormats(Match rowData)
		{
			var r = rowData.Value;
			var rowParts = r.Split(new[] {"<ParaStyle:"}, StringSplitOptions.None);
			if (rowParts.Length > 1)
			{
				rowParts[1] = Regex.Replace(rowParts[1], @"(\w+?)(>.*)", "$1f$2");
				if (rowParts.Length > 2)
					rowParts[rowParts.Length - 1] = Regex.Replace(rowParts[rowParts.Length - 1], @"(\w+?)(>.*)", "$1l$2");
			}
			r = string.Join("<ParaStyle:", rowParts);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "row", r);
			return r;
		}

		/// <summary>
		/// All columns get equal widths: the available width minus the table paragraph's left
		/// indent, divided by the column count. For example, a 60 mm column is about 170.08 pt;
		/// with a 10 pt indent and 3 columns, each column is 53.36 pt. Widths are written with six
		/// decimals in the invariant culture.
		/// </summary>
		private string MakeColumnHeaders(string tableParaMarker, int numberOfColumns)
		{
			double paraStyleLeftIndent;
			// Prefixing "0" turns an empty indent value into "0", so a style without a left indent
			// gives 0.
			if (inDesignStylesheet.ParaStyles.ContainsKey(tableParaMarker))
				paraStyleLeftIndent = ParseUtilities.SafeParseDouble(
					"0" + inDesignStylesheet.GetAbsoluteMarkerValue(tableParaMarker, "pLeftIndent"));
			else
				paraStyleLeftIndent = 0;
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "paraStyleLeftIndent",
				paraStyleLeftIndent.ToString("F6", CultureInfo.InvariantCulture));

			double columnWidthPts;
			// Study Bible tables span from the body frame's left edge to its right edge. Each edge
			// is either a percentage of textImageWidthPts or a length in millimetres converted to
			// points.
			if (IsStudyBible)
			{
				string leftStr = vrs["ppSBBodyFrameLeft"];
				string rightStr = vrs["ppSBBodyFrameRight"];
				double left, right;
				if (leftStr.Contains("%"))
					left = textImageWidthPts * ParseUtilities.SafeParseDouble(leftStr.Replace("%", "").Trim()) / 100.0;
				else
					left = UnitUtilities.ConvertStringValueToUnits(leftStr, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
				if (rightStr.Contains("%"))
					right = textImageWidthPts * ParseUtilities.SafeParseDouble(rightStr.Replace("%", "").Trim()) / 100.0;
				else
					right = UnitUtilities.ConvertStringValueToUnits(rightStr, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
				columnWidthPts = (right - left - paraStyleLeftIndent) / numberOfColumns;
			}
			else
				columnWidthPts = (UnitUtilities.ConvertUnits(columnWidth, MeasuringUnits.MuMillimeters,
									  MeasuringUnits.MuPoints) - paraStyleLeftIndent) / numberOfColumns;

			var s = "";
			for (var i = 0; i < numberOfColumns; i++)
				s += "<ColStart:<tColAttrWidth:" + columnWidthPts.ToString("F6", CultureInfo.InvariantCulture) + ">>";
			return s;
		}

		/// <summary>
		/// Rows are counted as occurrences of "\tr" (split pieces minus one). Columns are the
		/// largest number found after \th, \tc, \thr or \tcr; a range such as "2-4" contributes its
		/// first number. A table with no such cell marker throws InvalidPADataException.
		/// </summary>
		private static (int rows, int columns) GetTableSize(string table)
		{
			var rows = table.Split(new[] {@"\tr"}, StringSplitOptions.None).Length - 1;
			var matches = Regex.Matches(table, @"\\t[ch][cr]?([0-9]+)");
			if (matches.Count == 0)
			{
				throw new InvalidPADataException(
					$"The following table has no columns:\r\n\r\n{table}",
					Localizer.Str("The following table has no columns:")+"\r\n\r\n"+table);
			}
			var columns = matches.Cast<Match>().Select(x => int.Parse(x.Groups[1].Value)).Max();
			return (rows, columns);
		}

		/// <summary>
		/// Lines are grouped so that each run of consecutive \tr lines becomes one table, passed to
		/// convertTable together with the marker of the last non-table line before it; every other
		/// line passes through unchanged. Splitting with RemoveEmptyEntries drops blank lines, so
		/// the result has no empty lines and no trailing CRLF.
		/// </summary>
		protected static string ConvertTables(string text, Func<string, string, string> convertTable)
		{
			// Captures the marker name at the start of a line, ending at whitespace or the end of
			// the line.
			var rx = new Regex(@"^\\(\S+)(?:\s|$)", RegexOptions.Compiled);
			var textParts = text.Split(new[] {"\r\n"}, StringSplitOptions.RemoveEmptyEntries);
			string previousParagraphMarker = "";
			var tableLines = new List<string>();
			var outputLines = new List<string>();
			void ConvertTableAndAddToOutputLines()
			{
				if (tableLines.Count > 0)
				{
					var result = convertTable(previousParagraphMarker, string.Join("\r\n", tableLines));
					outputLines.Add(result);
					tableLines.Clear();
				}
			}
			foreach (var line in textParts)
			{
				var marker = rx.Match(line);
				var groups = marker.Groups;
				var paraMarker = "";
				if (groups.Count > 1)
				{
					paraMarker = groups[1].Value;
				}
				if (paraMarker == "tr")
				{
					// A line that is only "\tr" is dropped when it would start a table, but kept
					// once the table has begun.
					if (line.Trim() != @"\tr" || tableLines.Count > 0)
					{
						tableLines.Add(line);
					}
				}
				else
				{
					// Any non-table line closes a pending table first, so the table's output comes
					// before this line and after the marker that preceded the table.
					ConvertTableAndAddToOutputLines();
					previousParagraphMarker = paraMarker;
					outputLines.Add(line);
				}
			}
			// Flushes a table that runs to the end of the text, which no following line would
			// otherwise close.
			ConvertTableAndAddToOutputLines();
			return string.Join("\r\n", outputLines);
		}

		/// <summary>
		/// Runs the table conversion on study Bible note text. With the NoteEndSpace breaking
		/// change, a trailing newline is removed so the note does not end with a line break.
		/// </summary>
		private string ConvertSBNotesTables(string text)
		{
			var converted = ConvertTables(text, ConvertTable);
			if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.NoteEndSpace))
			{
				return converted.EnsureNotEndsWith("\n", StringComparison.Ordinal);
			}
			return converted;
		}

		/// <summary>
		/// Builds one InDesign table from a block of \tr lines through an ordered series of regex
		/// passes. The row passes need the "&lt;/table&gt;" sentinel and the trailing newline; cell
		/// conversion needs the RowStart/RowEnd tags that those passes create; the first-row
		/// spacing pass needs the converted cell styles. The passes must keep this order.
		/// </summary>
		private string ConvertTable(string previousParagraphMarker, string tableUsfm)
		{
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableParaMarker", previousParagraphMarker);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 1", tableUsfm);
			// The last-row pattern needs a line break before the "</table>" sentinel, so one is
			// added when it is missing.
			if (!tableUsfm.EndsWith("\n", StringComparison.Ordinal))
				tableUsfm += "\r\n";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 2", tableUsfm);
			// Each header row begins with \th1 followed by "-" or a space, so the split count
			// minus one gives the number of header rows.
			var numberOfHeaderRows = Regex.Split(tableUsfm, @"\\th1[- ]").Length - 1; //there is always at least 1, due to initial split
			var (tableRows, tableColumns) = GetTableSize(tableUsfm);
			string columnHeaders = MakeColumnHeaders(previousParagraphMarker, tableColumns);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "columnHeaders", columnHeaders);

			var TableSpaceBefore = vrs["ppTableSpaceBefore"];
			// Converting from points to points only turns the setting's string, which may carry a
			// unit, into a number formatted in the invariant culture.
			TableSpaceBefore = UnitUtilities.ConvertStringValueToUnits(TableSpaceBefore, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints).ToString(CultureInfo.InvariantCulture);
			string spaceBefore = TableSpaceBefore;
			var TableSpaceAfter = vrs["ppTableSpaceAfter"];
			TableSpaceAfter = UnitUtilities.ConvertStringValueToUnits(TableSpaceAfter, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints).ToString(CultureInfo.InvariantCulture);
			string spaceAfter = TableSpaceAfter;
			string BiDiToken = "";
			// When both ppIDME and ppRTL are Yes, "RTL" is added to the TableStart tag, giving the
			// table right-to-left direction.
			if(vrs["ppIDME"]=="Yes" && vrs["ppRTL"]=="Yes")
			{
				BiDiToken = "RTL";
			}
			// TableStart carries rows, columns and header rows, then 0 for footer rows, followed
			// by default attributes that switch off every stroke. The before and after spacing
			// values placed here are rewritten by the first-row pass further down.
			var TableStart = @"<ParaStyle:table><TableStart:" +
							 tableRows + "," +
							 tableColumns + ":" +
							 numberOfHeaderRows + ":0:" + BiDiToken + "<tCellDefaultCellType:Text><tColStrokeWeight:0><tRowStrokeWeight:0><tOuterBottomStrokeWeight:0><tOuterLeftStrokeWeight:0><tOuterRightStrokeWeight:0><tOuterTopStrokeWeight:0><tBeforeSpace:" + TableSpaceBefore + "><tAfterSpace:" + TableSpaceAfter + ">" +
							 ">";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableHeader", TableStart);
			// "</table>\n" is a sentinel for the last-row pass, which consumes it when it adds
			// TableEnd.
			string result = TableStart + columnHeaders + tableUsfm + "</table>\n";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 3", result);
			// Each \tr line followed by another \tr line becomes one row. The lookahead leaves the
			// next \tr in place for the next match. Row height and minimum size are both the
			// stylesheet's leading.
			result = Regex.Replace(result, @"\r?\n?\\tr(.*?)\r?\n(?=\\tr)", @"<RowStart:<tRowAttrHeight:" + inDesignStylesheet.Leading + @"><tRowAttrMinRowSize:" + inDesignStylesheet.Leading + @"><tRowAutoGrow:1>>$1<RowEnd:>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 4", result);
			// The final row is the one followed by the sentinel; it also gets TableEnd.
			result = Regex.Replace(result, @"\r?\n?\\tr(.*?)\r?\n\</table\>", @"<RowStart:<tRowAttrHeight:" + inDesignStylesheet.Leading + @"><tRowAttrMinRowSize:" + inDesignStylesheet.Leading + @"><tRowAutoGrow:1>>$1<RowEnd:><TableEnd:>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 5", result);
			// Cell text runs lazily up to the next cell marker, a line break or RowEnd, with one
			// space trimmed from each end. HandleTableCellFormats then builds the cell and its
			// span.
			result = Regex.Replace(result, @"\\t(h|c)(r?)([\d-]+) ?(.*?) ?(?=\\tc|\\th|\n|\<RowEnd)", HandleTableCellFormats);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 6", result);
			// This pass matches only once per table, at the first header cell after the spacing
			// attributes. It sets the spacing and inserts a "th space after" paragraph before that
			// cell ends. Without the breaking change, both spacings are 0.75 × leading, for
			// example 9 for a leading of 12; with it, they are the ppTableSpaceBefore and
			// ppTableSpaceAfter values.
			if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.TableSpaceBefore))
				result = Regex.Replace(result, "<tBeforeSpace:[0-9\\.]+><tAfterSpace:[0-9\\.]+>(.*?)(<ParaStyle:thr?>.*?)[\r\n]*(<CellEnd:>)", @"<tBeforeSpace:"+ spaceBefore + @"><tAfterSpace:"+ spaceAfter + @">$1$2" + "\r\n" + "<ParaStyle:th space after>" + @" $3"); //Common for first row.
			else
				result = Regex.Replace(result, "<tBeforeSpace:[0-9\\.]+><tAfterSpace:[0-9\\.]+>(.*?)(<ParaStyle:thr?>.*?)[\r\n]*(<CellEnd:>)", @"<tBeforeSpace:" + ((ParseUtilities.SafeParseDouble(inDesignStylesheet.Leading)*0.75)).ToString(CultureInfo.InvariantCulture) + @"><tAfterSpace:" + ((ParseUtilities.SafeParseDouble(inDesignStylesheet.Leading) * 0.75)).ToString(CultureInfo.InvariantCulture) + @">$1$2" + "\r\n" + "<ParaStyle:th space after>" + @" $3"); //Common for first row.
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 7", result);
			result = Regex.Replace(result, @"(<CellEnd:>)\r?\n?", "$1"); //Cellends are only allowed to be consecutive if there are no blank cells so remove any newline added earlier
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 8", result);
			result = Regex.Replace(result, " ?\\n ?\\n\\<", "\n<"); //detect & close any trailing double row ends
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 9", result);
			result = Regex.Replace(result, @" (<CellStart:)", @"$1"); //remove any space before a cell start
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 10", result);
			result = Regex.Replace(result, @"\r?\n?(<CellEnd:><RowEnd:>)", @"$1"); //remove any newline before a row end
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 11", result);
			result = Regex.Replace(result, @"(<ParaStyle:[^>]+>)<CellEnd:>", @"$1 <CellEnd:>"); //InDesign doesn't like an empty paragraph at the end of a cell
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 12", result);
			// After cleanup, every table is passed row by row to mark its first and last cell
			// styles.
			result = Regex.Replace(result, @"(?s)(<TableStart:.*?TableEnd:>)+", HandleTableRowsFirstLastParaFormats);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "tableText 13", result);
			return result;
		}

		/// <summary>
		/// Moves heading-like lines that follow a \c line so they come before it, leaving the
		/// chapter number next to the paragraph that shows it. The passes run in order: major
		/// section lines first, then liturgical \ca/\cl labels, then the style-dependent heading
		/// set.
		/// </summary>
		private string ReorderChapterMarkers(string text, bool isPsalms)
		{
			//Are there any paragraph markers between the \c and \v markers that need to move?
			//Are there any character styles immediately between the \c and the \v that need to move?
			string result = Regex.Replace(text, @"((?:\\c.*?\n)+)((?:\\(?:ms|mr).*?\n)+)", "$2$1"); //ms and mr markers
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 1", result);
			// move liturgical markers if present
			result = Regex.Replace(result, @"(\\cl .*?\n)(\\ca .*\n)", "$2$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 2", result);
			// \c, \ca, \cl in that order becomes \ca, \cl, \c.
			result = Regex.Replace(result, @"(\\c .*\n)(\\ca .*\n)(\\cl .*?\n)", "$2$3$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 3", result);
			// A single \ca or \cl right after a \c line is moved before it.
			result = Regex.Replace(result, @"(\\c .*\n)(\\c[al] .*?\n)", "$2$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 4", result);
			string pattern;
			string patternInline;
			if (IsStudyBible)
			{
				// Marker names in these patterns match by prefix, so "s" also covers \s1, \sp and
				// \sr, and "e\w+" covers any marker starting with e. The negative lookahead leaves
				// a line in place when a \v follows its marker. The study Bible patterns also move
				// intro (\i…) lines.
				pattern = @"((?:\\cp? .*\n)+)((?:\\(?:e\w+|ms|mr|d|s|r|b|cd|i)(?!\s*\\v).*?\n)+)";
				patternInline = @"((?:\\cp? .*\n)+)((?:\\(?:ms|mr|i).*?\r?\n)+)";
			}
			else
			{
				pattern = @"((?:\\cp? .*\n)+)((?:\\(?:e\w+|ms|mr|d|s|r|b|cd)(?!\s*\\v).*?\n)+)";
				patternInline = @"((?:\\cp? .*\n)+)((?:\\(?:ms|mr).*?\r?\n)+)";
			}
			// pattern, which moves the wider set of headings, is used when chapter numbers are not
			// headings. patternInline, which moves only \ms/\mr (and \i… for study Bibles), is
			// used when they are headings.
			result = Regex.Replace(result, !IsHeadingChapterNumber(isPsalms) ? pattern : patternInline, "$2$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 5", result);
			return result;
		}

		/// <summary>
		/// These three checks read the Psalms-specific setting when isPsalms is true and the
		/// general setting otherwise, so Psalms can lay out chapter numbers differently.
		/// </summary>
		private bool IsHeadingChapterNumber(bool isPsalms)
		{
			if (isPsalms)
				return vrs["ppPsalmsChapterNumber"] == "Heading";
			return vrs["ppChapterNumber"] == "Heading";
		}

		private bool IsInlineChapterNumber(bool isPsalms)
		{
			if (isPsalms)
				return vrs["ppPsalmsChapterNumber"] == "Inline";
			return vrs["ppChapterNumber"] == "Inline";
		}

		private bool IsVerseFirstInChapterDisplay(bool isPsalms)
		{
			if (isPsalms)
				return vrs["ppPsalmsVerseFirstInChapterDisplay"] == "Yes";
			return vrs["ppVerseFirstInChapterDisplay"] == "Yes";
		}

		/// <summary>
		/// Handles a match of "&lt;ParaStyle:c&gt;N…" followed by the next paragraph's style. Group
		/// 1 is the number, group 2 the rest of the chapter line, and group 3 the next paragraph's
		/// style. The chapter paragraph merges into the next one: p, q and q1 become cip, ciq and
		/// ciq1. A configured chapter or Psalm word comes first, then the number in cnum, then a
		/// space in cnumEndSpace.
		/// </summary>
		private string OldInlineChapterNumber(Match m, bool isPsalms)
		{
			string paraMarker = m.Groups[3].Value;
			string chapterNumber = m.Groups[1].Value.Trim();
			string verseText = m.Groups[2].Value;
			// With a number table of more than 150 entries, the chapter number is replaced by the
			// whole table entry at its index, for example chapterNumbers[12] for chapter 12.
			if (chapterNumbers.Length > 150)
				chapterNumber = chapterNumbers[Convert.ToInt32(chapterNumber)];
			string result;
			if (paraMarker == "p" || paraMarker == "q" || paraMarker == "q1")
				result = "<ParaStyle:ci" + paraMarker + ">";
			else
				result = "<ParaStyle:" + paraMarker + ">";
			// insert chapter string markup ... eg. "Psalm" in English
			string chapterString = "";
			// For Psalms, ppPsalmString is preferred when it is not empty; otherwise
			// ppChapterString is used if set, and with neither set no word is added.
			if (isPsalms && vrs["ppPsalmString"] != "")
				chapterString = "<CharStyle:InlineChapter>" + vrs["ppPsalmString"] + "<CharStyle:>";
			else if (vrs["ppChapterString"] != "")
				chapterString = "<CharStyle:InlineChapter>" + vrs["ppChapterString"] + "<CharStyle:>";
			result += chapterString;
			// insert chapter number
			result += "<CharStyle:cnum>" + chapterNumber + "<CharStyle:>";
			result += "<CharStyle:cnumEndSpace> <CharStyle:>";
			result += verseText;
			return result;
		}

		/// <summary>
		/// Group 1 is the style suffix (empty, "First", or a length digit), and group 2 is the
		/// verse text. Digit runs are replaced with localized numbers when the table has more than
		/// 150 entries; otherwise CJK jobs get full-width digits. The style name is rebuilt
		/// unchanged around the new number.
		/// </summary>
		private string LocalizedVerseNumberWithCharStyle(Match m)
		{
			string vNum = m.Groups[2].Value.Trim();
			if (verseNumbers.Length > 150)
			{
				vNum = Regex.Replace(vNum, @"([0-9]+)", LocalizedVerseNumberDigits);
			}
			else if (TaggedTextUtilities.IsCJKJob(vrs))
			{
				vNum = ConvertNumbersToFullWidth(vNum);
			}
			return "<CharStyle:v" + m.Groups[1].Value + ">" + vNum + "<CharStyle:>";
		}

		/// <summary>
		/// Each ASCII digit is moved by its value from the full-width zero, so "12a" becomes "１２a".
		/// Any other character is copied unchanged.
		/// </summary>
		private static string ConvertNumbersToFullWidth(string toConvert)
		{
			string result = "";
			foreach (char c in toConvert)
			{
				if (c < '0' || c > '9')
				{
					result += c;
					continue;
				}

				int num = ParseUtilities.ParseInteger(c.ToString());
				int baseIndex = '０'; //FULLWIDTH DIGIT ZERO
				int hw = baseIndex + num;
				result += char.ConvertFromUtf32(hw);
			}

			return result;
		}

		/// <summary>
		/// Each digit run is replaced by its table entry, so "16-18" becomes the entries for 16 and
		/// 18 joined by "-". The table needs an entry for every number that occurs.
		/// </summary>
		private string LocalizedVerseNumber(string v)
		{
			if (verseNumbers.Length > 150)
			{
				// Arabic verse numbers are not going to have any WS, so just use simple replace
				v = Regex.Replace(v, @"([0-9]+)", LocalizedVerseNumberDigits);
			}

			return v;
		}

		/// <summary>
		/// Works in the same way as LocalizedVerseNumber, but uses the chapter number table.
		/// </summary>
		private string LocalizedChapterNumber(string c)
		{
			if (chapterNumbers.Length > 150)
			{
				// Arabic chapter numbers are not going to have any WS, so just use simple replace
				c = Regex.Replace(c, @"([0-9]+)", LocalizedChapterNumberDigits);
			}

			return c;
		}

		private string LocalizedVerseNumberDigits(Match m)
		{
			return verseNumbers[Convert.ToInt32(m.Groups[1].Value.Trim())];
		}

		private string LocalizedChapterNumberDigits(Match m)
		{
			return chapterNumbers[Convert.ToInt32(m.Groups[1].Value.Trim())];
		}

		/// <summary>
		/// Group 1 is the number, group 2 the text after it, and group 3 the paragraph's style. The
		/// style name is "c" plus the number's length plus the base style, so chapter 119 in \q1
		/// uses "c3q1". That style is defined once as a two-line drop cap of that many characters.
		/// applyChapterScript is false for numbers taken from \cp, which are already in published
		/// form.
		/// </summary>
		private string DropCapChapterNumber(Match m, bool applyChapterScript)
		{
			string paraMarkerNoRef = m.Groups[3].Value;
			string chapterNumber = m.Groups[1].Value.Trim();
			string text = m.Groups[2].Value;

			if (chapterNumbers.Length > 150 & applyChapterScript)
				chapterNumber = chapterNumbers[Convert.ToInt32(chapterNumber)];

			int n = chapterNumber.Length;
			//We need dynamically generated DefineParaStyle statements for the new ParaStyles.
			string paraMarkerWithRef = "c" + n + paraMarkerNoRef;
			if (!inDesignStylesheet.ParaStyles.ContainsKey(paraMarkerWithRef))
			{
				inDesignStylesheet.CheckAndWarnForUnknownParagraphStyle(paraMarkerNoRef);
				// The drop cap style's first-line indent is the base left indent with its sign
				// flipped: "10" becomes "-10", "-5" becomes "5", and an empty value becomes "0".
				string baseIndent = inDesignStylesheet.GetAbsoluteMarkerValue(paraMarkerNoRef, "pLeftIndent");
				if (string.IsNullOrEmpty(baseIndent))
				{
					baseIndent = "0";
				}
				else if (baseIndent.StartsWith("-", StringComparison.Ordinal))
				{
					baseIndent = baseIndent.Substring(1);
				}
				else
				{
					baseIndent = "-" + baseIndent;
				}

				string newStyleDef = "<DefineParaStyle:" + paraMarkerWithRef + "=<BasedOn:" + paraMarkerNoRef + "><pDropCapCharacters:" + n + "><pDropCapLines:2><pFirstLineIndent:" + baseIndent + ">>";
				inDesignStylesheet.ParaStyles.Add(paraMarkerWithRef, TaggedTextStyle.Create(newStyleDef));
			}

			string result = "<ParaStyle:" + paraMarkerWithRef + ">";
			result += "<CharStyle:cnum>" + chapterNumber + "<CharStyle:>";
			result += "<CharStyle:cnumEndSpace"+ chapterNumber.Length + "> <CharStyle:>" + char.ConvertFromUtf32(3); //Unicode end-of-text before Drop Cap ends indent after DropCap
			result += text;
			return result;
		}

		/// <summary>
		/// Heading-style chapter numbers: the paragraph keeps its "&lt;ParaStyle:c&gt;" tag and
		/// shows the chapter title, while the plain number is stored in a HiddenNumber condition as
		/// "Number::N".
		/// </summary>
		private string AltHeadingChapterNumber(Match m)
		{
			string numberMarkup = m.Groups[1].Value.Trim();
			string chapterNumber = m.Groups[2].Value.Trim();
			string chapterHeading = ChapterTitle(chapterNumber);
			string body = numberMarkup + this.FormatConditionalText("HiddenNumber", "Number::" + chapterNumber, false) + chapterHeading;
			return body;
		}

		/// <summary>
		/// Newer inline form. The chapter's title from ChapterTitle stands in the InlineChapter
		/// style in place of OldInlineChapterNumber's separate word and number. The paragraph
		/// merging and the ci style prefix are the same.
		/// </summary>
		private string InlineChapterNumber(Match m)
		{
			string paraMarker = m.Groups[3].Value;
			string number = m.Groups[1].Value.Trim();
			string chapterTitle = ChapterTitle(number);
			string text = m.Groups[2].Value;
			string result;
			if (paraMarker == "p" || paraMarker == "q" || paraMarker== "q1")
				result = "<ParaStyle:ci" + paraMarker + ">";
			else
				result = "<ParaStyle:" + paraMarker + ">";
			result += "<CharStyle:InlineChapter>" + chapterTitle + "<CharStyle:>";
			result += "<CharStyle:cnumEndSpace> <CharStyle:>";
			result += text;
			return result;
		}

		/// <summary>The chapter's title (index = chapter number) of ChapterTitles.txt or the \cl labels; where they give none, the job's
		/// chapter label (Psalms': ppPsalmString, a \cl label in the book overriding) and the number, as CustomStringInterpreter makes it</summary>
		private string ChapterTitle(string number)
		{
			int n = Convert.ToInt32(number);
			return n < chapterTitles.Length ? chapterTitles[n] : Headers.CustomStringInterpreter.ChapterTitle(null, vrs, vrs["Books"], number,
				chapterTitleJob ??= new Job(vrs["ppJobName"], vrs["ppJobFolder"], scrText, null)).Trim();
		}

		/// <summary>The job that CustomStringInterpreter makes chapter titles for, read once a book.</summary>
		private Job chapterTitleJob;

		/// <summary>
		/// Only numbers of one to three digits at the start of a "c" paragraph are converted.
		/// </summary>
		private string HeadingChapterNumber(string body)
		{
			body = Regex.Replace(body, @"(<ParaStyle:c>)([0-9]{1,3})", AltHeadingChapterNumber);
			return body;
		}

		/// <summary>
		/// The pattern eats the line break and the next paragraph's style tag together with any
		/// spaces after it, joining the chapter line to the paragraph it opens.
		/// </summary>
		private string InlineChapterNumber(string body)
		{
			body = Regex.Replace(body, "<ParaStyle:c>([0-9]{1,3})(.*)\r\n<ParaStyle:([^>]+)> *", InlineChapterNumber);
			return body;
		}

		private string OldInlineChapterNumber(bool isPsalms, string body)
		{
			body = Regex.Replace(body, "<ParaStyle:c>([0-9]{1,3})(.*)\r\n<ParaStyle:([^>]+)> *", m => OldInlineChapterNumber(m, isPsalms));
			return body;
		}

		/// <summary>
		/// Converts one chapter's \v markers into verse character styles. Each verse run gets a
		/// trailing HiddenChapter condition with the data "Chapter:v:chapter|verse|book|published
		/// chapter|published verse". The passes depend on order: poetry and list verses get their
		/// own paragraph styles before the general verse passes, and number localization runs last,
		/// after the conditions have captured the source numbers.
		/// </summary>
		private string ConvertVerseNumbersInChapter(string text, string chapterNumber, string publishableChapterNumber, bool isPsalms, string bookCode, bool oneChapBook)
		{
			string result = text;
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", result);

			string chapterAndVerse;
			// get verse 1 and mark a chapter number anchor for jump targetting
			if (!IsHeadingChapterNumber(isPsalms) && !IsVerseFirstInChapterDisplay(isPsalms) && !oneChapBook) //...then we need to add an anchor for verse 1, so we can jump to a verse 1 with chapter variables.
			{
				//Apply HiddenChapter variables to Verse 1. Use actual text rather than v1 as verse 1 might be labeled differently, eg as ٢.
				int vIndex = result.IndexOf(@"\v ", StringComparison.Ordinal);
				if (vIndex >= 0)
				{
					// A verse 1 published with \vp keeps its real number (for example "1a") in the
					// condition. Only the "\vp 1\vp*" form is replaced here.
					if (Regex.IsMatch(result.Substring(vIndex), @"^\\v \S+\s\\vp "))
					{
						//complex v1
						string v1 = Regex.Match(result.Substring(vIndex), @"^\\v (\S+)\s+").Groups[1].Value;
						chapterAndVerse = FormatConditionalText("HiddenChapter", "Chapter:v:" + chapterNumber + "|" + v1 + "|"+ bookCode + "|" + publishableChapterNumber + "|1", false);
						result = Regex.Replace(result, @"\\v \S+\s\\vp 1\\vp\*", chapterAndVerse);
					}
					else
					{
						//basic v1
						chapterAndVerse = FormatConditionalText("HiddenChapter", "Chapter:v:" + chapterNumber + "|1|" + bookCode + "|" + publishableChapterNumber + "|", false);
						result = Regex.Replace(result, @"\\v 1\s", chapterAndVerse);
					}
				}
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", result);

			//Insert temporary placeholders for 2nd HeadingChapters
			if (!IsHeadingChapterNumber(isPsalms))
				result = Regex.Replace(result, @"(^\\q\d*\s+\\v)", @"$1XXXX");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", result);

			// Vertical CJK grid layout. A poetry line that starts with a verse becomes a q…v
			// paragraph, with a "v|vp" pair kept together for the pairing passes further down. The
			// two branches differ only in whether a thin-space vsp run follows the number.
			if (vrs["ppChineseJapaneseLayout"] == "Vertical" && vrs["ppJobType"] == "CJKGrid")
			{
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.SkipCJKVsp))
				{
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:q$1v><CharStyle:v>$2|$3<CharStyle:>"); //print in pairs so they align with their middle dot

					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s", @"<ParaStyle:q$1v><CharStyle:v>$2<CharStyle:>");

				}
				else
				{
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:q$1v><CharStyle:v>$2|$3<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>"); //print in pairs so they align with their middle dot

					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s", @"<ParaStyle:q$1v><CharStyle:v>$2<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				}
			}
			else if (TaggedTextUtilities.IsCJKJob(vrs))
			{
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.SkipCJKVsp))
				{
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:q$1v><CharStyle:v>$2|$3<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", result);
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s", @"<ParaStyle:q$1v><CharStyle:v>$2<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				}
				else
				{
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:q$1v><CharStyle:v>$2|$3<CharStyle:>");
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", result);
					result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s", @"<ParaStyle:q$1v><CharStyle:v>$2<CharStyle:>");
				}
			}
			else
			{
				// Non-CJK poetry lines that begin with a verse get a q…v paragraph style with a
				// tab on each side of the number, for example "\q2 \v 5 " becomes
				// "<ParaStyle:q2v>", a tab, v "5", then a tab.
				result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:q$1v>" + Constants.TAB_STR + "<CharStyle:v>$2|$3<CharStyle:>" + Constants.TAB_STR); //print in pairs so they align with their middle dot
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 6", result);
				result = Regex.Replace(result, @"\\q(\d*)\s+\\v (\S+)\s", @"<ParaStyle:q$1v>" + Constants.TAB_STR + "<CharStyle:v>$2<CharStyle:>" + Constants.TAB_STR);
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 7", result);
			// \li and \lim list lines that begin with a verse are treated in the same way as
			// poetry: an li…v style with a tab on each side.
			result = Regex.Replace(result, @"\\li(m?)(\d*)\s+\\v (\S+)\s\\vp (\S+)\\vp\*", @"<ParaStyle:li$1$2v>" + Constants.TAB_STR + "<CharStyle:v>$3|$4<CharStyle:>" + Constants.TAB_STR);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 8", result);
			result = Regex.Replace(result, @"\\li(m?)(\d*)\s+\\v (\S+)\s", @"<ParaStyle:li$1$2v>" + Constants.TAB_STR + "<CharStyle:v>$3<CharStyle:>" + Constants.TAB_STR);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 9", result);
			if (!IsHeadingChapterNumber(isPsalms))
				result = Regex.Replace(result, @"\\vXXXX", @"\v");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 10", result);

			if (!TaggedTextUtilities.IsCJKJob(vrs))
			{
				// Non-CJK: a verse right after a \p, \pi, \pm, \ph or \pmo paragraph marker (with
				// an optional digit) gets the v1 style and a v1sp thin space. All other verses get
				// v and vsp.
				result = Regex.Replace(result, @"(\\(?:pmo|ph|pi|pm|p)\d?\s+)\\v (\S+)\s\\vp (\S+)\\vp\*", "$1<CharStyle:v1>$2|$3<CharStyle:><CharStyle:v1sp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 11", result);
				result = Regex.Replace(result, @"(\\(?:pmo|ph|pi|pm|p)\d?\s+)\\v (\S+)\s", "$1<CharStyle:v1>$2<CharStyle:><CharStyle:v1sp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 12", result);
				result = Regex.Replace(result, @"\\v (\S+)\s\\vp (\S+)\\vp\*", "<CharStyle:v>$1|$2<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 13", result);
				result = Regex.Replace(result, @"\\v (\S+)\s", "<CharStyle:v>$1<CharStyle:><CharStyle:vsp>" + Constants.THIN_SPACE_STR + "<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 14", result);
			}
			else
			{
				// CJK: a verse that opens a paragraph gets vFirst instead of v, with no spacing
				// run.
				result = Regex.Replace(result, @"(\\(?:pmo|ph|pi|pm|p)\d?\s+)\\v (\S+)\s\\vp (\S+)\\vp\*", "$1<CharStyle:vFirst>$2|$3<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 15", result);
				result = Regex.Replace(result, @"(\\(?:pmo|ph|pi|pm|p)\d?\s+)\\v (\S+)\s", "$1<CharStyle:vFirst>$2<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 16", result);

				//Append the length of each verse number to its character style name
				int maxVerseLength = 0;
				// Each pass finds the first unsuffixed tag and appends the length of its text,
				// including any "|published" part. "<CharStyle:v>12<CharStyle:>" becomes
				// "<CharStyle:v2>…". A suffixed tag no longer matches, so the loop ends once every
				// tag has a suffix. maxVerseLength records the longest length seen.
				void AdjustStyleForVerseLength(string styleName)
				{
					var styleRegex = new Regex("<CharStyle:(" + styleName + ")>([^<]+)<CharStyle:>");
					MatchCollection matches;
					while ((matches = styleRegex.Matches(result)).Count > 0)
					{
						int verseLength = matches[0].Groups[2].Length;
						maxVerseLength = Math.Max(maxVerseLength, verseLength);
						int insertIndex = matches[0].Groups[1].Index + styleName.Length;
						result = result.Insert(insertIndex, verseLength.ToString());
					}
				}

				AdjustStyleForVerseLength("vFirst");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 17", result);
				// The leading space is part of the match, so CJK verses inside a paragraph sit
				// directly against the preceding text.
				result = Regex.Replace(result, @" \\v (\S+)\s\\vp (\S+)\\vp\*", "<CharStyle:v>$1|$2<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 18", result);
				result = Regex.Replace(result, @" \\v (\S+)\s", "<CharStyle:v>$1<CharStyle:>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 19", result);
				AdjustStyleForVerseLength("v");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 20", result);
				DictionaryUtilities.AddIfNotExists(inDesignStylesheet.CharStyles, "vFirst", TaggedTextStyle.Create("<DefineCharStyle:vFirst=<BasedOn:v>>"));
				// Defines v1…vN and vFirst1…vFirstN up to the longest verse text seen, each based
				// on v or vFirst. Existing definitions are kept.
				for (int i = 1; i <= maxVerseLength; i++)
				{
					string vStyle = "v" + i;
					string vFirstStyle = "vFirst" + i;
					DictionaryUtilities.AddIfNotExists(inDesignStylesheet.CharStyles, vStyle, TaggedTextStyle.Create("<DefineCharStyle:" + vStyle + "=<BasedOn:v>>"));
					DictionaryUtilities.AddIfNotExists(inDesignStylesheet.CharStyles, vFirstStyle, TaggedTextStyle.Create("<DefineCharStyle:" + vFirstStyle + "=<BasedOn:vFirst>>"));
				}
			}

			// "$2" is left in the condition text for Regex.Replace to fill with each verse number,
			// so one condition string serves the whole chapter. Only runs without a "|" match
			// here. The style pattern accepts v, vFirst and a single-digit suffix.
			chapterAndVerse = FormatConditionalText("HiddenChapter", "Chapter:v:" + chapterNumber + "|$2|" + bookCode + "|" + publishableChapterNumber + "|", false);
			result = Regex.Replace(result, @"(<CharStyle:v(?:(?:First)?[0-9]?)>([^<|]+)<CharStyle:>)", @"$1" + chapterAndVerse); //condition at end
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 21", result);
			chapterAndVerse = FormatConditionalText("HiddenChapter", "Chapter:v:" + chapterNumber + "|$2|" + bookCode + "|" + publishableChapterNumber + "|$3", false);
			// A "source|published" pair shows the published number and records both in the
			// condition. For example, "3|3a" shows "3a", with data "…|3|book|chapter|3a".
			result = Regex.Replace(result, @"(<CharStyle:v(?:(?:First)?[0-9]?)>)([^<|]+)\|([^<|]+)(<CharStyle:>)", @"$1$3$4" + chapterAndVerse); //condition at end
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 22", result);

			result = Regex.Replace(result, @"<CharStyle:v((?:First)?[0-9]?)>([^<]*)<CharStyle:>", LocalizedVerseNumberWithCharStyle);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 23", result);
			return result;
		}

		/// <summary>
		/// Regex.Split with a capture group puts each \c or \cp line at an odd index and the text
		/// that follows it at the next index. Text before the first \c or \cp is not converted
		/// here. A \c line sets the chapter number (its leading digits) and clears the published
		/// number; a following \cp line sets the published number for the text after it.
		/// </summary>
		private string ConvertVerseNumbers(string text, bool isPsalms, string bookCode, bool oneChapBook)
		{
			string[] passageParts = Regex.Split(text, "(\\\\cp? .+?\r\n)");
			string chapterNumber = "1";
			string publishedChapterNumber = "";
			for (int j = 1; j < passageParts.Length; j += 2)
			{
				string[] parts = passageParts[j].Split(new[] { ' ' }, 2);
				if (parts[0] == @"\c")
				{
					chapterNumber = Regex.Match(parts[1], @"^[0-9]*").Value;
					int i = chapterNumber.IndexOf('\\');
					if (i >= 0)
						chapterNumber = chapterNumber.Substring(0, i);
					i = chapterNumber.IndexOf('<');
					if (i >= 0)
						chapterNumber = chapterNumber.Substring(0, i);
					chapterNumber = chapterNumber.Trim();
					publishedChapterNumber = ""; //reinitialise this now that we're into a new chapter
				}
				else if (parts[0] == @"\cp")
				{
					publishedChapterNumber = parts[1];
					int i = publishedChapterNumber.IndexOf('<');
					if (i >= 0)
						publishedChapterNumber = publishedChapterNumber.Substring(0, i);
					publishedChapterNumber = publishedChapterNumber.Trim();
				}
				passageParts[j+1]=ConvertVerseNumbersInChapter(passageParts[j + 1], chapterNumber, publishedChapterNumber, isPsalms, bookCode, oneChapBook);
			}
			return string.Join("", passageParts);
		}

		///<summary>process a caller if necessary</summary>
		private string GenerateCaller(string caller, string noteType)
		{
			if (noteType == "ex") //change deprecated \ex to \x
				noteType = "x";
			if (noteType == "f")
			{
				if (vrs["ppTypesetFNotes"] == "No")
					return "";
				if (vrs["ppFNoteNumbering"] == "HideCallers")
					return "";
			}
			if (noteType == "x")
			{
				if (vrs["ppTypesetXRefs"] == "No")
					return "";
				if (vrs["ppXRefNumbering"] == "HideCallers")
					return "";
			}
			if (noteType == "ef")
			{
				if (vrs["ppEFNoteNumbering"] == "HideCallers")
					return "";
			}
			if ((noteType == "f" && vrs["ppFNoteNumbering"] == "Original")
				|| (noteType == "ef" && vrs["ppEFNoteNumbering"] == "Original")
				|| (noteType == "x" && vrs["ppXRefNumbering"] == "Original"))
			{
				if (caller != "+")
					return caller;
			}

			if (noteType != "f" && noteType != "ef" && noteType != "x")
			{
				//Don't require auto-generation for other note types
				if (caller != "+")
					return caller;
			}

			if (noteType == "f" || (noteType == "x" && xRefUseFootnoteSequence))
				return GetCaller(ref fNoteCallerIndex, fNoteCallerSequence);
			if (noteType == "ef")
				return GetCaller(ref efNoteCallerIndex, efNoteCallerSequence);
			if (noteType == "x")
				return GetCaller(ref xRefCallerIndex, xRefCallerSequence);
			throw new NotSupportedException();
		}

		/// <summary>
		/// Returns the current entry and moves the index forward, wrapping to 0 after the last
		/// entry: with "a b c", the results are a, b, c, a. A blank setting splits into one empty
		/// entry, so every caller is then empty.
		/// </summary>
		private static string GetCaller(ref int callerIndex, string[] callerSequence)
		{
			string result = callerSequence[callerIndex];
			if (callerIndex < callerSequence.Length - 1)
			{
				callerIndex++;
			}
			else
			{
				callerIndex = 0;
			}
			return result;
		}

		/// <summary>
		/// Takes "\f + \fr 1:2 text\f*" apart into marker "f", caller "+" and text "\fr 1:2
		/// text\f*". The caller is the first run with no whitespace and no backslash, so a note
		/// that starts directly with "\fr" gets an empty caller.
		/// </summary>
		private static void SplitNote(string noteText, out string marker, out string caller,
			out string text)
		{
			Match m = Regex.Match(noteText, @"(?s)(\\\w+)\s*([^\s\\]*)\s*(.*)");
			marker = m.Groups[1].Value.Substring(1);
			caller = m.Groups[2].Value;
			text = m.Groups[3].Value;
		}

		/// <summary>
		/// Groups 1 and 3 are the opening and closing tags, and group 2 is the reference text. For
		/// each book separator in the project settings that contains a space, that space (plain or
		/// no-break) is set in its own "&lt;style&gt;Space" character style, with the original
		/// style reopened after it. A reopened style left empty at the very end is removed again.
		/// </summary>
		private string ConvertXtSpaces(Match m)
		{
			string xtCharStyle = Regex.Match(m.Groups[1].Value, @"<CharStyle:(.*?)>").Groups[1].Value;
			inDesignStylesheet.CheckCharStyle(xtCharStyle + "Space");
			string result = m.Groups[2].Value;
			foreach (string separator in scrText.Settings.BookSeparatorList)
			{
				if (separator.Contains(" "))
				{
					// Cross-reference text has already had its spaces turned into no-break spaces,
					// so the pattern accepts U+00A0 where the separator has a space.
					string pattern = Regex.Escape(separator).Replace(@"\ ", "[ |\u00A0]");
					// Any "$" in the separator is doubled so Regex.Replace copies it literally
					// instead of reading it as a group reference.
					string replaceText = separator.Replace("$", "$$").Replace(" ", "<CharStyle:><CharStyle:" + xtCharStyle + "Space> <CharStyle:><CharStyle:" + xtCharStyle + ">");
					result = Regex.Replace(result, pattern, replaceText);
				}
			}

			return Regex.Replace(m.Groups[1].Value + result + m.Groups[3].Value, "<CharStyle:" + xtCharStyle + "><CharStyle:>$", "");
		}

		/// <summary>
		/// Regular footnotes and cross references. The text is split into carrier pieces (even
		/// indexes) and notes (odd indexes). Each note slot in the body is replaced by its caller
		/// and a HiddenNote anchor, and the note's own text is converted and appended to NotesText
		/// under its key. The joined carrier text is returned.
		/// </summary>
		protected string ConvertNotes(string text)
		{
			string[] bodyList = MakeTextAndNoteList(text);
			bool[] connectBefore = new bool[bodyList.Length];
			bool[] connectAfter = new bool[bodyList.Length];
			//Record where multiple notes in a row begin and end.
			int multiplesBegin = 0;
			int multiplesEnd = 0;

			for (int j = 1; j < bodyList.Length; j += 2)
			{
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "bodyList 1", bodyList[j - 1] + "--" + bodyList[j]);
				// Must run before BuildBodyForNote, because it sets the connect flags and empties
				// the carrier pieces inside a run of adjacent notes.
				DiscoverConsecutiveNotes(j, bodyList, ref multiplesBegin, ref multiplesEnd, connectBefore, connectAfter);

				SplitNote(bodyList[j], out string marker, out string caller, out string noteText);

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "SplitNote", marker + "--" + caller + "--" + noteText);
				inDesignStylesheet.CheckParaStyle(marker);
				// A note with no caller is treated as "-" (hidden) for cross references and "+"
				// (generated) for other notes, with a warning in each case.
				if (caller.Length == 0)
				{
					if (marker.StartsWith("x", StringComparison.Ordinal))
					{
						PALog.Warning($"{vrs["ppJobName"]}: Caller missing in cross reference, \"-\" assumed",
							string.Format(Localizer.Str("{0}: Caller missing in cross reference, \"-\" assumed"),
								vrs["ppJobName"]));
						caller = "-";
					}
					else
					{
						PALog.Warning($"{vrs["ppJobName"]}: Caller missing in {"\\" + marker} footnote, \"+\" assumed.",
							string.Format(
								Localizer.Str("{0}: Caller missing in {1} footnote, \"+\" assumed."),
								vrs["ppJobName"], "\\" + marker));
						caller = "+";
					}
				}
				caller = GenerateCaller(caller, marker);

				//for nmn xrefs replace carriage returns with spaces
				noteText = Regex.Replace(noteText, @"\s*\n", " ");

				// Keys combine the marker and a four-digit counter, for example "x0012". The
				// counter runs across all note types in the part, so keys stay unique within it.
				string noteKey = marker + noteIdNumber.ToString("D4", CultureInfo.InvariantCulture);
				noteIdNumber++;

				// The note counts as attached to the following word only when it connects after
				// and not before. BuildBodyForNote returns the callee markup that opens the note
				// text.
				string cTextWithSurroundingCode = BuildBodyForNote(multiplesBegin, j, bodyList, caller, marker, noteKey, connectAfter[j] && !connectBefore[j]);

				noteText = Regex.Replace(noteText, @"\\(f|x)\*", "");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text2 1", noteText);
				// Trailing whitespace is kept when the note ends with a marker followed by
				// whitespace.
				if (!Regex.IsMatch(noteText, @"\\\S+\s+$"))
					noteText = noteText.TrimEnd();
				noteText = ConvertGlossaryCallers(noteText);
				noteText = ConvertCharacterStyleMarkers(noteText);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text2 2", noteText);
				// A reference run loses one trailing space and is followed by a no-break space in
				// the footnoteReferenceSpace style. CJK jobs require that space before the closing
				// tag, while other jobs make it optional. With SkipFootnoteReferenceSpace set,
				// this step is skipped when ppFNoteIncludeReference is "No".
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.SkipFootnoteReferenceSpace))
				{
					if (vrs["ppFNoteIncludeReference"] != "No")
					{
						if (TaggedTextUtilities.IsCJKJob(vrs))
						{
							noteText = Regex.Replace(noteText, @"(<CharStyle:fr>[^<]*) (<CharStyle:>)", @"$1$2" + @"<CharStyle:footnoteReferenceSpace>" + Constants.NBSP_STR + "<CharStyle:>");
						}
						else
						{
							noteText = Regex.Replace(noteText, @"(<CharStyle:fr>[^<]*?) ?(<CharStyle:>)", @"$1$2" + @"<CharStyle:footnoteReferenceSpace>" + Constants.NBSP_STR + "<CharStyle:>");
						}
					}
				}
				else
				{
					if (TaggedTextUtilities.IsCJKJob(vrs))
					{
						noteText = Regex.Replace(noteText, @"(<CharStyle:fr>[^<]*) (<CharStyle:>)", @"$1$2" + @"<CharStyle:footnoteReferenceSpace>" + Constants.NBSP_STR + "<CharStyle:>");
					}
					else
					{
						noteText = Regex.Replace(noteText, @"(<CharStyle:fr>[^<]*?) ?(<CharStyle:>)", @"$1$2" + @"<CharStyle:footnoteReferenceSpace>" + Constants.NBSP_STR + "<CharStyle:>");
					}

				}

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text2 3", noteText);
				string noteBody = noteKey + "|" + cTextWithSurroundingCode + noteText;
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 1", noteBody);
				// All spaces in cross references become no-break spaces. A noteEndSpace run is
				// added when the note does not start on a new line, for cross references and
				// footnotes alike, each under its own setting.
				if (marker.StartsWith("x", StringComparison.Ordinal))
				{
					noteBody = noteBody.Replace(" ", Constants.NBSP_STR);
					if (vrs["ppXRefOnNewline"] == "No")
					{
						noteBody += "<CharStyle:noteEndSpace> <CharStyle:>";
					}
				}
				else if (vrs["ppNoteOnNewline"] == "No")
				{
					noteBody += "<CharStyle:noteEndSpace> <CharStyle:>";
				}

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 2", noteBody);
				noteBody = Regex.Replace(noteBody, @"(<CharStyle:xt>)(.+?)(<CharStyle:>)", ConvertXtSpaces);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 3", noteBody);
				// When references are not shown, the fr text moves into a HiddenMarker condition.
				// Otherwise chapter and verse numbers in it are localized through
				// ConvertNoteReference.
				if (vrs["ppFNoteIncludeReference"] == "No")
					noteBody = Regex.Replace(noteBody, @"<CharStyle:fr>(.*?)<CharStyle:>", FormatConditionalText("HiddenMarker", @"Marker:fr:$1", false));
				else
					noteBody = Regex.Replace(noteBody, @"(<CharStyle:fr>)(.*?)(<CharStyle:>)", ConvertNoteReference);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 4", noteBody);
				noteBody = Regex.Replace(noteBody, @"(<CharStyle:xo>)(.*?)(<CharStyle:>)", ConvertNoteReference);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 5", noteBody);
				// When an \xop published origin is present, the \xo origin is hidden in a
				// HiddenMarker condition so that only the published form shows.
				if (noteBody.Contains("<CharStyle:xop>"))
				{
					noteBody = Regex.Replace(noteBody, @"<CharStyle:xo>(.*?)<CharStyle:>", FormatConditionalText("HiddenMarker", "Marker:xo:$1", false));
				}
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 6", noteBody);
				//escape pipes within xt markers
				if (Regex.IsMatch(noteBody, @"(<CharStyle:xt>[^>]*)\|([^>]*)(<CharStyle:>)"))
				{
					noteBody = Regex.Replace(noteBody, @"(<CharStyle:xt>[^>]*)\|([^>]*)(<CharStyle:>)", "$1$3" + FormatConditionalText("HiddenAttribute", "Attribute:xt:$2", false));
				}
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 7", noteBody);
				// Styles must be marked as used before the brackets are escaped; after escaping,
				// the tags are no longer recognized as markup.
				inDesignStylesheet.MarkUsedMarkers(noteBody);

				//unformat notes markup.
				noteBody = noteBody.Replace("<", @"\<");
				noteBody = noteBody.Replace(">", @"\>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 8", noteBody);
				//Replace the hard space sequence with a regular space now.
				noteBody = Regex.Replace(noteBody, @"\s*�\s*", " ");

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteBody 9", noteBody);
				// Each note is one line, because line breaks inside the note were turned into
				// spaces earlier.
				NotesText = NotesText + noteBody + "\r\n";
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "bodyList 2", bodyList[j]);
			}
			return string.Join("", bodyList);
		}

		/// <summary>
		/// Finds a chain of notes separated only by whitespace, from multiplesBegin to multiplesEnd
		/// (odd, inclusive indexes), and decides which side each note joins. A chain right after a
		/// verse number or paragraph marker joins the following text; a chain before a verse number
		/// joins the preceding text; otherwise spacing decides. Regex.Split always leaves a carrier
		/// piece after every note, so multiplesEnd + 1 is always valid.
		/// </summary>
		private void DiscoverConsecutiveNotes(int j, string[] bodyList, ref int multiplesBegin, ref int multiplesEnd,
					bool[] connectBefore, bool[] connectAfter)
		{
			// Are we inside a previously evaluated chain? Then do nothing!
			if (j <= multiplesEnd)
				return;

			// Discover if this is the start of a new chain.
			// Figure out the width of the chain.
			multiplesBegin = j;
			multiplesEnd = j;
			int k = j;
			// The chain grows while the carrier after a note is whitespace only. For [t0, n1, " ",
			// n3, "x"], the chain is 1..3.
			while (k + 2 < bodyList.Length)
			{
				if (bodyList[k + 1].Trim() != "")
					break;
				k += 2;
				multiplesEnd = k;
			}

			// Evaluate the chain and mark which notes will have carrier text on either side of them.
			Match letterInNoteBeforeChain = Regex.Match(bodyList[j - 1], @"\\v\s+\S+\s*$");
			Match paraMarkerBeforeChain = EndsWithParagraphMarkerRegex.Match(bodyList[j - 1]);
			Match letterInNoteAfterChain = Regex.Match(bodyList[multiplesEnd + 1],
				@"^\s*\\v\s+\S+");
			if (letterInNoteBeforeChain.Success || paraMarkerBeforeChain.Success) // chain follows a verse number or a paragraph marker
			{
				connectAfter[multiplesEnd] = true;
				for (k = multiplesEnd - 2; k >= multiplesBegin; k -= 2)
					connectAfter[k] = true;
			}
			else if (letterInNoteAfterChain.Success) // chain preceeds a verse number
			{
				connectBefore[multiplesEnd] = true;
				for (k = multiplesEnd - 2; k >= multiplesBegin; k -= 2)
					connectBefore[k] = true;
			}
			else // chain of remaining footnotes
			{
				// Without a leading space in the text after the chain, the last note joins that
				// text, and so do earlier notes as long as the carrier after each is empty.
				if (!Regex.IsMatch(bodyList[multiplesEnd + 1], bolSpace))
				{
					connectAfter[multiplesEnd] = true;
					for (k = multiplesEnd - 2; k >= multiplesBegin; k -= 2)
					{
						if (bodyList[k + 1].Length > 0)
							break;
						connectAfter[k] = true;
					}
				}
				// Without a trailing space (or space plus one closing marker) before the chain,
				// the first note joins that text, and so do later notes as long as the carrier
				// before each is empty.
				if (!Regex.IsMatch(bodyList[multiplesBegin - 1], eolSpace)
					&& !Regex.IsMatch(bodyList[multiplesBegin - 1], eolSpaceStyle))
				{
					connectBefore[multiplesBegin] = true;
					for (k = multiplesBegin + 2; k <= multiplesEnd; k += 2)
					{
						if (bodyList[k - 1].Length > 0)
							break;
						connectBefore[k] = true;
					}
				}
				for (k = multiplesBegin; k <= multiplesEnd; k += 2)
					if (!connectAfter[k])
						connectBefore[k] = true; //not strictly necessary, but simplifies other logic
			}

			// Write all but the first piece of carrier text in the group to empty string.
			// (We do this so that we only have to look back one bodyList entry per note to form the carrier text (which is thus easier).)
			k = multiplesEnd;
			bool foundFirst = false;
			for (; k > multiplesBegin; k -= 2)
			{
				if (foundFirst)
					bodyList[k - 1] = "";
				else
				{
					if (bodyList[k - 1].Length > 0 && connectAfter[k - 2])
						bodyList[k - 1] = "";
					else
						foundFirst = true;
				}
			}
		}

		/// <summary>
		/// Replaces the note slot bodyList[j] with the visible caller, the HiddenNote anchor and
		/// any padding, adjusting the spaces of the neighbouring carriers. It returns the callee
		/// markup that begins the note text itself, or "" when the caller is hidden or the callee
		/// is turned off.
		/// </summary>
		private string BuildBodyForNote(int multiplesBegin, int j, string[] bodyList,
			string caller, string marker, string noteId, bool noteAttachedToFollowingWord)
		{
			PALog.Progress("ConvertMarkers", "noteAttachedToFollowingWord", noteAttachedToFollowingWord.ToString());
			// A note that joins the preceding word takes one trailing space away from the text
			// before it.
			if (!noteAttachedToFollowingWord &&
				bodyList[j - 1].EndsWith(" ", StringComparison.Ordinal))
			{
				bodyList[j - 1] = bodyList[j - 1].Substring(0, bodyList[j - 1].Length - 1);
			}

			PALog.Progress("ConvertMarkers", "strip space from bodyList[i-1] ", bodyList[j - 1]);
			// A note that joins the following word takes one leading space away from the text
			// after it.
			if (noteAttachedToFollowingWord &&
				bodyList[j + 1].StartsWith(" ", StringComparison.Ordinal))
			{
				bodyList[j + 1] = bodyList[j + 1].Substring(1);
			}

			string cTextWithSurroundingCode;
			string cText = "";
			bool showCaller;
			// "-" or an empty caller (from hidden numbering or untypeset notes) shows no caller
			// and no callee.
			if (caller == "-" || caller == "")
			{
				//caller hidden - no caller text
				cTextWithSurroundingCode = "";
				cText = "";
				showCaller = false;
			}
			else
			{
				showCaller = true;
				if (marker.StartsWith("x", StringComparison.Ordinal))
				{
					cTextWithSurroundingCode = "<CharStyle:crossReferenceCaller>" + caller + "<CharStyle:>";
					if (vrs["ppTypesetXRefs"] != "No")
					{
						if (!noteAttachedToFollowingWord)
						{
							// A hair space in noteCallerSpace separates the caller from the word
							// it follows. It is only added when the note does not join the
							// following word.
							cTextWithSurroundingCode = "<CharStyle:noteCallerSpace>\u200A<CharStyle:>" + cTextWithSurroundingCode;
						}
						if (vrs["ppHideXRefCallee"] == "Yes")
						{
							cText = "";
						}
						else
						{
							cText = "<CharStyle:crossReferenceCallee>" + caller + "<CharStyle:><CharStyle:crossReferenceCalleeSpace>" + Constants.NBSP_STR + "<CharStyle:>";
						}
					}
				}
				else // footnote
				{
					cTextWithSurroundingCode = "<CharStyle:noteCaller>" + caller + "<CharStyle:>";
					if (vrs["ppTypesetFNotes"] != "No")
					{
						if (!noteAttachedToFollowingWord)
						{
							cTextWithSurroundingCode = "<CharStyle:noteCallerSpace>\u200A<CharStyle:>" + cTextWithSurroundingCode;
						}
						if (vrs["ppHideFNoteCallee"] == "Yes")
						{
							cText = "";
						}
						else
						{
							cText = "<CharStyle:footnoteCallee>" + caller + "<CharStyle:><CharStyle:footnoteCalleeSpace>" + Constants.NBSP_STR + "<CharStyle:>";
						}
					}
				}
			}

			PALog.Progress("ConvertNotes", "callerText", cTextWithSurroundingCode);
			PALog.Progress("ConvertNotes", "calleeText", cText);

			String padding = "";
			if (noteAttachedToFollowingWord)
			{
				if (!showCaller)
				{
					padding = "";
				}
				else if (!Regex.IsMatch(bodyList[j + 1], bolSpace))
				{
					padding = "<CharStyle:noteCallerSpace>\u200A<CharStyle:>";
				}

				string joinChar;
				// A word joiner is placed before the caller only for the first note of a chain
				// with a visible callee, when the preceding text ends with "\v N" or with a
				// chapter line followed optionally by an \s heading and an opening \p.
				// Paragraph-marker endings and all other cases get nothing.
				if (multiplesBegin < j)
				{
					joinChar = "";
				}
				else if (string.IsNullOrEmpty(cText))
				{
					joinChar = "";
				}
				else if (EndsWithParagraphMarkerRegex.IsMatch(bodyList[j - 1]))
				{
					joinChar = "";
				}
				else if (Regex.IsMatch(bodyList[j - 1], @"\\v \S+$") || Regex.IsMatch(bodyList[j - 1], @"\\c \d+[\r\n]+(\\s [^\r\n]+?[\r\n]+)?(\\p )?$"))
				{
					joinChar = @"<CharStyle:wordJoiner>" + Constants.WORD_JOINER + @"<CharStyle:>";
					PtxUtils.ErrorUtils.FirstTimeTraceFail("CreateInDesignTaggedText line 1428");
				}
				else
				{
					joinChar = "";
				}

				cTextWithSurroundingCode = joinChar + cTextWithSurroundingCode;
			}
			else if (!showCaller)
			{
				cTextWithSurroundingCode = "";
				// When the caller is hidden and the carrier before it was emptied as part of a
				// chain, the thin space left on the previous note's slot is removed.
				if (j > 1 && bodyList[j - 1] == "")
				{
					//Remove end space if there is one
					bodyList[j - 2] = bodyList[j - 2].EnsureNotEndsWith(Constants.THIN_SPACE_STR, StringComparison.Ordinal);
				}
			}
			// The HiddenNote data is "Note:" plus the key's leading letters plus the key, for
			// example "Note:ef:ef0002". The breaking flag is set when the note does not join the
			// following word.
			bodyList[j] = cTextWithSurroundingCode +
							FormatConditionalText("HiddenNote", "Note:" + Regex.Match(noteId, "[a-z]*")?.ToString() + ":" + noteId, !noteAttachedToFollowingWord) +
							padding;
			PALog.Progress("ConvertMarkers", "bodyList[j] 1", bodyList[j]);

			// A visible caller followed by an empty carrier gets a thin space.
			if (j + 1 < bodyList.Length && bodyList[j + 1].Length == 0)
			{
				if (showCaller)
				{
					// A thin space keeps the note reference and the text that follows
					// from merging together with an abutting conditional text.
					bodyList[j] += Constants.THIN_SPACE_STR;
				}
			}
			PALog.Progress("ConvertMarkers", "bodyList[j] 2", bodyList[j]);
			return cText;
		}

		/// <summary>
		/// \fm…\fm* runs get a hair space in noteCallerSpace before them. The split then isolates
		/// \f…\f* and \x…\x* notes. \b after the letter keeps \fr, \fe, \xo and similar markers
		/// from being taken as note starts. Singleline mode lets a note span lines.
		/// </summary>
		private static string[] MakeTextAndNoteList(string text)
		{
			text = Regex.Replace(text, @"((\\fm.*?\\fm\*))",
				"<CharStyle:noteCallerSpace>\u200A<CharStyle:>$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 1", text);

			List<string> noteMarkerList = new List<string>();
			noteMarkerList.Add(@"\\f\b.*?\\f\*");
			noteMarkerList.Add(@"\\x\b.*?\\x\*");
			string noteMarkerString = "(?s)(" + string.Join("|", noteMarkerList) + ")";
			// split the carrier text that contains all the notes from the notes themselves
			return Regex.Split(text, noteMarkerString); //The Split output will be an array of even elements being the carrier text, allternating with odd elements which will be the notes.
		}

		/// <summary>
		/// Group 2 is the reference text between the fr or xo tags. Without the chapter–verse
		/// separator, only the verse numbers are localized, and only when there are more than 150
		/// localized verse numbers. With the separator, "3:16-18" gives chapter "3" and verse
		/// "16-18", each localized separately, and the separator is kept.
		/// </summary>
		private string ConvertNoteReference(Match m)
		{
			string refSep;
			if (m.Groups[2].Value.Contains(vrs["ppRunningHeaderChapterVerseSeparator"]))
			{
				refSep = vrs["ppRunningHeaderChapterVerseSeparator"];
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "refSep", refSep);
			}
			else
			{
				if (verseNumbers.Length > 150)
					return m.Groups[1].Value + LocalizedVerseNumber(m.Groups[2].Value) + m.Groups[3].Value;
				return m.Groups[0].Value;
			}

			string[] parts = m.Groups[2].Value.Split(new[] { refSep }, StringSplitOptions.None);
			string chapterNumber = parts[0];
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "chapterNumber 1", chapterNumber);
			string verseNumber = parts[1];
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "verseNumber 1", verseNumber);
			string postNumber = "";
			if (parts.Length > 2)
			{
				// The rest after chapter, one separator character and verse is kept as postNumber.
				postNumber = m.Groups[2].Value.Substring(chapterNumber.Length + verseNumber.Length + 1);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "postNumber", postNumber);
			}

			if (chapterNumbers.Length > 150)
			{
				chapterNumber = LocalizedChapterNumber(chapterNumber);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "chapterNumber 2", chapterNumber);
			}

			if (verseNumbers.Length > 150)
			{
				verseNumber = LocalizedVerseNumber(verseNumber);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "verseNumber 2", verseNumber);
			}

			return m.Groups[1].Value + chapterNumber + refSep + verseNumber + postNumber + m.Groups[3];
		}

		/// <summary>
		/// In study Bible text, a note slot ends with " &lt;key letters&gt;&lt;number&gt;\f*", for
		/// example " esb12\f*". The key is padded to four digits and looked up in allNotes, whose
		/// entries have the form "key|callee|text". On success, text is "key|" plus the note text,
		/// and literal "\r\n" escapes become line breaks again. On failure, the slot is reported
		/// and dropped.
		/// </summary>
		private static bool GetSBNoteInfo(string noteText, Dictionary<string, string> allNotes, out string marker,
			out string caller, out string noteKey, out string text, out int noteIdNumber)
		{
			Match m = Regex.Match(noteText, @"(?s) ([^\s\d\\]+)(\d+)\\f\*");
			if (m.Success)
			{
				marker = m.Groups[1].Value;
				noteIdNumber = Convert.ToInt16(m.Groups[2].Value);
				m = Regex.Match(allNotes[marker + noteIdNumber.ToString("D4", CultureInfo.InvariantCulture)],
					@"(?s)(^.+?\|)(.*?)\|(.+?$)");
				if (m.Groups.Count <= 1)
				{
					PALog.Warning($"Empty note has been ignored: \"{noteText}\".",
						string.Format(Localizer.Str("Empty note has been ignored: \"{0}\"."),noteText));
					caller = "";
					text = "";
					noteKey = "";
					return false;
				}
				caller = m.Groups.Count > 1 ? m.Groups[2].Value : "";
				text = m.Groups[1].Value + m.Groups[3].Value;
				if (string.IsNullOrEmpty(marker) && noteIdNumber < 0)
				{
					PALog.Warning($"Problem parsing note: \"{noteText}\".", 
						string.Format(Localizer.Str("Problem parsing note: \"{0}\"."),noteText));
					text = "";
					noteKey = "";
					return false;
				}
				noteKey = allNotes[marker + noteIdNumber.ToString("D4", CultureInfo.InvariantCulture)];
				text = Regex.Replace(text, @"\\r\\n", "\r\n");
				noteKey = noteKey.Split('|')[0];
				return true;
			}
			marker = "";
			noteIdNumber = -1;
			caller = "";
			text = "";
			noteKey = "";
			return false;
		}

		/// <summary>
		/// Each ppSBNotes line such as "f3 \f + \fr 1:2 \ft Text\f*" gives key "f0003". For "esb"
		/// keys, everything after the first marker is text. For other keys, the first token after
		/// the marker is the callee ("+") and the rest is text. Then "\f " markers and one final
		/// closing marker are removed, leaving "\fr 1:2 \ft Text".
		/// </summary>
		private static void ParseSBNote(string note, out string noteKey, out string noteText, out string noteCallee)
		{
			noteKey = "";
			noteText = "";
			noteCallee = "";
			Match m = Regex.Match(note, @"(?s)(^[^\d]+)([\d]+)(.*)");
			if (m.Success)
			{
				noteKey = m.Groups[1].Value + Convert.ToInt16(m.Groups[2].Value).ToString("D4", CultureInfo.InvariantCulture);
				if (noteKey.StartsWith("esb", StringComparison.Ordinal))
				{
					Match ml = Regex.Match(m.Groups[3].Value, @"^\s*?\\\S+? (.*)");
					noteText = ml.Success ? ml.Groups[1].Value : m.Groups[3].Value;
				}
				else
				{
					Match ml = Regex.Match(m.Groups[3].Value, @"^\s*?\\\S+? (\S+?)( .*)");
					if (ml.Success)
					{
						noteCallee = ml.Groups[1].Value;
						noteText = ml.Groups[2].Value;
					}
					else
					{
						noteText = m.Groups[3].Value;
					}
				}
				// Removes the note's own opening marker wherever it appears in the text, followed
				// by whitespace, using the key letters from group 1.
				noteText = Regex.Replace(noteText.Trim(), @"\\" + m.Groups[1].Value + @"\s+", "");
				noteText = Regex.Replace(noteText, @"(.+?)(\\\w+\*)$", "$1");
			}
		}

		/// <summary>
		/// Study Bible notes come from ppSBNotes rather than from the body. The body holds only
		/// keyed slots, which are matched to the stored notes. Otherwise the flow matches
		/// ConvertNotes, plus tables, figures inside sidebar notes and paragraph styles inside
		/// notes. illustrationCounter is shared with the body's figures so illustration ids stay
		/// unique.
		/// </summary>
		private string ConvertSBNotes(string text, string bookId, ref int illustrationCounter)
		{
			text = Regex.Replace(text, @"\\rem\s.*?\n", "");
			string[] sbNotes = vrs["ppSBNotes"].Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
			var allNotes = new Dictionary<string, string>();
			foreach (var noteString in sbNotes)
			{
				ParseSBNote(noteString, out string noteKey, out string noteText, out string noteCallee);
				if (noteKey != "")
				{
					noteText = paHyphenate.Hyphenate(noteText, vrs, true);
					// Notes are hyphenated before they are stored. A repeated key makes
					// Dictionary.Add throw.
					allNotes.Add(noteKey, noteKey + "|" + noteCallee + "|" + noteText);
				}
			}
			string[] bodyList = MakeTextAndNoteList(text);
			//Record where multiple notes in a row begin and end.
			int multiplesBegin = 0;
			int multiplesEnd = 0;
			bool[] connectBefore = new bool[bodyList.Length];
			bool[] connectAfter = new bool[bodyList.Length];
			for (int j = 1; j < bodyList.Length; j += 2)
			{
				DiscoverConsecutiveNotes(j, bodyList, ref multiplesBegin, ref multiplesEnd, connectBefore, connectAfter);
				// The out parameter writes the noteIdNumber field directly.
				if (!GetSBNoteInfo(bodyList[j], allNotes, out string marker, out string caller, out string noteKey, out string noteText, out noteIdNumber))
				{
					bodyList[j] = "";
					continue;
				}

				caller = GenerateCaller(caller, marker);
				string cText = BuildBodyForNote(multiplesBegin, j, bodyList, caller, marker, noteKey, connectAfter[j] && !connectBefore[j]);

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 1", noteText);
				noteText = noteText.TrimEnd();
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 2", noteText);
				noteText = ConvertSBNotesTables(noteText);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 3", noteText);
				// The note text begins with its key ("esb0003|…" or "ef0001|…"), so these prefix
				// checks select sidebar and extended-footnote notes.
				if (noteText.StartsWith("esb", StringComparison.Ordinal) && BreakingChanges.GetValue(vrs, BreakingChangesEnum.IllustrationsInSidebars))
					noteText = ConvertFigs(noteText, bookId, ref illustrationCounter); //allow inline figure in sidebars
				if (noteText.StartsWith("ef", StringComparison.Ordinal) && BreakingChanges.GetValue(vrs, BreakingChangesEnum.IllustrationsInSidebars))
					noteText = ConvertFigs(noteText, bookId, ref illustrationCounter); //allow inline figure in sidebars
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 4", noteText);
				noteText = ConvertGlossaryCallers(noteText);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 5", noteText);
				noteText = ConvertCharacterStyleMarkers(noteText);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 6", noteText);
				noteText = ConvertSBNoteParagraphStyles(noteText);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 7", noteText);
				// The replacement text is read literally, so each real line break becomes the four
				// characters "\r\n". The note then stays on one line of NotesText; GetSBNoteInfo
				// turns them back into line breaks.
				noteText = Regex.Replace(noteText, @"\r\n", @"\r\n");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 8", noteText);
				// The callee markup is inserted right after the key's "|".
				noteText = Regex.Replace(noteText, @"(.+?\|)(.*)", @"$1" + cText + "$2");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 9", noteText);
				// With NoteEndSpace, cross references only get no-break spaces and no note gets an
				// end space; without it, cross references and notes not on a new line get a
				// noteEndSpace run.
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.NoteEndSpace))
				{
					if (marker == "x")
					{
						noteText = noteText.Replace(" ", Constants.NBSP_STR);
					}
				}
				else if (marker == "x")
				{
					noteText = noteText.Replace(" ", Constants.NBSP_STR);
					noteText += "<CharStyle:noteEndSpace> <CharStyle:>";
				}
				else if (vrs["ppNoteOnNewline"] == "No")
				{
					noteText += "<CharStyle:noteEndSpace> <CharStyle:>";
				}

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 10", noteText);
				foreach (string markerName in TaggedTextUtilities.XT_MARKERS)
				{
					noteText = Regex.Replace(noteText, @"(<CharStyle:" + markerName + @">)(.+?)(<CharStyle:>)",
						ConvertXtSpaces);
				}
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 11", noteText);
				if ((vrs["ppFNoteIncludeReference"] == "No" && marker == "f") ||
					(vrs["ppEFNoteIncludeReference"] == "No" && marker == "ef"))
					noteText = Regex.Replace(noteText, @"<CharStyle:fr>(.*?)<CharStyle:>",
						FormatConditionalText("HiddenMarker", @"Marker:fr:$1", false));
				else
					noteText = Regex.Replace(noteText, @"(<CharStyle:fr>)(.*?)(<CharStyle:>)", ConvertNoteReference);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 12", noteText);
				noteText = Regex.Replace(noteText, @"(<CharStyle:xo>)(.*?)(<CharStyle:>)", ConvertNoteReference);

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 13", noteText);
				if (noteText.Contains("<CharStyle:xop>"))
				{
					noteText = Regex.Replace(noteText, @"<CharStyle:xo>(.*?)<CharStyle:>",
						FormatConditionalText("HiddenMarker", "Marker:xo:$1", false));
				}

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 14", noteText);
				noteText =
					noteText.Replace("<", @"\<")
							.Replace(">", @"\>");

				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 15", noteText);
				noteText = noteText.Replace("(?!=\r\n)(\\<ParaStyle)",
				@"\\r\\n$1");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "noteText 16", noteText);
				inDesignStylesheet.MarkUsedSBNoteMarkers(noteText);
				NotesText = NotesText + noteText + "\r\n";
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "notesText 17", NotesText);
			}

			return string.Join("", bodyList);
		}

		/// <summary>
		/// U+FFFF marks each line start, including one added before every "&lt;ParaStyle:fp&gt;"
		/// that lacks it. Each remaining "\marker" is then converted to a paragraph style, and the
		/// marks are turned back into CRLF. Character markers have already been converted by this
		/// point, so what remains are paragraph markers.
		/// </summary>
		private string ConvertSBNoteParagraphStyles(string text)
		{
			// Mark the start of lines with an invisible character so I know where they started
			var result = Regex.Replace(text, @"(\r\n)", "\uFFFF");
			//Make sure that every line starts that way, even the first line of a note which doesn't start with the newline characters that have just been changed above
			result = Regex.Replace(result, "([^\uFFFF])(<ParaStyle:fp>)", @"$1"+"\uFFFF"+"$2");
			result = Regex.Replace(result, @"\\([\w-]+)\s*", ConvertSBNoteParagraphStyle);
			result = Regex.Replace(result, "\uFFFF", "\r\n");
			return result;
		}

		private string ConvertSBNoteParagraphStyle(Match m)
		{
			string marker = m.Groups[1].Value;
			inDesignStylesheet.CheckParaStyle(marker);
			return "<ParaStyle:" + marker + ">";
		}

		/// <summary>
		/// Footnotes and cross references are set inline in parentheses, using the "Inline
		/// Footnote" style. The fr reference and all inner character styles are removed from them.
		/// After a verse number, the leading whitespace after a run of "-"-caller notes is removed,
		/// except when a \c or \v follows. A whitespace-only carrier after any note is emptied.
		/// </summary>
		private string ConvertNotesChineseInline(string text)
		{
			string[] bodyList = Regex.Split(text, @"(?s)((?:\\f\s.*?\\f\*|\\x\s.*?\\x\*))");
			for (int j = 1; j < bodyList.Length; j += 2)
			{
				string letterInNoteBeforeChain = Regex.Match(bodyList[j - 1], @"\\v\s+\S+\s*$").Value;
				string letterInNoteAfterChain = Regex.Match(bodyList[j + 1], @"^\s*\\[cv]").Value;
				if (letterInNoteBeforeChain != "" && letterInNoteAfterChain == "")
				{
					for (int k = j; k + 1 < bodyList.Length; k += 2)
					{
						SplitNote(bodyList[k], out string marker, out string caller, out string noteText);
						if (caller != "-")
						{
							break;
						}
						else
						{
							bodyList[k + 1] = bodyList[k + 1].TrimStart();
							if (bodyList[k + 1] != "")
							{
								break;
							}
						}
					}
				}
				SplitNote(bodyList[j], out string marker1, out string caller1, out string noteText1);
				inDesignStylesheet.CheckParaStyle(marker1);
				noteText1 = Regex.Replace(noteText1, @"\s*\n", " ");
				noteText1 = Regex.Replace(noteText1, @"\\(f|x)\*", "");
				noteText1 = Regex.Replace(noteText1, @"\\fr [^\\]*", "");
				noteText1 = noteText1.TrimEnd();
				noteText1 = ConvertCharacterStyleMarkers(noteText1);
				noteText1 = Regex.Replace(noteText1, @"<CharStyle:[^>]*>", "");
				bodyList[j] = "（<CharStyle:Inline Footnote>" + noteText1 + "<CharStyle:>）";
				if (j + 1 < bodyList.Length && bodyList[j + 1].Trim() == "")
				{
					bodyList[j + 1] = "";
				}
				inDesignStylesheet.MarkUsedMarkers(bodyList[j]);
			}

			return string.Join("", bodyList);
		}

		/// <summary>
		/// Each \fig…\fig* becomes a HiddenIllustration condition holding "id|caption|attributes",
		/// with an id such as "i0003" (or "iGEN0003" with AppendedBookIllustrations). The counter
		/// also advances for figures rejected as invalid. Figures right after a verse number have
		/// the whitespace after them removed, through consecutive figures.
		/// </summary>
		private string ConvertFigs(string text, string bookId, ref int illustrationCounter)
		{
			string[] figs = Regex.Split(text, @"(?s)(\\fig .*?\\fig\*)");
			for (int j = 1; j < figs.Length; j += 2)
			{
				if (Regex.Match(figs[j - 1], @"\\v\s+\S+\s*$").Success)
				{
					for (int k = j; k + 1 < figs.Length; k += 2)
					{
						figs[k + 1] = figs[k + 1].TrimStart();
						if (!string.IsNullOrEmpty(figs[k + 1]))
						{
							break;
						}
					}
				}
				string body = figs[j];
				//replace carriage returns with spaces
				body = Regex.Replace(body, @"\s*\n", " ");
				string illustrationId;
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.AppendedBookIllustrations))
					illustrationId = $"i{bookId}{illustrationCounter:D4}" + "|";
				else
					illustrationId = $"i{illustrationCounter:D4}" + "|";
				illustrationCounter++;
				// Removes both "\fig" and "\fig*", leaving "Caption|attributes".
				body = Regex.Replace(body, @"\\(fig)\**", "");
				body = body.Trim();
				string text1 = illustrationId + body;
				string[] chunks = text1.Split('|');
				// The body must contain exactly one "|", so that adding the id gives three pieces.
				if (chunks.Length != 3)
				{
					PALog.Warning($"Invalid illustration: \"{figs[j]}\"",
						string.Format(Localizer.Str("Invalid illustration: \"{0}\""),figs[j]));
				}
				else
				{
					if (chunks[1].Contains(@"\"))
					{
						string firstRun = chunks[1];
						// Here we have to precess character styles 'cause the caption is in the
						// middle of a string
						firstRun = ConvertCharacterStyleMarkers(firstRun);
						// The caption's character style tags are escaped so they stay literal
						// inside the condition's data.
						firstRun = Regex.Replace(firstRun, @"<Char(.+?)>", @"\<Char$1\>"); //avoid undoing tags
						chunks[1] = firstRun;
						text1 = string.Join("|", chunks);
					}

					figs[j] = FormatConditionalText("HiddenIllustration", "Illustration::" + text1, false);
				}
			}

			return string.Join("", figs);
		}

		/// <summary>
		/// Handles one character marker, optionally written with a leading "word+" prefix that is
		/// kept in the style name. Text before the last "|" stays visible in that style; text after
		/// it moves into a HiddenAttribute condition "Attribute:marker:…". Spans are matched within
		/// one line only.
		/// </summary>
		private string HideMarkers(string text, string marker)
		{
			string[] parts = Regex.Split(text, @"(\\(?:\w+\+)?" + marker + @" .*?\\(?:\w+\+)?" + marker + @"\*)");
			for (int j = 1; j < parts.Length; j += 2)
			{
				if (parts[j].Contains("|"))
				{
					var rx = Regex.Match(parts[j],
						@"\\(\w+\+)?" + marker + @" (.*)\|(.*)\\(\w+\+)?" + marker + @"\*");
					var data = "Attribute:" + marker + ":" + rx.Groups[3].Value;
					parts[j] = "<CharStyle:" + rx.Groups[1].Value + marker + ">" + rx.Groups[2].Value +
							   "<CharStyle:>" +
							   FormatConditionalText("HiddenAttribute", data, false);
				}
				else
				{
					var rx = Regex.Match(parts[j],
						@"\\(\w+\+)?" + marker + @" (.*)\\(\w+\+)?" + marker + @"\*");
					if (rx.Success)
						parts[j] = "<CharStyle:" + rx.Groups[1].Value + marker + ">" + rx.Groups[2].Value +
								   "<CharStyle:>";
				}
			}

			return string.Join("", parts);
		}

		/// <summary>
		/// A milestone such as "\qt-s |sid="a"\*" becomes a HiddenMilestone condition with the data
		/// "Milestone:qt-s:|sid="a"". Group 1 stops at a space, "|" or backslash.
		/// </summary>
		private string ConvertMilestones(string text, string milestone)
		{
			string[] parts = Regex.Split(text, @"(\\" + milestone + @"[^\\]*\\\*)");
			for (int j = 1; j < parts.Length; j += 2)
			{
				Match m = Regex.Match(parts[j], @"\\([^\\ \|]*) ([^\\]*)\\\*");
				string data = "Milestone:" + m.Groups[1].Value + ":" + m.Groups[2].Value;
				parts[j] = FormatConditionalText("HiddenMilestone", data, false);
			}

			return string.Join("", parts);
		}

		private string ConvertRuby(string text)
		{
			return Regex.Replace(text, @"\\rb ([^|]*)\|([^\\]*)\\rb\*", ConvertSingleRuby);
		}

		/// <summary>
		/// Group 1 is the base text and group 2 the gloss. With one colon-separated gloss per base
		/// character, "AB|x:y" gives A with ruby x and B with ruby y, and an empty gloss from "::"
		/// leaves its character bare. Otherwise the whole base gets one ruby, with a warning when
		/// the counts differ. RubyWorkAround writes HiddenRuby conditions instead of cRuby tags.
		/// Start and end conditions wrap the result.
		/// </summary>
		private string ConvertSingleRuby(Match m)
		{
			string ruby = m.Groups[2].Value;
			string baseText = m.Groups[1].Value;
			string[] rubyChunks = ruby.Split(':');
			bool correctLength = rubyChunks.Length == baseText.Length;
			string body = "";
			if (rubyChunks.Length == 1 || !correctLength)
			{
				if (!correctLength)
					PALog.Warning($"Ruby string \"{ruby}\" does not have the right number of colons for the text \"{baseText}\".", 
						string.Format(Localizer.Str("Ruby string \"{0}\" does not have the right number of colons for the text \"{1}\"."), ruby, baseText));
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.RubyWorkAround))
					body += FormatConditionalText("HiddenRuby", "Ruby:" + baseText.Length + ":" + ruby, false) + baseText;
				else
					body += "<cRuby:1><cRubyString:" + ruby + ">" + baseText + "<cRubyString:><cRuby:>";
			}
			else
			{
				for (int k = 0; k < rubyChunks.Length; k++)
				{
					if (rubyChunks[k] == "")  //i.e. multiple consecutive colons
						body += baseText[k];
					else if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.RubyWorkAround))
						body += $"{FormatConditionalText("HiddenRuby", "Ruby:1:" + rubyChunks[k], false)}{baseText[k]}";
					else
						body += $"<cRuby:1><cRubyString:{rubyChunks[k]}>{baseText[k]}<cRubyString:><cRuby:>";
				}
			}

			return FormatConditionalText("HiddenRuby", "Ruby:Markup:Start", false) + body +
				   FormatConditionalText("HiddenRuby", "Ruby:Markup:End", false);
		}

		/// <summary>
		/// Marks the condition as used, so its definition is written into the stylesheet, and
		/// formats the conditional text using this job's breaking-change settings.
		/// </summary>
		private string FormatConditionalText(string conditionName, string data, bool breaking)
		{
			inDesignStylesheet.ConditionDefinitions[conditionName].Used = true;
			return TaggedTextUtilities.FormatConditionalText(conditionName, data, new BreakingChanges(vrs), breaking, false);
		}

		private string FormatConditionalParagraph(string conditionName, string paraStyle, string data)
		{
			inDesignStylesheet.ConditionDefinitions[conditionName].Used = true;
			return TaggedTextUtilities.FormatConditionalParagraph(conditionName, paraStyle, data, false);
		}

		/// <summary>
		/// The first pass handles \w (optionally followed by "+name"): a caller is added before the
		/// word when the text before it is not empty, and after it when the text after it is not
		/// empty. Adjacent \w runs therefore share one caller before and one after. The second pass
		/// handles the "name+w" form, which always gets both callers. Text after "|" becomes a
		/// HiddenAttribute.
		/// </summary>
		protected string ConvertGlossaryCallers(string text)
		{
			string glossaryCaller = vrs["ppGlossaryCaller"];
			string glossaryCallerAfter = vrs["ppGlossaryCallerAfter"];
			string[] glossaryArray = Regex.Split(text, @"(\\w(?:\+\w+)? .*?\\w(?:\+\w+)?\*)");
			for (int j = 1; j < glossaryArray.Length; j += 2)
			{
				string cText = "";
				Match m;
				if (glossaryArray[j].Contains("|"))
				{
					m = Regex.Match(glossaryArray[j],
						@"\\w(\+\w+)? (.*)\|(.*)\\w(\+\w+)?\*");
				}
				else
				{
					m = Regex.Match(glossaryArray[j],
							@"\\w(\+\w+)? (.*)\\w(\+\w+)?\*");
				}

				if (j < 2 || glossaryArray[j - 1] != "")
				{
					if (glossaryCaller != "")
						cText = "<CharStyle:glossaryCaller" + m.Groups[1].Value + ">" + glossaryCaller + "<CharStyle:>";
				}

				cText = cText + "<CharStyle:w" + m.Groups[1].Value + ">" + m.Groups[2].Value + "<CharStyle:>";
				if (j > glossaryArray.Length - 2 || glossaryArray[j + 1] != "")
				{
					if (glossaryCallerAfter != "")
						cText = cText + "<CharStyle:glossaryCaller" + m.Groups[1].Value + ">" + glossaryCallerAfter +
								"<CharStyle:>";
				}
				if (glossaryArray[j].Contains("|"))
				{
					cText += FormatConditionalText("HiddenAttribute","Attribute:w:" + m.Groups[3].Value, false);
				}

				glossaryArray[j] = cText;
			}
			glossaryArray = Regex.Split(string.Join("", glossaryArray),
				@"(\\(?:\w+\+)w .*?\\(?:\w+\+)w\*)"); // some glossary words are produced (wrongly) using \ecw
			for (int j = 1; j < glossaryArray.Length; j += 2)
			{
				string cText = "";
				Match m;
				if (glossaryArray[j].Contains("|"))
				{
					m = Regex.Match(glossaryArray[j],
					@"\\(\w+\+)?w (.*)\|(.*)\\(\w+\+)?w\*");
				}
				else
				{
					m = Regex.Match(glossaryArray[j],
					@"\\(\w+\+)?w (.*)\\(\w+\+)?w\*");
				}

				if (glossaryCaller != "")
				{
					cText = "<CharStyle:" + m.Groups[1].Value + "glossaryCaller>" + glossaryCaller + "<CharStyle:>";
				}

				cText = cText + "<CharStyle:" + m.Groups[1].Value + "w>" + m.Groups[2].Value + "<CharStyle:>";
				if (glossaryCallerAfter != "")
				{
					cText = cText + "<CharStyle:" + m.Groups[1].Value + "glossaryCaller>" + glossaryCallerAfter +
							"<CharStyle:>";
				}
				if (glossaryArray[j].Contains("|"))
				{
					cText += FormatConditionalText("HiddenAttribute","Attribute:w:" + m.Groups[3].Value, false);
				}
				glossaryArray[j] = cText;
			}

			return string.Join("", glossaryArray);
		}

		/// <summary>
		/// Used with LeaveSpacesInCharacterStyles. A verse that opens a line joins the previous
		/// line. Text pieces between paragraph or character markers have their runs of whitespace
		/// collapsed, and every paragraph marker after the first starts a new line. Trailing
		/// whitespace and trailing \b markers are dropped, and one CRLF is added at the end.
		/// </summary>
		private string RemoveExtraWhiteSpace(string text)
		{
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 1", text);
			// This copy keeps AddRange from changing the cached ParagraphMarkers list.
			var markers = new List<string>(ParagraphMarkers);
			markers.AddRange(CharacterMarkers);
			string markerPattern = ("(?:" + string.Join("|", markers) + ")").Replace("+", @"\+");
			string result = text.Replace("\r\n\\v ", " \\v ");
			string[] parts = Regex.Split(result, @"(\\" + markerPattern + @"\s)");
			for (int j = 2; j < parts.Length; j += 2)
			{
				string thisPart = parts[j];
				if (thisPart.EndsWith("\r\n", StringComparison.Ordinal))
					thisPart = thisPart.Substring(0, thisPart.Length - 2);
				// When a marker's trailing \s took the "\r" of a CRLF, the "\r" is removed from
				// the marker and the "\n" from the text, so the line break does not become a
				// space.
				if (thisPart.StartsWith("\n", StringComparison.Ordinal) && parts[j - 1].EndsWith("\r", StringComparison.Ordinal))
				{
					parts[j - 1] = parts[j - 1].Substring(0, parts[j - 1].Length - 1);
					thisPart = thisPart.Substring(1);
				}
				thisPart = Regex.Replace(thisPart, @"\s\s+", " ");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "thisPart", thisPart);
				parts[j] = thisPart;
			}
			for (int j = 3; j < parts.Length; j += 2)
			{
				string marker = parts[j].Split(' ')[0];
				if (ParagraphMarkers.Contains(marker.Substring(1)))
				{
					parts[j] = "\r\n" + parts[j];
					// A paragraph marker with no following text ends with a space.
					if (!parts[j].Contains(' ') && string.IsNullOrEmpty(parts[j + 1]))
						parts[j] = parts[j].TrimEnd() + " ";
					parts[j - 1] = parts[j - 1].EnsureNotEndsWith(" ", StringComparison.Ordinal);
				}
			}
			result = string.Join("", parts);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 2", result);
			result = Regex.Replace(result, @"(\s|\\b)+$", "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 3", result);
			result += "\r\n";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "text 4", result);
			return result;
		}

		/// <summary>
		/// Older whitespace handling, used without LeaveSpacesInCharacterStyles. Only paragraph
		/// markers split the text, and each text piece is collapsed and also trimmed, which removes
		/// spaces at the edges of character-style text too. Each paragraph marker after the first
		/// starts a new line and is followed by a space when text follows.
		/// </summary>
		private string RemoveExtraWhiteSpaceOld(string text)
		{
			PALog.Progress("RemoveExtraWhiteSpace", "text 1", text);
			var markers = ParagraphMarkers;
			string markerPattern = "(?:" + string.Join("|", markers) + ")";
			string[] parts = Regex.Split(text, @"(\\" + markerPattern + @"\s)");
			for (int j = 0; j < parts.Length; j += 2)
			{
				parts[j] = Regex.Replace(parts[j], @"\s\s+", " ");
				parts[j] = parts[j].Trim();
				PALog.Progress("RemoveExtraWhiteSpace", "parts[j]", parts[j]);
			}
			for (int j = 3; j < parts.Length; j += 2)
			{
				parts[j] = "\r\n" + parts[j].TrimEnd();
				if (j + 1 < parts.Length && parts[j + 1].Length > 0)
					parts[j] += " ";
			}
			text = string.Join("", parts);
			PALog.Progress("RemoveExtraWhiteSpace", "text 2", text);
			text = Regex.Replace(text, @"(\s|\\b)+$", "");
			text += "\r\n";
			return text;
		}

		/// <summary>
		/// Emits the paragraph style tag. When the style has space before (and is not \b), an
		/// enableColTopExtraSpace paragraph is placed before it. \c and \cp qualify only when
		/// chapter numbers are headings. If ppPreserveSpaceBefore is not Yes and
		/// DisableColumnTopExtraSpace is set, a one-time registration warning is given instead.
		/// </summary>
		private string ConvertParagraphMarker(Match m, bool isPsalms)
		{
			string paraMarker = m.Groups[1].Value;
			if (lastMarkerWasSection)
			{
				if (paraMarker=="p" || paraMarker == "ip")
				{
					paraMarker = paraMarker + "_first";
				}
			}
			lastMarkerWasSection = SectionAndHeadingMarkers.Contains(paraMarker);

			inDesignStylesheet.CheckParaStyle(paraMarker);
			string spacePara = "";
			if (inDesignStylesheet.HasSpaceBefore(paraMarker) && paraMarker!="b")
			{
				if ((paraMarker!="c" && paraMarker!="cp") || IsHeadingChapterNumber(isPsalms)) //"cp" and "c" need to be exceptions for non-heading chapter numbers
				{
					if (vrs["ppPreserveSpaceBefore"] == "Yes" || !BreakingChanges.GetValue(vrs, BreakingChangesEnum.DisableColumnTopExtraSpace))
						spacePara += "<ParaStyle:enableColTopExtraSpace>\r\n";
					else if (registrationProblems.Add(paraMarker))
					{
						PALog.Warning($@"There is a potential front-to-back registration problem with the ""{paraMarker}"" paragraph style, if it ever occurs at a column top. You could consider checking ""Preserve Space before Headings at Top of Columns"".",
							string.Format(Localizer.Str(@"There is a potential front-to-back registration problem with the ""{0}"" paragraph style, if it ever occurs at a column top. You could consider checking ""Preserve Space before Headings at Top of Columns""."),
								paraMarker));
					}
				}
			}
			string result = spacePara + "<ParaStyle:" + paraMarker + ">";
			return result;
		}

		/// <summary>
		/// ParagraphMarkers returns the cached list, so the q1v–q3v additions and the sort stay in
		/// it for the rest of the run. The pattern requires whitespace, end of text or a HiddenNote
		/// tag after the name, so the alternation backtracks to the longer name and \pi is not
		/// taken as \p. CJK jobs also convert a marker directly followed by a tag.
		/// </summary>
		private string ConvertParagraphMarkers(string text, bool isPsalms)
		{
			var markers = ParagraphMarkers;
			markers.Add("q1v");
			markers.Add("q2v");
			markers.Add("q3v");
			markers.Sort((string s1, string s2) => s1.Length - s2.Length);
			string names = string.Join("|", markers);
			string pattern = @"\\(" + names + @")(?:\s|$|(?=<cConditionalText:HiddenNote>))";
			string text1 = Regex.Replace(text, pattern, m => ConvertParagraphMarker(m, isPsalms));

			if (TaggedTextUtilities.IsCJKJob(vrs))
			{
				pattern = @"\\(" + names + @")(?=<)";
				text1 = Regex.Replace(text1, pattern, m => ConvertParagraphMarker(m, isPsalms));
			}
			return text1;
		}

		private string ConvertStartMarker(Match m)
		{
			inDesignStylesheet.CheckCharStyle(m.Groups[1].Value);
			return "<CharStyle:" + m.Groups[1].Value + ">" + m.Groups[2].Value + "<CharStyle:>";
		}

		/// <summary>
		/// Character markers become "&lt;CharStyle:x&gt;text&lt;CharStyle:&gt;", where the text
		/// runs only up to the next backslash, line break or existing tag. Closing markers are then
		/// deleted, and a marker left at the very end with no text is deleted too. \cat becomes a
		/// HiddenCategory condition. Afterwards, qs, rq, litl, fp and liv runs get their special
		/// spacing or paragraph treatment.
		/// </summary>
		private string ConvertCharacterStyleMarkers(string text)
		{
			string result = text;
			if (text.Contains(@"\cat"))
			{
				result = Regex.Replace(result, @"\\cat (.*?)\\cat\*", FormatConditionalText("HiddenCategory", "Cat:$1:", false));
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", result);
			if (cmsBegin == null)
			{
				// Every character style except \v and names starting with "|" is included, plus
				// fp, so an \fp paragraph's text is captured here and changed into a ParaStyle
				// further down.
				var mks = scrStylesheet.Tags.Where(t => t.StyleType == ScrStyleType.scCharacterStyle && !t.Marker.StartsWith("|", StringComparison.Ordinal) && t.Marker!="v").ToList();
				var marks = mks.Select((t => t.Marker)).ToList();
				marks.Add("fp");
				var endMarkers = mks.Select((t => t.Endmarker.Replace("*",@"\*"))).ToList();
				marks.Sort(((s1, s2) => s1.Length - s2.Length));
				string markers = string.Join("|", marks).Replace("+",@"\+");
				string pattern1 = @"\\(" + markers + @")$";
				// U+FFFF is excluded from the text run because existing "<CharStyle:" tags are
				// temporarily replaced by it, so a new run stops at an existing tag.
				markers = @"\\(" + markers + @")\s([^\\\r\n" + "\uFFFF" + @"]*)";
				cmsBegin = new Regex(markers);
				cmsFinal = new Regex(pattern1);
				endMarkers.Sort(((s1, s2) => s1.Length - s2.Length));
				markers = string.Join("|", endMarkers).Replace("+", @"\+");
				markers = @"\\(" + markers + @")";
				cmsEnd = new Regex(markers);
			}
			result = result.Replace("<CharStyle:", "\uFFFF");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", result);
			// liv1, liv2 and so on are defined on demand, each based on liv.
			foreach (Match m in Regex.Matches(result, @"\\(liv[0-9]+)\s"))
			{
				var charStyleName = m.Groups[1].Value;
				if (!inDesignStylesheet.CharStyles.ContainsKey(charStyleName))
				{
					TaggedTextStyle charStyle = TaggedTextStyle.Create("<DefineCharStyle:" + charStyleName + @"=<BasedOn:liv>>");
					inDesignStylesheet.CharStyles[charStyleName] = charStyle;
				}
			}
			result = cmsBegin.Replace(result, ConvertStartMarker); //Change "\em text" into "<CharStyle:em>text<CharStyle:>"
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", result);
			result = result.Replace("\uFFFF", "<CharStyle:");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
			result = cmsEnd.Replace(result, "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", result);
			result = cmsFinal.Replace(result, "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 6", result);
			// Whitespace before qs and rq runs is replaced by a U+0008 character and a thin space.
			// Before litl, any amount of whitespace is replaced in the same way.
			result = Regex.Replace(result, @"\s*?(<CharStyle:(qs|rq)>[^\r\n]+)", "\u0008" + Constants.THIN_SPACE_STR + "$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 7", result);
			result = Regex.Replace(result, @"\s*(<CharStyle:litl>)", "\u0008" + Constants.THIN_SPACE_STR + "$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 8", result);
			result = Regex.Replace(result, "<CharStyle:fp>", @"<ParaStyle:fp>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 9", result);
			// Whitespace before a liv run becomes a tab.
			result = Regex.Replace(result, @"\s*(<CharStyle:liv[0-9]+>)", Constants.TAB_STR + "$1");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 10", result);
			return result;
		}

		/// <summary>
		/// Final spacing cleanup, in order. Spaces are collapsed and thin spaces doubled or placed
		/// before line ends are removed; spaces around line breaks and tabs are removed; a space is
		/// removed between a simple paragraph style tag and a verse run, before punctuation after a
		/// closing style, and after "["; a \b paragraph after a table is dropped; the text is
		/// trimmed; the character GetUSFMText inserted becomes a single space.
		/// </summary>
		private static string CleanupExtraSpaces(string text)
		{
			text = Regex.Replace(text, "  +", " ");
			text = Regex.Replace(text, "\u2009\r", "\r");
			text = Regex.Replace(text, "\u2009\u2009", "\u2009");
			text = Regex.Replace(text, " *\n *", "\n");
			text = Regex.Replace(text, " *\t *", "\t");
			text = Regex.Replace(text, "\u2009 ", " ");
			text = Regex.Replace(text, @"[\r\n]+(<ParaStyle:)", "\r\n$1");
			text = Regex.Replace(text, "(<ParaStyle:[a-z_1-9]+>) (<CharStyle:v)", "$1$2");
			text = Regex.Replace(text, @" (<CharStyle:>)([.,:;?!])", "$1$2");
			text = Regex.Replace(text, "(<cConditionalText:HiddenNote>[^<]+<cConditionalText:>)\u2009 +", "$1 ");
			text = Regex.Replace(text, @"(<TableEnd:>\r\n)<ParaStyle:b>\r\n(<ParaStyle:)", "$1$2").TrimEnd();
			text = Regex.Replace(text, @"\[ <CharStyle:v", "[<CharStyle:v");
			text = Regex.Replace(text, @" *\(<CharStyle:Inline Footnote>(.+?)<CharStyle:>\) *", "(<CharStyle:Inline Footnote>$1<CharStyle:>)");
			return Regex.Replace(text, @"\s*�\s*", " ");
		}

		/// <summary>
		/// Renames heading styles by context: io1–io4 before an ms, s or c paragraph becomes "io1
		/// last" (and so on); ms becomes "ms before s"; s, s1 or s2 after c or d becomes "s after
		/// c"; sp becomes "sp before s" or "sp after s". Except for the io case, the neighbours
		/// must be separated by an enableColTopExtraSpace paragraph. The merges run afterwards, so
		/// they include the "after c" names.
		/// </summary>
		private string ApplyHeadingContextStyles(string text)
		{
			text = Regex.Replace(text, @"(<ParaStyle:io[1234])(>.*?\r?\n)(<ParaStyle:(?:ms|s|c))", @"$1 last$2$3");
			text = Regex.Replace(text, @"(<ParaStyle:ms)(>.*?\r?\n<ParaStyle:enableColTopExtraSpace(?:_span)?>\r?\n<ParaStyle:)(mr|s|s1)(>)", @"$1 before s$2$3$4");
			text = Regex.Replace(text, @"(<ParaStyle:[cd]>.*?\r?\n<ParaStyle:enableColTopExtraSpace(?:_span)?>\r?\n<ParaStyle:)(s|s1|s2)(>)", @"$1$2 after c>");
			text = Regex.Replace(text, @"(<ParaStyle:sp)(>.*?\r?\n<ParaStyle:enableColTopExtraSpace(?:_span)?>\r?\n<ParaStyle:)(mr|s|s1|s2)(>)", @"$1 before s$2$3$4");
			text = Regex.Replace(text, @"(<ParaStyle:(?:s|s1|s2)>.*?\r?\n<ParaStyle:enableColTopExtraSpace(?:_span)?>\r?\n<ParaStyle:)(sp)(>)", @"$1$2 after s>");
			// this only merges s+r;
			text = MergeReferenceParagraphs(text);
			return text;
		}

		/// <summary>
		/// Merges reference paragraphs into the heading before them: r and sr, in either order,
		/// after s, s1 or s2 (including the "after c" forms), and mr after ms. The two-paragraph
		/// forms run first so that a single merge does not take only the first of two.
		/// "&lt;ParaStyle:s&gt;Title", line break, "&lt;ParaStyle:r&gt;(Mk 1)" becomes
		/// "&lt;ParaStyle:s&gt;Title\n&lt;CharStyle:r&gt;(Mk 1)&lt;CharStyle:&gt;".
		/// </summary>
		protected static string MergeReferenceParagraphs(string text)
		{
			text = MergeReferenceParagraph(text, "s[12]?", "r", "sr");
			text = MergeReferenceParagraph(text, "s[12]? after c", "r", "sr");
			text = MergeReferenceParagraph(text, "s[12]?", "sr", "r");
			text = MergeReferenceParagraph(text, "s[12]? after c", "sr", "r");
			text = MergeReferenceParagraph(text, "s[12]?", "r");
			text = MergeReferenceParagraph(text, "s[12]? after c", "r");
			text = MergeReferenceParagraph(text, "s[12]?", "sr");
			text = MergeReferenceParagraph(text, "s[12]? after c", "sr");
			text = MergeReferenceParagraph(text, "ms[12]?", "mr");
			return text;
		}

		private static string MergeReferenceParagraph(string text, string paraStyle, string charStyle)
		{
			// The enableColTopExtraSpace paragraph in group 2 is matched but not written back, so
			// it disappears in the merge. ".*?" does not cross lines.
			return Regex.Replace(text, @"(<ParaStyle:" + paraStyle + @">.*?)\r\n" + @"(<ParaStyle:enableColTopExtraSpace(?:_span)?>\r\n)?" + @"<ParaStyle:" + charStyle + @">([^\r\n]*)", m => CombineSpecialParas(m, charStyle));
		}

		private static string MergeReferenceParagraph(string text, string paraStyle, string charStyle1, string charStyle2)
		{
			return Regex.Replace(text, @"(<ParaStyle:" + paraStyle + @">.*?)\r\n" + @"(<ParaStyle:enableColTopExtraSpace(?:_span)?>\r\n)?" + @"<ParaStyle:" + charStyle1 + @">([^\r\n]*)\r\n" + @"(<ParaStyle:enableColTopExtraSpace(?:_span)?>\r\n)?" + @"<ParaStyle:" + charStyle2 + @">([^\r\n]*)", m => CombineSpecialParas(m, charStyle1, charStyle2));
		}

		private static string CombineSpecialParas(Match m, string charStyle)
		{
			return m.Groups[1].Value + "\n" + @"<CharStyle:" + charStyle + ">" + m.Groups[3].Value + @"<CharStyle:>";
		}

		private static string CombineSpecialParas(Match m, string charStyle1, string charStyle2)
		{
			return m.Groups[1].Value + "\n" + @"<CharStyle:" + charStyle1 + ">" +
				   m.Groups[3].Value + @"<CharStyle:>" +
				   "\n" + @"<CharStyle:" + charStyle2 + ">" + m.Groups[5].Value + @"<CharStyle:>";
		}

		/// <summary>
		/// "\t" alone or followed by a space becomes a tab followed by its text. Every other
		/// leftover marker is collected and wrapped in the "unknown" style between asterisks, so it
		/// shows in the output.
		/// </summary>
		private string ReplaceUnconvertedMarker(Match m)
		{
			var s = m.Value;
			if (s.StartsWith(@"\t ", StringComparison.Ordinal) || s == @"\t")
			{
				s = Regex.Replace(s, @"\\t\s?(.*)", "\t" + "$1");
				return s;
			}
			unconvertedMarkers.Add(s);
			return "<CharStyle:unknown>****\\" + s + "****<CharStyle:>";
		}

		private string CheckForUnconvertedMarkers(string text)
		{
			// A marker preceded by a backslash is skipped. Escaped angle brackets do not match
			// because "<" and ">" are not letters or digits.
			text = Regex.Replace(text, @"(?<!\\)\\[a-zA-Z0-9]+\*?", ReplaceUnconvertedMarker);
			return text;
		}

		///<summary>Split text into the intro (if any) and the body</summary>
		private static void ExtractIntro(string text, out string intro, out string body)
		{
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result", text);
			var delimiter = @"\c ";
			var parts = text.Split(new[] { delimiter }, 2, StringSplitOptions.RemoveEmptyEntries);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "parts 1", string.Join("--", parts));
			if (parts.Length == 1)
			{
				delimiter = "";
				parts = text.Split(new[] { @"\ie" }, 2, StringSplitOptions.RemoveEmptyEntries);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "parts 2", string.Join("--", parts));
			}

			if (parts.Length > 1)
			{
				var bits = Regex.Split(text, @"\\ie\s");
				if (bits.Length > 2)
				{
					const string message = @"There are too many {0} fields.";
					PALog.Error(string.Format(message, @"\ie"),
						string.Format(Localizer.Str(message), @"\ie"));
				}
				else if (bits.Length == 2)
				{
					parts = bits;
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "parts 3", string.Join("--", parts));
					delimiter = "";
				}

				intro = parts[0];
				// The intro ends with an "intro rule" paragraph.
				intro += "<ParaStyle:" + "intro rule" + ">" + "\r\n";
				body = delimiter + parts[1];
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 1", body);
			}
			else
			{
				intro = "";
				body = parts[0];
			}
		}

		/// <summary>
		/// For the Non-Roman Composer, line breaks are removed from the text between the first and
		/// second "DefineParaStyle" tokens. For CS5, CS5.5, CS6 and any version not starting with
		/// "CS", every "left", "right" and "center" in the sheet is capitalized, unless
		/// LeftCenterRightCapital is set.
		/// </summary>
		private string ModifyStylesheet(string stySheet)
		{
			if (vrs["ppNRComposer"] == "Non-Roman Composer")
			{
				string[] sParts = Regex.Split(stySheet, @"(DefineParaStyle)");
				sParts[2] = Regex.Replace(sParts[2], @"[\r\n]", "");
				sParts[2] += "\r\n";
				stySheet = string.Join("", sParts);
			}

			var breakingLeftCenterRightCapital = BreakingChanges.GetValue(vrs, BreakingChangesEnum.LeftCenterRightCapital);
			if (!breakingLeftCenterRightCapital)
			{
				//Convert right to Right and center to Center (CS6 accepts center but CS5 doesn't, both prefer Right):
				if (vrs["ppIDVersion"] == "CS5" ||
					vrs["ppIDVersion"] == "CS5.5" ||
					vrs["ppIDVersion"] == "CS6" ||
					vrs["ppIDVersion"].Substring(0, 2) != "CS")
				{
					stySheet = stySheet.Replace("left", "Left");
					stySheet = stySheet.Replace("right", "Right");
					stySheet = stySheet.Replace("center", "Center");
				}
			}
			return stySheet;
		}

		/// <summary>
		/// Converts one part into tagged text and writes its files to the Import folder. Source
		/// angle brackets are escaped before any tag is generated. Notes come next, then inline
		/// spans, chapter and verse numbers, tables, paragraph and character styles, cleanup and
		/// final changes. Stylesheet use is marked only after all text passes, and the stylesheet
		/// is written out after that.
		/// </summary>
		protected void ConvertMarkers(string text, string outfile, bool isPsalms, string section, string bookId)
		{
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", text);
			fNoteCallerIndex = 0;
			xRefCallerIndex = 0;

			NotesText = "";
			// Removes spaces before a line break that precedes a marker.
			string result = Regex.Replace(text, " +\n\\\\", "\n\\");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", result);
			// Line breaks not followed by a marker become spaces, so every remaining line starts
			// with a marker, as the line-based passes that follow expect.
			result = Regex.Replace(result, @"\s*\n(?!\\)", " ");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", result);
			result = result.TrimEnd() + "\r\n";

			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
			//escape angle brackets....
			result = result.Replace("<", @"\<").Replace(">", @"\>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", result);
			var ip = new Regex("\\\\id (.*?\n)");
			string condition = FormatConditionalParagraph("HiddenField", "id", @"Field:id:$1");
			// Only the first \id line is replaced, by an "mt space before" paragraph followed by a
			// hidden id field.
			result = ip.Replace(result, @"<ParaStyle:mt space before>" + "\r\n" + condition, 1);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 6", result);

			string toc1 = "";
			string toc2 = "";
			string toc3 = "";
			// The \toca1–3 values are read and their lines removed, along with \toc2 and \toc3. If
			// vrs provides any toc value, one \toc1 line holding the three values and the three
			// \toca values, tab-separated, is put in place of \toc1, after \h, or after the first
			// conditional-text closing tag. Otherwise \toc1 is removed.
			string loc1 = Regex.Match(result, @"\\toca1\s(.*?)\n").Groups[1].Value.Trim();
			string loc2 = Regex.Match(result, @"\\toca2\s(.*?)\n").Groups[1].Value.Trim();
			string loc3 = Regex.Match(result, @"\\toca3\s(.*?)\n").Groups[1].Value.Trim();
			result = Regex.Replace(result, @"\\toc[23] .*?\r\n", "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 7", result);
			result = Regex.Replace(result, @"\\toca[123]\s.*?\n", "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 8", result);

			if (vrs.TryGetValue("toc1", out string str))
				toc1 = str;
			if (vrs.TryGetValue("toc2", out str))
				toc2 = str;
			if (vrs.TryGetValue("toc3", out str))
				toc3 = str;
			if (toc1 != "" || toc2 != "" || toc3 != "")
			{
				string tocString = @"\toc1 " + toc1 + "\t" + toc2 + "\t" + toc3 + "\t" + loc1 + "\t" + loc2 + "\t" + loc3 + "\r\n";
				if (Regex.IsMatch(result, @"\\toc1 "))
				{
					result = Regex.Replace(result, @"\\toc1 .*?\r\n", tocString);
				}
				else if (Regex.IsMatch(result, @"\\h "))
				{
					result = Regex.Replace(result, @"(\\h .*?\r\n)", "$1" + tocString);
				}
				else
				{
					result = Regex.Replace(result, @"(\r\n<cConditionalText:>)(.*?\r\n)", "$1" + tocString + "$2");
				}
			}
			else
			{
				result = Regex.Replace(result, @"\\toc1 .*?\r\n", "");
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 9", result);

			result = Regex.Replace(result, @"\\(ide|restore|rem)\s.*?\n", "");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 10", result);

			//get book type
			var parts = Regex.Split(result, @"(\\h .*\n)");
			string bookname;
			if (parts.Length > 1)
			{
				// The header file shows the \h text without its marker, or the book id when there
				// is no \h.
				bookname = parts[1].Substring(3).Trim();
				bookname = "<ParaStyle:head>" + bookname;
			}
			else
			{
				bookname = "<ParaStyle:head>" + bookId;
			}

			// This illustration counter is shared by sidebar figures in ConvertSBNotes and body
			// figures in ConvertFigs, starting at 1.
			int p = 1;
			noteIdNumber = 1;
			if ((vrs["ppFNoteNumbering"] == "Chapter") ||
				(vrs["ppEFNoteNumbering"] == "Chapter") ||
				(vrs["ppXRefNumbering"] == "Chapter"))
			{
				// When any note type numbers by chapter, notes are converted one "\c " piece at a
				// time, with those callers reset at each piece. Pieces starting with a digit get
				// their "\c " back. noteIdNumber is not reset, so keys stay unique across
				// chapters.
				var chapters = result.Split(new[] { @"\c " }, StringSplitOptions.None);
				for (var i = 0; i < chapters.Length; i++)
				{
					if (vrs["ppFNoteNumbering"] == "Chapter")
						fNoteCallerIndex = 0; //reset callers
					if (vrs["ppXRefNumbering"] == "Chapter")
						xRefCallerIndex = 0;
					if (vrs["ppEFNoteNumbering"] == "Chapter")
						efNoteCallerIndex = 0;
					// A piece's trailing line break is restored if note conversion removed it, so
					// the next chapter still starts on its own line.
					bool wasEndingOnNewline = chapters[i].EndsWith("\r\n", StringComparison.Ordinal);
					var prefix = "";
					if (Regex.IsMatch(chapters[i], @"^\d"))
						prefix = @"\c ";
					if (jobType == JobTypes.CJKGrid && vrs["ppCJKNoteStyle"] == "Inline")
					{
						chapters[i] = ConvertNotesChineseInline(prefix + chapters[i]);
					}else if (IsStudyBible)
					{
						chapters[i] = ConvertSBNotes(prefix + chapters[i], bookId, ref p);
					}
					else
					{
						chapters[i] = ConvertNotes(prefix + chapters[i]);
					}

					if (wasEndingOnNewline && !chapters[i].EndsWith("\r\n", StringComparison.Ordinal))
						chapters[i] += "\r\n";
				}

				result = string.Join("", chapters);
			}
			else
			{
				if (jobType == JobTypes.CJKGrid && vrs["ppCJKNoteStyle"] == "Inline")
				{
					result = ConvertNotesChineseInline(result);
				}
				else if (IsStudyBible)
				{
					result = ConvertSBNotes(result, bookId, ref p);
				}
				else
				{
					result = ConvertNotes(result);
				}
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 11", result);

			// handle "\cl " markup
			result = HandleCLFootnotes(result);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 12", result);
			result = ConvertFigs(result, bookId, ref p);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 13", result);
			result = ConvertGlossaryCallers(result);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 14", result);
			if (TaggedTextUtilities.IsCJKJob(vrs))
			{
				result = ConvertRuby(result);
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 15", result);

			// For CJK jobs, ConvertRuby has already consumed the "\rb base|gloss\rb*" forms; in
			// other jobs, \rb is handled here with the gloss hidden as an attribute.
			result = HideMarkers(result, "rb");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 16", result);
			result = HideMarkers(result, "jmp");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 17", result);
			result = HideMarkers(result, "xt");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 18", result);
			result = ConvertMilestones(result, "qt");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 19", result);
			result = ConvertMilestones(result, "ts");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 20", result);
			foreach (var m in TaggedTextUtilities.HIDDEN_FIELDS)
			{
				result = ConvertHiddenParagraphMarker(result, m);
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 21", result);

			ExtractIntro(result, out string intro, out string body); // moves everything up to the first \c into intro and removes \ie if it is there
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 1", body);
			// Chapter markers are removed from concordance and index sections.
			if (vrs["ppConcordance"] == "Yes")
			{
				if (section.Equals("A8CNC", StringComparison.OrdinalIgnoreCase) || section.Equals("B1NDX", StringComparison.OrdinalIgnoreCase))
				{
					intro = Regex.Replace(intro, @"\\c \d+", "");
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 1", intro);
					body = Regex.Replace(body, @"\\c \d+", "");
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 2", body);
				}
			}
			body = ReorderChapterMarkers(body, isPsalms);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 3", body);
			// A \nb right after a chapter line becomes a \p with a hidden nb field, and the
			// paragraph before the chapter gets keep-with-next. The next pass does the same for
			// every other \nb, marking the previous paragraph.
			body = Regex.Replace(body, @"(\r\n\\c \d+(?:\r\n\\cp \S+)?)\r\n\\nb ", "<pKeepWithNext:1>$1\r\n" + @"\p " + FormatConditionalText("HiddenField", @"Field:nb:", false));
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 4", body);
			body = Regex.Replace(body, @"\r\n\\nb ", "<pKeepWithNext:1>\r\n" + @"\p " + FormatConditionalText("HiddenField", @"Field:nb:", false));
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 5", body);
			bool oneChapBook;
			// A book counts as one chapter only when the setting is on and at most one "\c "
			// occurs.
			if (vrs["ppSingleChapterBookHideChapterNum"] == "Yes")
			{
				int i = body.IndexOf(@"\c ", StringComparison.Ordinal);
				if (i > -1)
					i = body.IndexOf(@"\c ", i + 1, StringComparison.Ordinal);
				oneChapBook = i == -1;
			}
			else
			{
				oneChapBook = false;
			}

			body = ConvertVerseNumbers(body, isPsalms, bookId, oneChapBook); // create v1 anchor. This needs to be done after markup conversion
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 6", body);

			// convert non-note tables
			intro = ConvertTables(intro, ConvertTable);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 2", intro);
			body = ConvertTables(body, ConvertTable);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 7", body);

			intro = ConvertParagraphMarkers(intro, isPsalms);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 3", intro);
			body = ConvertParagraphMarkers(body, isPsalms);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 8", body);

			// One-chapter books drop the chapter paragraph. Heading numbers become titles, and
			// inline numbers take the new or old form depending on InlineChapters. Otherwise drop
			// caps are built: a \c followed by \cp uses the \cp number, then a plain \c, then a
			// \cp on its own.
			if (oneChapBook)
			{
				body = Regex.Replace(body, @"<ParaStyle:c>([0-9]{1,3})(.*)\r\n", "");
			}else if (IsHeadingChapterNumber(isPsalms))
			{
				body = HeadingChapterNumber(body);
			}else if (IsInlineChapterNumber(isPsalms))
			{
				if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.InlineChapters))
					body = InlineChapterNumber(body);
				else
					body = OldInlineChapterNumber(isPsalms, body);
			}
			else
			{
				// The extra-space paragraph is moved above the chapter paragraph so that the drop
				// cap pattern sees the chapter and its paragraph next to each other.
				body = Regex.Replace(body, "(<ParaStyle:c>\\d+\r\n)(<ParaStyle:enableColTopExtraSpace>\r\n)", "$2$1"); //Make chapter number come first so that the extra space paragraph does not come between it and the drop cap paragraph
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 9", body);
				body = Regex.Replace(body, "<ParaStyle:c>[0-9]{1,3}.*\r\n<ParaStyle:cp>(\\S+)(.*?)\r\n<ParaStyle:([^>]+)> *", m => DropCapChapterNumber(m, false));
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 10", body);
				body = Regex.Replace(body, "<ParaStyle:c>([0-9]{1,3})([^\r]*)\r\n<ParaStyle:([^>]+)> *", m => DropCapChapterNumber(m, true));
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 11", body);
				body = Regex.Replace(body, "<ParaStyle:cp>([^< \r]+)([^\r]*)\r\n<ParaStyle:([^>]+)> *", m => DropCapChapterNumber(m, false));
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 12", body);
				// For right-to-left text in Middle Eastern InDesign, the drop cap character count
				// of c1p through c3q1 is raised by one, so c2p goes from 2 to 3.
				if (vrs["ppIDME"] == "Yes" && vrs["ppRTL"] == "Yes")
				{
					foreach (string scripture in new[] { "p", "q", "q1" })
					{
						for (int i = 1; i <= 3; i++)
						{
							string styleName = "c" + i + scripture;
							if (inDesignStylesheet.ParaStyles.ContainsKey(styleName))
							{
								inDesignStylesheet.ParaStyles[styleName] = TaggedTextStyle.Create(Regex.Replace(inDesignStylesheet.ParaStyles[styleName].Definition, "(.*?<pDropCapCharacters):" + i + "(>.*?)", "$1:" + (i + 1) + "$2"));
							}
						}
					}
				}
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 13", body);
			intro = ConvertCharacterStyleMarkers(intro);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 4", intro);
			body = ConvertCharacterStyleMarkers(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 14", body);
			body = Regex.Replace(body, @"(<CharStyle:xt>)(.+?)(<CharStyle:>)", ConvertXtSpaces);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 15", body);
			//close spaces between verse number and text
			if (vrs["ppJobType"] == "CJKGrid")
			{
				intro = Regex.Replace(intro, @"\s+<CharStyle:v>", "<CharStyle:v>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 5", intro);
				body = Regex.Replace(body, @"[ \n\r\f\v]+<CharStyle:v>", "<CharStyle:v>");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 16", body);
			}

			// \ca and \va text is wrapped in parentheses inside its style, so "2" becomes "(2)".
			body = Regex.Replace(body, @"<CharStyle:(c|v)a>(\w+?)<CharStyle:>", @"<CharStyle:$1a>($2)<CharStyle:>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 17", body);
			unconvertedMarkers = new List<string>();
			intro = CheckForUnconvertedMarkers(intro);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 6", intro);
			body = CheckForUnconvertedMarkers(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 18", body);
			bookname = CheckForUnconvertedMarkers(bookname);
			if (unconvertedMarkers.Count > 0)
			{
				var markerCounts = new Dictionary<string, int>();
				foreach (var m in unconvertedMarkers)
				{
					// Counts repeats so the warning lists each marker once, for example "\zz
					// (3x)".
					markerCounts[m] = 1 + (markerCounts.TryGetValue(m, out var i) ? i : 0);
				}

				var list = "";
				foreach (var entry in markerCounts)
				{
					if (!string.IsNullOrEmpty(list))
						list += ", ";
					list += entry.Key;
					if (entry.Value > 1)
						list += " (" + entry.Value + "x)";
				}

				PALog.Warning($"{vrs["ppJobName"]}: {bookId} - Unknown or wrongly placed markers found and converted to style \"unknown\" - {list}",
					string.Format(Localizer.Str("{0}: {1} - Unknown or wrongly placed markers found and converted to style \"unknown\" - {2}"),
						vrs["ppJobName"], bookId, list));
				if (unconvertedMarkers.Contains(@"\ef"))
				{
					PALog.Warning($"{vrs["ppJobName"]}: {bookId} - This project contains \\ef fields. Maybe it should be a custom layout job?",
						string.Format(Localizer.Str("{0}: {1} - This project contains \\ef fields. Maybe it should be a custom layout job?"),
							vrs["ppJobName"], bookId));
				}
			}

			intro = CleanupExtraSpaces(intro);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 7", intro);
			body = CleanupExtraSpaces(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 19", body);
			body = ApplyHeadingContextStyles(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 20", body);

			intro = ReplaceSoftReturns(intro);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 8", intro);
			body = ReplaceSoftReturns(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 21", body);
			if (IsStudyBible)
			{
				intro = RenameSBIntroMarkers(intro);
			}

			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 9", intro);
			// With marginal verses hidden in the body, a vmark run holding the configured marker
			// (with backslashes and angle brackets escaped) goes before every verse run, except
			// right after a "_first" or m paragraph start. It is removed again in q1v–q4v
			// paragraphs unless all poetry verses should show it. "All Verses" folds v1, v2 and so
			// on back into v.
			if (vrs["ppMarginalVerses"] == "Yes" && vrs["ppMarginalVersesHideInBody"] == "Yes")
			{
				if (vrs["ppMarginalVersesTextMarker"] != "")
				{
					//escape backslashes and angle brackets
					string marginalVersesTextMarker = Regex.Replace(vrs["ppMarginalVersesTextMarker"], @"(\\|<|>)", @"\$1");
					//attach the marker to all verses except ones immediately following a heading or in \m paragraphs
					body = Regex.Replace(body,
						@"(?<!<ParaStyle:(?:[^\s]_first|m)>)(<CharStyle:v>[^<]*<CharStyle:>)",
						"<CharStyle:vmark>" + marginalVersesTextMarker + "<CharStyle:>" + @"$1");
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 22", body);
					if (vrs["ppMarginalVersesPoetryMarkers"].ToLowerInvariant() != "show markers for all verses in poetry")
					{
						//hide the markers in poetry
						body = Regex.Replace(body,
							@"(<ParaStyle:q[1234]v>\s+)<CharStyle:vmark>" +
							Regex.Escape(marginalVersesTextMarker) + @"<CharStyle:>", "$1");
					}
					PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 23", body);
				}
				if (vrs["ppMarginalVersesToShow"] == "All Verses")
				{
					body = Regex.Replace(body, @"<CharStyle:v\d+>", @"<CharStyle:v>");
				}
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 24", body);
			// The FinalChanges mapping is applied separately to the intro, header, body, notes and
			// stylesheet, each with its own area name.
			intro = ChangesTables.MapText(intro, "FinalChanges", vrs, "Intro");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 10", intro);
			bookname = ChangesTables.MapText(bookname, "FinalChanges", vrs, "Header");
			body = ChangesTables.MapText(body, "FinalChanges", vrs, "Body");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 25", body);
			intro = intro.Trim() + " ";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 11", intro);
			body = body.Trim() + " ";
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 26", body);
			// A paragraph tag directly after another tag's ">" starts a new line. The exceptions
			// are a table cell's opening attributes and a "<cConditionalText:>" closing tag, where
			// the tag stays on the same line.
			intro = Regex.Replace(intro,
				@"(?<!<tTextCellFirstLineOffset:0>)(?<!<cConditionalText:)><ParaStyle:", ">\r\n<ParaStyle:");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 12", intro);
			body = Regex.Replace(body,
				@"(?<!<tTextCellFirstLineOffset:0>)(?<!<cConditionalText:)><ParaStyle:", ">\r\n<ParaStyle:");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 27", body);
			inDesignStylesheet.LogCharStyles(MethodInfo.GetCurrentMethod().Name, "charStyles 1");
			inDesignStylesheet.MarkUsedMarkers(intro);
			inDesignStylesheet.LogCharStyles(MethodInfo.GetCurrentMethod().Name, "charStyles 2");
			inDesignStylesheet.MarkUsedMarkers(bookname);
			inDesignStylesheet.MarkUsedMarkers(body);
			inDesignStylesheet.LogCharStyles(MethodInfo.GetCurrentMethod().Name, "charStyles 3");
			// The stylesheet is serialized only after all used markers are marked, so only styles
			// in use are included.
			var ind = inDesignStylesheet.AsStr();
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "indesignStylesheet", ind);
			var stylesheetString = ChangesTables.MapText(ind, "FinalChanges", vrs, "StyleSheet");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "stylesheetString 1", stylesheetString);
			stylesheetString = ModifyStylesheet(stylesheetString);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "stylesheetString 2", stylesheetString);

			intro = TaggedTextUtilities.AddAnchorDefinitionsToTaggedText(intro);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 13", intro);
			body = TaggedTextUtilities.AddAnchorDefinitionsToTaggedText(body);
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 28", body);
			int j = outfile.LastIndexOf(Path.DirectorySeparatorChar);
			// Files go into an "Import" folder beside the given base name: ".../Job/NNBOOK"
			// becomes ".../Job/Import/NNBOOK".
			string fileout = outfile.Substring(0, j) + Path.DirectorySeparatorChar + "Import" + outfile.Substring(j);
			if (NotesText.Length > 0)
			{
				if (!File.Exists(Path.Combine(vrs["ppJobFolder"], "PythonNoteProcessing_note.py")) && !IsStudyBible)
				{
					NotesText = ChangesTables.MapText(NotesText, "FinalChanges", vrs, "Notes");
				}

				WriteFile(fileout + "_notes.txt", NotesText, Encoding.UTF8, false);
				//create special file with _fnotes text only
				var s = "";
				// The _fnotes file gets every line starting with an "f" key, turned into an f
				// paragraph with its key hidden and with the escaped brackets restored. The _xrefs
				// file is built in the same way from "x" keys.
				foreach (Match m in Regex.Matches(NotesText, @"(?m)^f\d{4}\|.*?\r\n"))
				{
					var s1 = Regex.Replace(m.Value, @"(f\d{4})\|", "<ParaStyle:f><cConditionalText:HiddenNote>$1<cConditionalText:>");
					s1 = Regex.Replace(s1, @"\\([<>])", @"$1");
					s += s1;
				}
				s = s.Replace("<ParaStyle:fp>", "\r\n<ParaStyle:fp>");
				WriteFile(fileout + "_fnotes.txt", stylesheetString + s, Encoding.Unicode, true);
				var ss = "";
				foreach (Match m in Regex.Matches(NotesText, @"x\d{4}\|.*?\r\n"))
				{
					var ss1 = Regex.Replace(m.Value, @"(x\d{4})\|", "<ParaStyle:x><cConditionalText:HiddenNote>$1<cConditionalText:>");
					ss1 = Regex.Replace(ss1, @"\\([<>])", @"$1");
					ss += ss1;
				}
				WriteFile(fileout + "_xrefs.txt", stylesheetString + ss, Encoding.Unicode, true);
			}
			else
			{
				// WriteFile skips empty text, so study Bible jobs write the empty notes file
				// directly to make sure it exists.
				if (IsStudyBible)
					System.IO.File.WriteAllText(fileout + "_notes.txt", NotesText, Encoding.UTF8);
			}

			// Study Bible jobs put the intro into the body file instead of a separate intro file.
			if (!IsStudyBible)
			{
				WriteFile(fileout + "_intro.txt", stylesheetString + intro, Encoding.Unicode, true);
			}

			WriteFile(fileout + "_header.txt", stylesheetString + bookname, Encoding.Unicode, true);
			WriteFile(fileout + "_styles.txt", stylesheetString + " ", Encoding.Unicode, true);
			if (IsStudyBible)
			{
				intro = HandleEnableColSpaceSpanMarkers(intro);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "intro 14", intro);
				body = HandleEnableColSpaceSpanMarkers(body);
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "body 29", body);
				if (intro.Trim().Length > 0)
				{
					intro = intro + "\r\n";
				}
				else
				{
					intro = "";
				}

				WriteFile(fileout + ".txt", stylesheetString + intro + body, Encoding.Unicode, true);
			}
			else
			{
				WriteFile(fileout + ".txt", stylesheetString + body, Encoding.Unicode, true);
			}
			WriteIniFile(fileout);
		}

		///<summary>Use the chapter labels from \cl lines (each after its \c) as chapter titles, where ChapterTitles.txt gives as many
		/// or none, and strip trailing character styles from those lines</summary>
		private string HandleCLFootnotes(string text)
		{
			string[] labels = TaggedTextUtilities.GetChapterLabels(text, false);
			if (labels.Length == chapterTitles.Length || chapterTitles.Length == 0 && labels.Length > 0)
			{
				chapterTitles = labels;
				var arr = Regex.Split(text, @"(\\cl[^\r]*\r\n)");
				for (int i = 1; i < arr.Length; i += 2)
				{
					int j = arr[i].IndexOf("<CharStyle:", StringComparison.Ordinal);
					if (j > 0)
					{
						arr[i] = arr[i].Substring(0, j) + "\r\n";
					}
				}

				return string.Join("", arr);
			}
			return text;
		}

		/// <summary>
		/// Each "\marker text" line becomes a HiddenField conditional paragraph with the data
		/// "Field:marker:text". "$1" is left in the data for Regex.Replace to fill.
		/// </summary>
		private string ConvertHiddenParagraphMarker(string text, string marker)
		{
			return Regex.Replace(text, @"\\" + marker + " (.*\n)", FormatConditionalParagraph("HiddenField",marker, "Field:" + marker + @":$1"));
		}

		/// <summary>
		/// Only for multi-column study Bible bodies. Splitting removes every enableColTopExtraSpace
		/// paragraph, which is then added again before each non-empty part: the _span form when the
		/// part's first style spans columns and has space before, and the plain form when the
		/// previous part contains a style, when the part's style has space before, or when the part
		/// has no leading style.
		/// </summary>
		private string HandleEnableColSpaceSpanMarkers(string text)
		{
			if (vrs["ppSBBodyColCount"] != "1")
			{
				string[] parts = text.Split(new[] { "<ParaStyle:enableColTopExtraSpace>\r\n" },
					StringSplitOptions.None);
				for (int j = 0; j < parts.Length; j++)
				{
					if (string.IsNullOrEmpty(parts[j]))
						continue;
					Match m = Regex.Match(parts[j], @"^<ParaStyle:(.+?)>");
					if (m.Success)
					{
						string style = m.Groups[1].Value;
						string previousStyle = null;
						if (j > 0)
						{
							string[] stuff = parts[j - 1].Split(new[] { "<ParaStyle:" },
								StringSplitOptions.None);
							if (stuff.Length != 0)
							{
								Match m1 = Regex.Match(stuff[stuff.Length - 1], @"(^.+?)>");
								if (m1.Success)
									previousStyle = m1.Groups[1].Value;
							}
						}

						if (inDesignStylesheet.HasColumnSpan(style) && inDesignStylesheet.HasSpaceBefore(style))
							parts[j] = "<ParaStyle:enableColTopExtraSpace_span>\r\n" + parts[j];
						else if (!string.IsNullOrEmpty(previousStyle))
							parts[j] = "<ParaStyle:enableColTopExtraSpace>\r\n" + parts[j];
						//will sometimes accidentally apply to the 2nd part of split paragraph styles but that's ok
						else if (inDesignStylesheet.HasSpaceBefore(style))
							parts[j] = "<ParaStyle:enableColTopExtraSpace>\r\n" + parts[j];
					}
					else
					{
						parts[j] = "<ParaStyle:enableColTopExtraSpace>\r\n" + parts[j];
					}
				}
				return string.Join("", parts);
			}
			return text;
		}

		/// <summary>
		/// Intro paragraph styles starting with "i", other than those starting with "id", get
		/// "_book_intro", so ip becomes ip_book_intro. A bare "i" style is not renamed.
		/// </summary>
		private static string RenameSBIntroMarkers(string text)
		{
			text = Regex.Replace(text, @"<ParaStyle:(i[^d>][^>]*)>", @"<ParaStyle:$1_book_intro>");
			return text;
		}

		/// <summary>
		/// "//" inside the named condition is changed to two U+FFFE characters so that
		/// ReplaceSoftReturns does not split there.
		/// </summary>
		private static string HideBreaksInConditionalText(string text, string hiddenConditionName)
		{
			string s = text;
			var matches = Regex.Matches(s, @"(<cConditionalText:" + hiddenConditionName + @">.*?<cConditionalText:>)", RegexOptions.Singleline);
			foreach (Match m in matches)
			{
				if (m.Value.Contains(@"//")) // inside condition
				{
					var pre = s.Substring(0, m.Index);
					var mid = s.Substring(m.Index, m.Length).Replace(@"//", "\uFFFE\uFFFE"); // hidden from the split below (same length: the later matches keep their places), put back at its end
					var post = s.Substring(m.Index + m.Length);
					s = pre + mid + post;
				}
			}
			return s;
		}

		/// <summary>
		/// Each "//" becomes "\n". If a character style is open at the break, it is closed,
		/// "style+eol" covers the break, and the style is reopened after it. With no style open,
		/// "eol" covers the break. For example, "&lt;CharStyle:em&gt;b // c" becomes
		/// "&lt;CharStyle:em&gt;b&lt;CharStyle:&gt;&lt;CharStyle:em+eol&gt; \n
		/// &lt;CharStyle:&gt;&lt;CharStyle:em&gt;c". Parts that were empty stay empty.
		/// </summary>
		protected static string ReplaceSoftReturns(string text)
		{

			string[] parts = HideBreaksInConditionalText(HideBreaksInConditionalText(text, "HiddenIllustration"), "HiddenField").Split(new[] { "//" }, StringSplitOptions.None);
			var isEmptyPart = parts.Select((s) => string.IsNullOrEmpty(s)).ToArray();
			// characters can stay active from one part to the next so get rid
			// of those characters by ending each part with an
			// empty character style that matches the active character style
			for (int j = 1; j < parts.Length; j++)
			{
				int i = parts[j - 1].LastIndexOf("<CharStyle:", StringComparison.Ordinal);
				// startIndex is the position right after "<CharStyle:"; a ">" there means the last
				// tag was a closing tag.
				int startIndex = i + "CharStyle:".Length + 1;
				int k = 0;
				while (k < parts[j].Length && parts[j][k] == ' ')
					k++;
				int m = parts[j - 1].Length - 1;
				while (m > 0 && parts[j - 1][m] == ' ')
					m--;

				if (i < 0 || parts[j - 1][startIndex] == '>')
				{
					parts[j - 1] = parts[j - 1].Substring(0, m + 1) + @"<CharStyle:" + "eol" + ">" +
								   parts[j - 1].Substring(m + 1);
					parts[j] = parts[j].Substring(0, k) + @"<CharStyle:>" + parts[j].Substring(k);
				}
				else
				{
					var oldStyleName = parts[j - 1].Substring(startIndex);
					oldStyleName = oldStyleName.Substring(0, oldStyleName.IndexOf('>'));
					parts[j - 1] = parts[j - 1].Substring(0, m + 1) + @"<CharStyle:><CharStyle:" + oldStyleName + "+eol" + ">" +
								   parts[j - 1].Substring(m + 1);
					parts[j] = parts[j].Substring(0, k) + @"<CharStyle:><CharStyle:" + oldStyleName + ">" + parts[j].Substring(k);
				}
				if (isEmptyPart[j - 1])
					parts[j - 1] = "";
			}
			return string.Join("\n", parts).Replace("\uFFFE\uFFFE", "//");
		}

		/// <summary>
		/// The file is recreated empty. Every "pp" setting is written to it except ppSBNotes and
		/// ppScrBaseText, which hold the note and book text, plus a new ppGuid for each run.
		/// </summary>
		private void WriteIniFile(string outfile)
		{
			outfile = outfile + ".ini";
			File.Delete(outfile);
			File.Create(outfile).Close();
			var ini = new IniFile(outfile);
			ini.Load();
			foreach (var k in vrs.Keys)
			{
				if (k.StartsWith("pp", StringComparison.Ordinal) && k.ToLowerInvariant() != "ppsbnotes" && k.ToLowerInvariant() != "ppscrbasetext")
				{
					ini.Write("Settings", k, vrs[k]);
				}
			}
			ini.Write("Settings","ppGuid",HexId.CreateNew().ToString());
			ini.Save();
		}

		/// <summary>
		/// Study Bible jobs choose the base text alone ("Body") or the base text plus notes ("All",
		/// so the stylesheet also sees note markers). Other jobs always use the base text. The text
		/// is then hyphenated, its whitespace is normalized, and a lone "\r" becomes CRLF.
		/// </summary>
		private string GetUSFMText(string mergeSource)
		{
			string usfmText;
			if (IsStudyBible)
			{
				switch (mergeSource)
				{
					case "Body":
						usfmText = vrs["ppScrBaseText"];
						break;
					case "All":
						usfmText = vrs["ppScrBaseText"] + vrs["ppSBNotes"];
						break;
					default:
						throw new NotSupportedException();
				}
			}
			else
				usfmText = vrs["ppScrBaseText"];

			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", usfmText);
			// Where a closing "*" is directly followed by another marker and two spaces, the
			// second space becomes the character that the eolSpace patterns test for. It is not
			// whitespace, so it survives the collapsing below, and ConvertNotes and
			// CleanupExtraSpaces turn it into a space later.
			usfmText = Regex.Replace(usfmText, @"(\*\\[^ ]+ ) ", @"$1�");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", usfmText);
			usfmText = paHyphenate.Hyphenate(usfmText, vrs, false);

			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", usfmText);
			if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.LeaveSpacesInCharacterStyles))
			{
				usfmText = RemoveExtraWhiteSpace(usfmText);
			}
			else
			{
				usfmText = RemoveExtraWhiteSpaceOld(usfmText);
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", usfmText);
			usfmText = Regex.Replace(usfmText, "\r(?!\n)", "\r\n");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", usfmText);
			return usfmText;
		}

		/// <summary>
		/// Several parts go through ConvertPeriphBook. A single part whose file name contains
		/// "periph" and which has a section gets a stylesheet and geometry built for that section
		/// before conversion.
		/// </summary>
		private void ConvertBooks(bool isPsalms, List<string> createdBooks, string bookId, List<string> parts, List<string> sections)
		{
			if (parts.Count > 1)
			{
				ConvertPeriphBook(parts, createdBooks, bookId, sections);
				return;
			}

			if (createdBooks[0].Contains("periph") && !string.IsNullOrWhiteSpace( sections[0] ))
			{
				CreateInDesignStylesheet(parts[0], sections[0], false, bookId); // rerun for every book
				SetupDocumentProperties();
			}

			ConvertMarkers(parts[0], createdBooks[0], isPsalms, sections[0], bookId);
		}

		/// <summary>
		/// Checksums are added before the empty check. Empty text writes nothing, so no file is
		/// created. A path that is too long is reported as InvalidPADataException.
		/// </summary>
		private void WriteFile(string outfile, string scrTextText, Encoding encoding, bool addChecksums = true)
		{
			if (addChecksums)
			{
				scrTextText = TaggedTextUtilities.CreateConditionalChecksums(scrTextText);
			}

			try
			{
				if (string.IsNullOrEmpty(scrTextText))
					return; //Skip it...no need to write empty files
				File.WriteAllText(outfile, scrTextText, encoding);
			}
			catch (PathTooLongException)
			{
				var msg = $"This path is too long: {outfile}. Maybe your job name or your peripheral name is too long.";
				var localized = string.Format(Localizer.Str("This path is too long: {0}. Maybe your job name or your peripheral name is too long."), outfile);
				throw new InvalidPADataException(msg, localized);
			}
		}

		/// <summary>
		/// For each part, a \h line sets ppDefaultHeader and replaces the last "|" field of
		/// ppBookNameInfos with "header&gt;"; without \h, both return to their original values. The
		/// stylesheet and geometry are rebuilt for each part's section. Parts are never treated as
		/// Psalms.
		/// </summary>
		private void ConvertPeriphBook(List<string> parts, List<string> bookNames, string bookId, List<string> sections)
		{
			string origHeader = vrs["ppDefaultHeader"];
			string origHeaderHistory = vrs["ppBookNameInfos"];
			for (int j = 0; j < parts.Count; j++)
			{
				//Identify running header if any
				var h = Regex.Match(parts[j], @"\\h [^\r\n\\]+").Value.Replace(@"\h","").Trim();
				if (!string.IsNullOrEmpty(h))
				{
					vrs["ppDefaultHeader"] = h;
					//Update the top page's header too:
					var chunks = origHeaderHistory.Split('|');
					chunks[chunks.Length - 1] = h + ">";
					vrs["ppBookNameInfos"] = string.Join("|", chunks);
				}
				else
				{
					vrs["ppDefaultHeader"] = origHeader;
					vrs["ppBookNameInfos"] = origHeaderHistory;
				}

				CreateInDesignStylesheet(parts[j], sections[j], false, bookId); // rerun for every book
				SetupDocumentProperties();
				ConvertMarkers(parts[j], bookNames[j], false, sections[j], bookId);
			}
		}

		/// <summary>
		/// Lengths are in millimetres. Vertical CJK layout uses the page height and the top and
		/// bottom margins instead. For a 148 mm page with 15 and 12 mm margins, the ink width is
		/// 121 mm and textImageWidthPts is 121×72/25.4−1, about 341.99; with 2 columns and a 5 mm
		/// gutter, columnWidth is (121−5)/2 = 58 mm.
		/// </summary>
		private void SetupDocumentProperties()
		{
			double pageWidthMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppPageWidth"],
				MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			double innerMargMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginInside"],
				MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			double outerMargMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginOutside"],
				MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			if (vrs["ppChineseJapaneseLayout"] == "Vertical" && vrs["ppJobType"] == "CJKGrid")
			{
				pageWidthMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppPageHeight"],
					MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
				innerMargMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginTop"], MeasuringUnits.MuMillimeters,
					MeasuringUnits.MuMillimeters);
				outerMargMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginBottom"],
					MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			}

			var printInkWidthMM = pageWidthMM - innerMargMM - outerMargMM;
			textImageWidthPts = printInkWidthMM * 72 / 25.4 - 1;
			double gutterWidthMM;
			if (vrs["ppNumberOfColumns"] == "1")
				gutterWidthMM = 0;
			else
				gutterWidthMM = UnitUtilities.ConvertStringValueToUnits(vrs["ppColumnGutter"],
					MeasuringUnits.MuMillimeters,
					MeasuringUnits.MuMillimeters);
			columnWidth = (printInkWidthMM - gutterWidthMM * (Convert.ToInt32(vrs["ppNumberOfColumns"]) - 1)) /
						  ParseUtilities.SafeParseDouble(vrs["ppNumberOfColumns"]);

			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "columnWidth",
				columnWidth.ToString("F6", CultureInfo.InvariantCulture));
		}

		/// <summary>
		/// Replaces the whole stylesheet, so styles added during an earlier part are lost.
		/// </summary>
		protected void CreateInDesignStylesheet(string text, string section, bool suppressCurrentTxtError, string bookName)
		{
			inDesignStylesheet = PrimaryInDesignStylesheet.CreateInDesignStylesheet(
				vrs, text, section, suppressCurrentTxtError, bookName);
		}

		/// <summary>
		/// Checks that a secondary project is chosen and loadable, then reads its job settings into
		/// vrsDiglot. It checks that its import files exist: one file for a plain book name of five
		/// characters, otherwise one per part, stopping at three missing. Finally, the secondary
		/// column width must lie between 10% and 90% of the page ink width. It returns true only
		/// when there are no errors.
		/// </summary>
		private bool ValidateDiglot()
		{
			var errorCount = 0;
			if (vrs["ppDiglotSecondaryProject"] == "None")
			{
				PALog.Error($"{vrs["ppJobName"]}: You must select a secondary project for your Diglot",
					string.Format(Localizer.Str("{0}: You must select a secondary project for your Diglot"),
						vrs["ppJobName"]));
				errorCount = 1;
			}
			if (errorCount == 0)
			{
				string projName = vrs["ppDiglotSecondaryProject"];
				string projGuid = vrs["ppDiglotSecondaryProjectGuid"];
				try
				{
					scrDiglot = ScrTextCollection.GetById(HexId.FromStr(projGuid), null, false);
				}
				catch (BadImageFormatException)
				{
					var msg = $"The {projName} project uses Mapin/Mapout so it cannot be used in 64-bit Publishing Assistant.";
					var loc = string.Format(Localizer.Str("The {0} project uses Mapin/Mapout so it cannot be used in 64-bit Publishing Assistant."), projName);
					throw new InvalidPADataException(msg, loc);
				}

				vrsDiglot = new Dictionary<string, string>();
				string jobSel = vrs["ppDiglotSecondaryProjectJob"];
				var ini = new IniFile(PathUtilities.GetJobSpecsPath(DiglotJobFolder));
				ini.Load();
				foreach (var p in ini.ReadSection("TypesettingSpecs"))
				{
					vrsDiglot[p.Key.Trim()] = p.Value.Trim();
				}

				var bookFilter = new BookSet(new[] { vrs["Books"] });

				int curBook = bookFilter.FirstSelectedBookNum;
				string strBkId = Canon.BookNumberToId(curBook);
				string strBkNum = PAUtilities.BookFileNameDigits(curBook);
				List<string> createdBooks = GetFileNames(bookFilter, vrs["ppScrBaseText"], PathUtilities.GetJobDirectory(scrText, vrs["ppJobName"]), vrs);
				if (Path.GetFileName(createdBooks.First())?.Length == 5)
				{
					var pathName = Path.Combine(PathUtilities.GetImportDirectory(DiglotJobFolder), strBkNum + strBkId + ".txt");
					if (!File.Exists(pathName))
					{
						PALog.Error($"{jobSel}: {strBkId}: Publishing Assistant could not find the tagged text files for this book in your secondary project. You can click on Diglot > Create Secondary for any book that you wish to include in the diglot. (The missing file is \"{pathName}\".)",
							string.Format(Localizer.Str("{0}: {1}: Publishing Assistant could not find the tagged text files for this book in your secondary project. You can click on Diglot > Create Secondary for any book that you wish to include in the diglot. (The missing file is \"{2}\".)"),
								jobSel, strBkId, pathName));
						errorCount++;
					}
				}
				else
				{
					foreach (string book in createdBooks)
					{
						string bookFile = Path.GetFileName(book);
						var pathName = Path.Combine(PathUtilities.GetImportDirectory(DiglotJobFolder), bookFile + ".txt");
						if (!File.Exists(pathName))
						{
							PALog.Error($"{jobSel}: {strBkId}: Publishing Assistant could not find the tagged text files for this book in your secondary project. You can click on Diglot > Create Secondary for any book that you wish to include in the diglot. (The missing file is \"{pathName}\".)",
								string.Format(Localizer.Str("{0}: {1}: Publishing Assistant could not find the tagged text files for this book in your secondary project. You can click on Diglot > Create Secondary for any book that you wish to include in the diglot. (The missing file is \"{2}\".)"),
									jobSel, bookFile, pathName));
							errorCount++;
							if (errorCount >= 3)
								break;
						}
					}
				}

				if (errorCount >= 3)
				{
					string err = $"{vrs["ppJobName"]}: Numerous diglot book files seem to be missing." +
								" You need to run Publishing Assistant on the Secondary Project.";
					string locErr = string.Format(Localizer.Str("{0}: Numerous diglot book files seem to be missing."), vrs["ppJobName"])
						+ "\r\n" +
						Localizer.Str("You need to run Publishing Assistant on the Secondary Project.");
					PALog.Error(err, locErr);
				}
			}

			if (errorCount == 0)
			{
				double printInkWidth = TaggedTextUtilities.PageInkWidth(vrs);
				double sndColumnWidth = TaggedTextUtilities.SecondaryColumnWidth(vrs);
				if (sndColumnWidth > printInkWidth * 0.9)
				{
					PALog.Error($"{vrs["ppJobName"]}: The Secondary Project Column Width is too large.",
						string.Format(Localizer.Str("{0}: The Secondary Project Column Width is too large."),
							vrs["ppJobName"]));
					errorCount = 1;
				}
				else if (sndColumnWidth < printInkWidth * 0.1)
				{
					PALog.Error($"{vrs["ppJobName"]}: The Secondary Project Column Width is too small.",
						string.Format(Localizer.Str("{0}: The Secondary Project Column Width is too small."),
							vrs["ppJobName"]));
					errorCount = 1;
				}
			}

			return errorCount == 0;
		}

		/// <summary>
		/// Reads a secondary file. When styles are needed, everything before the first paragraph
		/// tag (its stylesheet) is dropped; with no such tag, the result is empty. Every style name
		/// gets "_Diglot", placed before a trailing backslash in escaped note tags, while closing
		/// tags and names starting with a backslash are skipped. The merged secondary stylesheet is
		/// prepended. Notes files get neither stylesheet nor checksums.
		/// </summary>
		private void ConvertOneDiglotSecondaryFile(string sourcePath, string destinationPath, bool needStyles)
		{
			string result;
			try
			{
				result = File.ReadAllText(sourcePath, Encoding.Unicode);
			}
			catch (Exception)
			{
				PALog.Error($"{vrs["ppJobName"]} Problem reading file: \"{sourcePath}\"",
					string.Format(Localizer.Str("{0} Problem reading file: \"{1}\""),
						vrs["ppJobName"], sourcePath));
				return;
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", result);

			if (needStyles)
			{
				int i = result.IndexOf("<ParaStyle:", StringComparison.Ordinal);
				result = i < 0 ? "" : result.Substring(i);
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", result);
			result = Regex.Replace(result, @"<(Para|Char)Style:(?!\\|>)(.+?)(\\?)>", "<$1Style:$2_Diglot$3>");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", result);
			if (needStyles)
				result = secondaryStylesheetString + result;
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
			try
			{
				WriteFile(destinationPath, result, Encoding.Unicode, needStyles);
			}
			catch (Exception)
			{
				PALog.Error($"{vrs["ppJobName"]}: Problem writing file: \"{destinationPath}\".",
					string.Format(Localizer.Str("{0}: Problem writing file: \"{1}\"."),
						vrs["ppJobName"], destinationPath));
				if (UI.TestMode)
					throw;
			}
		}

		/// <summary>
		/// Styles are merged first because secondaryStylesheetString, which the other conversions
		/// prepend, is set there. Missing source files are skipped, and the .ini is copied over any
		/// existing one.
		/// </summary>
		private void ConvertBookDiglotSecondaryFiles(string sourceBasePath, string destinationBasePath)
		{
			MergeDiglotStyles(sourceBasePath + "_styles.txt", destinationBasePath + "_styles.txt");
			if (File.Exists(sourceBasePath + ".txt"))
				ConvertOneDiglotSecondaryFile(sourceBasePath + ".txt", destinationBasePath + ".txt", true);
			if (File.Exists(sourceBasePath + "_header.txt"))
				ConvertOneDiglotSecondaryFile(sourceBasePath + "_header.txt", destinationBasePath + "_header.txt", true);
			if (File.Exists(sourceBasePath + "_intro.txt"))
				ConvertOneDiglotSecondaryFile(sourceBasePath + "_intro.txt", destinationBasePath + "_intro.txt", true);
			if (File.Exists(sourceBasePath + "_notes.txt"))
				ConvertOneDiglotSecondaryFile(sourceBasePath + "_notes.txt", destinationBasePath + "_notes.txt", false);
			if (File.Exists(sourceBasePath + ".ini"))
				File.Copy(sourceBasePath + ".ini", destinationBasePath + ".ini", true);
		}

		/// <summary>
		/// Adds "_Diglot" to every style definition and to its Nextstyle and BasedOn references.
		/// The secondary's foot and head styles are aligned Right for right-to-left Middle Eastern
		/// jobs and Left otherwise. SecondaryInDesignStylesheet then cleans the styles, shifts
		/// baselines and moves shared styles from the primary, in that order, before the result is
		/// written.
		/// </summary>
		private void MergeDiglotStyles(string sourcePath, string destinationPath)
		{
			string result;
			try
			{
				result = File.ReadAllText(sourcePath, Encoding.UTF8);
			}
			catch (Exception)
			{
				PALog.Error($"{vrs["ppJobName"]} Problem reading file: \"{sourcePath}\".",
					string.Format(Localizer.Str("{0} Problem reading file: \"{1}\"."),
						vrs["ppJobName"], sourcePath));
				return;
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 1", result);
			result = Regex.Replace(result, @"<Define(Para|Char)Style:(.+?)([=>])", "<Define$1Style:$2_Diglot$3");
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 2", result);
			result = Regex.Replace(result, @"<(Nextstyle|BasedOn):(.+?)>", "<$1:$2_Diglot>");// because of nextstyle, basedOn etc.
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 3", result);
			if(vrs["ppIDME"]=="Yes" && vrs["ppRTL"]=="Yes")
			{
				result = Regex.Replace(result, "(<DefineParaStyle:foot_Diglot=.*?)<pTextAlignment:\\w+(>.*?\r\n)", "$1<pTextAlignment:Right$2");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
				result = Regex.Replace(result, "(<DefineParaStyle:head_Diglot=.*?)<pTextAlignment:\\w+(>.*?\r\n)", "$1<pTextAlignment:Right$2");
			}
			else
			{
				result = Regex.Replace(result, "(<DefineParaStyle:foot_Diglot=.*?)<pTextAlignment:\\w+(>.*?\r\n)", "$1<pTextAlignment:Left$2");
				PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 4", result);
				result = Regex.Replace(result, "(<DefineParaStyle:head_Diglot=.*?)<pTextAlignment:\\w+(>.*?\r\n)", "$1<pTextAlignment:Left$2");
			}
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "result 5", result);
			var secondary = new SecondaryInDesignStylesheet(vrs, inDesignStylesheet, vrs["ppDiglotSecondaryProject"] + "/" + vrs["ppDiglotSecondaryProjectJob"]);
			secondary.ParseStyleSheet(result);
			secondary.CleanUpStyles();
			secondary.ShiftBaselines(vrs["ppSecondaryTextOffset"]);
			secondary.MoveFromPrimary(inDesignStylesheet); // do last
			secondary.SetUsed();
			secondaryStylesheetString = secondary.AsStr(inDesignStylesheet);
			if (vrs["ppIDVersionRegion"] == "CJK" &&
				vrsDiglot["ppIDVersionRegion"] != "CJK" && !LocaleUtilities.IsChineseInterface())
			{
				// Non-CJK secondaries need CJK InDesign file to be used as JpnOther in the Composition (e.g. for 釣)
				secondaryStylesheetString = secondaryStylesheetString.Replace(
					"FeatureSet:InDesign-Roman", "FeatureSet:InDesign-Japanese");
			}
			try
			{
				WriteFile(destinationPath, secondaryStylesheetString, Encoding.Unicode, true);
			}
			catch (Exception)
			{
				PALog.Error($"{vrs["ppJobName"]} Problem writing file: \"{destinationPath}\".",
					string.Format(Localizer.Str("{0} Problem writing file: \"{1}\"."),
						vrs["ppJobName"], destinationPath));
				if (UI.TestMode)
					throw;
			}
		}

		/// <summary>
		/// A blank "pp" value falls back to the matching "ss" key, so "ppHyphenateAfterFirst" tries
		/// "ssHyphenateAfterFirst". If both are blank, defaultValue is returned.
		/// </summary>
		private int IntFromVRS(string key, int defaultValue)
		{
			string vrsValue = vrs[key];
			if (String.IsNullOrWhiteSpace(vrsValue))
			{
				vrsValue = vrs["ss" + key.Substring(2)];
				if (String.IsNullOrWhiteSpace(vrsValue))
				{
					return defaultValue;
				}
			}
			return ParseUtilities.SafeParseInteger(vrsValue);
		}

		/// <summary>
		/// A missing or blank key gives defaultValue; any other value is true only when it is
		/// "Yes".
		/// </summary>
		private bool BoolFromVRS(string key, bool defaultValue)
		{
			if (!vrs.TryGetValue(key, out string str))
			{
				return defaultValue;
			}
			if (String.IsNullOrWhiteSpace(str))
			{
				return defaultValue;
			}

			return str == "Yes";
		}

		/// <summary>
		/// Entry point for one book. The order matters: the hyphenator must exist before
		/// GetUSFMText, the marker caches are reset after PrepareToConvertBooks, the number tables
		/// are loaded and the diglot validated before the stylesheet is built, and the caller
		/// sequences and regex caches are set before conversion. It returns the output base names,
		/// joined by CRLF, and the stylesheet's variables. After a failed diglot validation it
		/// returns "" and null.
		/// </summary>
		public Tuple<string, Dictionary<string, TaggedTextStyle>> GenerateDocumentImportFiles()
		{
			paHyphenate = new PAHyphenate(scrText);
			if (vrs["ppHyphenation"] == "Paratext - hyphenatedWords.txt")
			{
				var path = FileUtilities.ChooseExistingFileName(Path.Combine(vrs["ppJobFolder"], "hyphenatedWords.txt"), Path.Combine(scrText.Directory, "hyphenatedWords.txt"));
				if (!paHyphenate.AddWordsFromFile(
					path,
					this.ParagraphMarkers,
					IntFromVRS("ppHyphenateWordsWithAtLeast", 5),
					IntFromVRS("ppHyphenateAfterFirst", 4),
					IntFromVRS("ppHyphenateBeforeLast", 3),
					BoolFromVRS("ppIgnoreUnapprovedHyphenation", false)
				))
				{
					PALog.Warning($"{vrs["ppJobName"]}: Hyphenation disabled.", string.Format(Localizer.Str("{0}: Hyphenation disabled."),  vrs["ppJobName"]));
				}
			}

			var bookSelection = new BookSet(new[] { vrs["Books"] });
			int bookNumber = bookSelection.FirstSelectedBookNum;

			var createdBooks = PrepareToConvertBooks(bookNumber, this.GetUSFMText("Body"), vrs["ppJobFolder"], vrs, out var strBkId, out var strBkNum, out var parts, out var sections);
			sectionAndHeadingMarkers = null;
			levelMarkers = null;
			paragraphMarkers = null;
			verseNumbers = new string[0];
			chapterNumbers = new string[0];
			chapterTitles = new string[0];
			// Book number 19 selects the Psalms-specific chapter number settings.
			bool isPsalms = bookNumber == 19;

			string verseNumbersFile = Path.Combine(Path.GetTempPath(), "VerseNumbers.txt");
			if (File.Exists(verseNumbersFile))
			{
				verseNumbers = File.ReadAllLines(verseNumbersFile, Encoding.UTF8);
			}

			string chapterNumbersFile = Path.Combine(Path.GetTempPath(), "ChapterNumbers.txt");
			if (File.Exists(chapterNumbersFile))
			{
				chapterNumbers = File.ReadAllLines(chapterNumbersFile, Encoding.UTF8);
			}

			string chapterTitlesFile = Path.Combine(Path.GetTempPath(), "ChapterTitles.txt");
			if (File.Exists(chapterTitlesFile))
			{
				chapterTitles = File.ReadAllLines(chapterTitlesFile, Encoding.UTF8).Select((s) => s.Trim()).ToArray();
			}

			if (vrs["ppDiglot"] == "Yes" && !ValidateDiglot())
			{
				PALog.Warning($"{vrs["ppJobName"]}: Cannot continue until errors have been resolved.", string.Format(Localizer.Str("{0}: Cannot continue until errors have been resolved."), vrs["ppJobName"]));
				return new Tuple<string, Dictionary<string, TaggedTextStyle>>("", null);
			}

			CreateInDesignStylesheet(GetUSFMText("All"), PAUtilities.GetSectionPrefix(strBkNum + strBkId), false, strBkId);
			SetupDocumentProperties();
			efNoteCallerSequence = vrs["ppEFNoteCallerSequence"].Split();
			fNoteCallerSequence = vrs["ppFNoteCallerSequence"].Split();
			xRefCallerSequence = vrs["ppXRefCallerSequence"].Split();
			xRefUseFootnoteSequence = vrs["ppXRefUseFNoteSequence"] == "Yes";
			this.cmsBegin = null;
			this.cmsEnd = null;
			var binDirImport = Path.Combine(vrs["ppJobFolder"], "Import");
			Directory.CreateDirectory(binDirImport);
			if (vrs["ppDiglot"] == "Yes")
			{
				var binDirSecImport = Path.Combine(vrs["ppJobFolder"], "ImportDiglot");
				Directory.CreateDirectory(binDirSecImport);
			}
			//Delete any unnecessary periph files from last run:
			PALog.Progress(MethodInfo.GetCurrentMethod().Name, "bookNumString", strBkNum);
			// Removes this book's import files from an earlier run, so parts or notes that no
			// longer exist leave no stale files.
			foreach (string file in Directory.GetFiles(vrs["ppJobFolder"] + Path.DirectorySeparatorChar + "Import", strBkNum + strBkId + "*.*"))
				File.Delete(file);
			ConvertBooks(isPsalms, createdBooks, strBkId, parts, sections);
			if (vrs["ppDiglot"] == "Yes")
			{
				foreach (string sourcePath in createdBooks)
				{
					string bookFile = Path.GetFileName(sourcePath);
					string sourceBasePath = Path.Combine(PathUtilities.GetImportDirectory(DiglotJobFolder), bookFile);
					string destinationBasePath = Path.Combine(vrs["ppJobFolder"], "ImportDiglot", bookFile);
					ConvertBookDiglotSecondaryFiles(sourceBasePath, destinationBasePath);
				}
			}
			return new Tuple<string, Dictionary<string, TaggedTextStyle>>(string.Join("\r\n", createdBooks), inDesignStylesheet.Variables);
		}

		public static List<string> GetFileNames(BookSet books, string text, string jobPath, Dictionary<string, string> vrs)
		{
			string name;
			string id;
			List<string> parts;
			List<string> sections;
			return PrepareToConvertBooks(books.FirstSelectedBookNum, text, jobPath, vrs, out id, out name, out parts, out sections);
		}

		/// <summary>
		/// Builds base names such as "&lt;jobPath&gt;/&lt;digits&gt;&lt;ID&gt;" with matching text
		/// parts and section prefixes. Concordance and index books lose their \conc, \nidx or \idx
		/// lines. A book with no \periph and no division marker gives one part. Otherwise each
		/// \periph gives a part, or each \pub, \toc, \intro and similar line gives a part, named
		/// "&lt;base&gt;&lt;NN&gt;periph &lt;section&gt;".
		/// </summary>
		private static List<string> PrepareToConvertBooks(int bookNum, string text, string jobPath, Dictionary<string, string> vrs, out string bookId, out string bookNumString, out List<string> parts1, out List<string> sections1)
		{
			var bookNames = new List<string>();
			sections1 = new List<string>();
			parts1 = new List<string>();
			var USFMtext = text;
			bookId = Canon.BookNumberToId(bookNum);
			bookNumString = PAUtilities.BookFileNameDigits(bookNum);
			string nameBase = Path.Combine(jobPath, bookNumString + bookId);
			if (nameBase.EndsWith("CNC", StringComparison.InvariantCultureIgnoreCase))
			{
				USFMtext = Regex.Replace(USFMtext, @"\\conc.*?\r\n", "");
			}
			if (nameBase.EndsWith("NDX", StringComparison.InvariantCultureIgnoreCase))
			{
				USFMtext = Regex.Replace(USFMtext, @"\\nidx.*?\r\n", "");
			}
			if (nameBase.EndsWith("TDX", StringComparison.InvariantCultureIgnoreCase))
			{
				USFMtext = Regex.Replace(USFMtext, @"\\idx.*?\r\n", "");
			}

			string[] periphParts = Regex.Split(USFMtext, @"(\\(?:periph\s+.*?)\n)");
			string[] peripheralParts = Regex.Split(USFMtext, @"((?i)\\(?:pub|toc|pref|intro|conc|glo|idx|nidx|chron|wm|maps|cov|spine)\s*?\n)");
			// A single book gets a section prefix only for concordance and index books; when the
			// concordance setting matters, it must be Yes.
			if (periphParts.Length == 1 && peripheralParts.Length == 1) // one book only
			{
				string sectionPrefix;
				if (nameBase.EndsWith("CNC", StringComparison.OrdinalIgnoreCase) && vrs["ppConcordance"] == "Yes")
				{
					sectionPrefix = "A8CNC";
				}
				else if (nameBase.EndsWith(PAUtilities.BookFileNameDigits(110) + "TDX", StringComparison.OrdinalIgnoreCase))
				{
					sectionPrefix = "AATDX";
				}
				else if (nameBase.EndsWith(PAUtilities.BookFileNameDigits(111) + "NDX", StringComparison.OrdinalIgnoreCase) && vrs["ppConcordance"] == "Yes")
				{
					sectionPrefix = "B1NDX";
				}
				else
				{
					sectionPrefix = "";
				}

				bookNames.Add(nameBase); // one section only here
				parts1.Add(USFMtext);
				sections1.Add(sectionPrefix);
			}
			else if (periphParts.Length > 1)
			{
				string text1 = periphParts[0];
				// a periph file

				for (var j = 1; j < periphParts.Length - 1; j = j + 2)
				{
					// i is the one-based peripheral number. It goes into the file name, and when
					// nothing is left of the label it picks the fallback character.
					var i = (j + 1) / 2;
					var label = periphParts[j].Substring(@"\periph".Length).Trim();
					if (label == "")
					{
						string msg =
							$"You need to specify a peripheral name after the \\periph markers in {bookId}.";
						var localized =
							string.Format(Localizer.Str("You need to specify a peripheral name after the \\periph markers in {0}."), bookId);
						throw new InvalidPADataException(msg, localized);
					}
					if (label.StartsWith(@"\", StringComparison.Ordinal))
					{
						string msg = string.Format("Peripheral names, located after the \\periph markers, cannot begin with a backslash. This line needs fixing: \"{0}\".", "\\periph " + label);
						var localized = string.Format(Localizer.Str("Peripheral names, located after the \\periph markers, cannot begin with a backslash. This line needs fixing: \"{0}\"."), "\\periph " + label);
						throw new InvalidPADataException(msg, localized);
					}
					// get a filename from the label : strip extraneous characters
					var m = Regex.Match(label, @"id=""(.*?)""");
					var id = m.Groups[1].Value;
					for (var k = 0; k < label.Length; k++)
					{
						if (!validPeripheralNameCharacters.Contains(label[k]))
						{
							label = label.Substring(0, k) + " " + label.Substring(k + 1);
						}
					}

					label = label.Trim();
					if (label == "")
					{
						label = validPeripheralNameCharacters.Substring(i, 1);
					}

					var pt = label.Substring(1).IndexOf(@"\", StringComparison.Ordinal);
					if (pt > 0)
					{
						periphParts[j + 1] = label.Substring(pt + 1) + "\r\n" + periphParts[j + 1];
						label = label.Substring(0, pt).TrimEnd();
					}

					var sf = id == "" ? PAUtilities.GetSectionPrefix(label.Split('|')[0]) : id;

					var bookName = nameBase + $"{i:D2}periph " + sf;
					bookNames.Add(bookName);
					sections1.Add(sf);
					// Each part begins with the text before the first \periph, so every part keeps
					// the book's \id lines.
					parts1.Add(text1 + periphParts[j] + periphParts[j + 1]);
				}
			}
			else
			{
				// a toc file
				var text0 = periphParts[0];
				// Only the first line is kept, up to the second backslash, so each division gets
				// just the book's \id line.
				var i = text0.IndexOf('\\', 1);
				if (i > 0)
				{
					text0 = text0.Substring(0, i);
				}

				text0 = text0.Trim();

				for (var j = 1; j < peripheralParts.Length - 1; j = j + 2)
				{
					var id = peripheralParts[j].Substring(1).Trim();
					id = id.EnsureNotStartsWith("id ", StringComparison.Ordinal);
					var sf = PAUtilities.GetSectionPrefix(id);
					var bookName = nameBase + $"{(j + 1) / 2:D2}periph " + id;
					bookNames.Add(bookName);
					sections1.Add(sf);
					parts1.Add(text0 + "\r\n" + @"\periph " + id + "\r\n" + peripheralParts[j + 1]);
				}

				// Text before the first division marker becomes a "preliminary" part at index 0
				// when it has more than one line.
				if (peripheralParts[0].Trim().Split('\r', '\n').Length > 1)
				{
					bookNames.Insert(0, nameBase + $"{0:D2}periph " + "preliminary");
					sections1.Insert(0, "");
					parts1.Insert(0, peripheralParts[0]);
				}
			}
			return bookNames;
		}

		/// <summary>
		/// Built on first use from the paragraph styles, excluding fp. The markers periph, usfm, h,
		/// toc1 and ie are added when missing. Callers share this one list.
		/// </summary>
		private List<string> ParagraphMarkers
		{
			get
			{
				if (paragraphMarkers == null)
				{
					paragraphMarkers = this.scrStylesheet.Tags.Where((t =>
									t.StyleType == ScrStyleType.scParagraphStyle && t.Marker != "fp")).Select(t => t.Marker).ToList();
					foreach (string marker in new[] { "periph", "usfm", "h", "toc1", "ie" })
					{
						if (!paragraphMarkers.Contains(marker))
							paragraphMarkers.Add(marker);
					}
				}

				return paragraphMarkers;
			}
		}

		/// <summary>
		/// Built once from ParagraphMarkers as it is at first use, so markers added to that list
		/// later are not included.
		/// </summary>
		private Regex EndsWithParagraphMarkerRegex
		{
			get
			{
				if (endsWithParagraphMarkerRegex == null)
				{
					var markers = ParagraphMarkers;
					string pattern = @"\\(" + string.Join("|", markers) + @")\s*$";
					endsWithParagraphMarkerRegex = new Regex(pattern);
				}

				return endsWithParagraphMarkerRegex;
			}
		}

		/// <summary>
		/// Character styles whose names do not end in "*", plus fp. &amp;&amp; binds tighter than
		/// ||, so fp is included whatever its style type.
		/// </summary>
		private List<string> CharacterMarkers =>
			this.characterMarkers ?? (this.characterMarkers = this.scrStylesheet.Tags.Where((t =>
									t.StyleType == ScrStyleType.scCharacterStyle && !t.Marker.EndsWith("*", StringComparison.Ordinal) || t.Marker == "fp")).Select(t => t.Marker).ToList());

		/// <summary>
		/// Markers whose text type includes scSection, plus level markers that are not poetic.
		/// ConvertParagraphMarker uses this list to detect a heading before \p or \ip.
		/// </summary>
		private List<string> SectionAndHeadingMarkers => this.sectionAndHeadingMarkers
			?? (this.sectionAndHeadingMarkers = this.scrStylesheet.Tags
			.Where(t => (t.TextType & ScrTextType.scSection) == ScrTextType.scSection ||
				LevelMarkers.Contains(t.Marker) && !t.HasTextProperty(TextProperties.scPoetic)).Select(t => t.Marker).ToList());

		/// <summary>
		/// Markers with any level 1–5 property, except those starting with "li".
		/// </summary>
		private List<string> LevelMarkers => this.levelMarkers ?? (this.levelMarkers = scrStylesheet.Tags.Where(t =>
									(t.HasTextProperty(TextProperties.scLevel_1) ||
									 t.HasTextProperty(TextProperties.scLevel_2) ||
									 t.HasTextProperty(TextProperties.scLevel_3) ||
									 t.HasTextProperty(TextProperties.scLevel_4) ||
									 t.HasTextProperty(TextProperties.scLevel_5)) &&
									!t.Marker.StartsWith("li", StringComparison.Ordinal)).Select(t => t.Marker).ToList());
	}
}
