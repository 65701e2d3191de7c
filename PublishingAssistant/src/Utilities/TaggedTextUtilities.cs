using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using System.Globalization;
using SIL.Scripture;
using System.Text;
using System.Windows.Forms;
using PublishingAssistant.PAForms;
using PtxUtils;
using NetLoc;
using SIL.Extensions;
using Paratext.Data;

namespace PublishingAssistant.Utilities
{
	public partial class TaggedTextUtilities
	{
		public const string TAGGED_TEXT_UNICODE_DEF = "<UNICODE-WIN>";
		public const string RUBY_START_MARKER = "Ruby:Markup:Start";
		public const string RUBY_END_MARKER = "Ruby:Markup:End";
		public const string HIDDEN_NEW_CHECKSUM_PLACEHOLDER = "newKeyPlaceholder";
		public const string HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER = "previousKeyPlaceholder";
		public const string HIDDEN_RUBY_CONDITION_NAME = "HiddenRuby";
		public const string HIDDEN_ATTRIBUTE_CONDITION_NAME = "HiddenAttribute";
		public const string HIDDEN_MILESTONE_CONDITION_NAME = "HiddenMilestone";
		public const string HIDDEN_NUMBER_CONDITION_NAME = "HiddenNumber";
		public const string HIDDEN_CHAPTER_CONDITION_NAME = "HiddenChapter";
		public const string HIDDEN_MARKER_CONDITION_NAME = "HiddenMarker";
		public const string HIDDEN_FIELD_CONDITION_NAME = "HiddenField";
		public const string HIDDEN_NOTE_CONDITION_NAME = "HiddenNote";
		public const string HIDDEN_CATEGORY_CONDITION_NAME = "HiddenCategory";
		public const string HIDDEN_ILLUSTRATION_CONDITION_NAME = "HiddenIllustration";
		public const string HIDDEN_INTERNAL_CONDITION_NAME = "HiddenInternal";
		public static string[] AllConditions = {HIDDEN_ATTRIBUTE_CONDITION_NAME, HIDDEN_MILESTONE_CONDITION_NAME, HIDDEN_RUBY_CONDITION_NAME, HIDDEN_NUMBER_CONDITION_NAME, HIDDEN_CHAPTER_CONDITION_NAME, HIDDEN_MARKER_CONDITION_NAME, HIDDEN_FIELD_CONDITION_NAME, HIDDEN_NOTE_CONDITION_NAME, HIDDEN_CATEGORY_CONDITION_NAME, HIDDEN_ILLUSTRATION_CONDITION_NAME};

		public const string DEFAULT_F_NOTE_CALLER_SEQUENCE = "a b c d e f g h i j k l m n o p q r s t u v w x y z";
		public const string DEFAULT_X_REF_CALLER_SEQUENCE = "†";

		public const string FAKE_ITALIC = "+Fake Italic";
		public const string FAKE_BOLD = "+Fake Bold";
		public const string FAKE_BOLD_ITALIC = "+Fake Bold Italic";

		public const string DEFAULT_BOLD_WEIGHT = "10 ‰";
		public const string NO_WEIGHT = "0 ‰";

		public const string DEFAULT_ITALIC_SKEW = "10 °";
		public const string NO_SKEW = "0 °";

		public const string PARATEXT_HYPHENATED_WORDS = "Paratext - hyphenatedWords.txt";
		public static string[] XT_MARKERS = { "xt", "xdc", "xnt", "xot" };
		public static string[] HIDDEN_FIELDS = { "periph", "usfm", "h", "toc1", "sts" };

		/// <summary>
		/// Remove the simple tag elements (e.g., <CellStyle...>) from a tagged text file.
		/// </summary>
		/// <param name="text"></param>
		/// <returns></returns>
		public static string RemoveTaggedTextFormatting(string text)
		{
			// Only a header followed by CRLF is removed; a header ending in a bare LF stays and
			// its tag is then stripped by the regex below, leaving the newline in the text.
			if (text.StartsWith(TAGGED_TEXT_UNICODE_DEF + "\r\n", StringComparison.InvariantCulture))
				text = text.Substring(TAGGED_TEXT_UNICODE_DEF.Length + 2);
			// Match regular style tag elements
			return Regex.Replace(text, "<[^<>]*>", "");
		}

		/// <summary>
		/// Returns the trimmed category name of every HiddenCategory marker in its escaped form,
		/// with the backslash before each angle bracket, and only while the key fields still hold
		/// the placeholders, not the numbered keys.
		/// </summary>
		public static List<string> GetCatsInIdString(string str)
		{
			var strings = new List<string>();

			var conditionalTextRegex =
				"\\\\<cConditionalText:HiddenCategory\\\\>" + HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER + ":" + HIDDEN_NEW_CHECKSUM_PLACEHOLDER + ":Cat:([^:]*):\\\\<cConditionalText:\\\\>";
			foreach (Match match in Regex.Matches(str, conditionalTextRegex))
			{
				strings.Add(match.Groups[1].Value.Trim());
			}

			return strings;
		}

		public static string GetCategoryName(string note)
		{
			// This is a slight duplication of GetCatsInIdString.
			var ret = "";
			// Finds the same unescaped marker as GetCatsInIdString but returns only the first
			// match, or an empty string when there is none.
			var m = Regex.Match(note, "\\\\<cConditionalText:" + HIDDEN_CATEGORY_CONDITION_NAME + "\\\\>" + HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER + ":" + HIDDEN_NEW_CHECKSUM_PLACEHOLDER + ":Cat:([^:]*):\\\\<cConditionalText:\\\\>");
			if (m.Length > 0)
				ret = m.Groups[1].Value.Trim();
			return ret;
		}

		/// <summary>
		/// Returns everything before the first ASCII digit, for example "fn12" gives "fn"; with no
		/// digit the whole string comes back.
		/// </summary>
		public static string GetNoteType(string noteText)
		{
			// Find the index of the first digit.
			var ichFirstDigit = 0;
			while (ichFirstDigit < noteText.Length && (noteText[ichFirstDigit] < '0' || noteText[ichFirstDigit] > '9'))
				++ichFirstDigit;
			return noteText.Substring(0, ichFirstDigit);
		}

		/// <summary>
		/// Returns the first run of ASCII digits, for example "fn12a" gives "12"; with no digit the
		/// result is an empty string.
		/// </summary>
		public static string GetNoteId(string noteText)
		{
			// Find the index of the first digit.
			var ich = 0;
			while (ich < noteText.Length && (noteText[ich] < '0' || noteText[ich] > '9'))
				++ich;
			// Find the index of the next non-digit character (after ich).
			var ichLim = ich;
			while (ichLim < noteText.Length && (noteText[ichLim] >= '0' && noteText[ichLim] <= '9'))
				++ichLim;
			return noteText.Substring(ich, ichLim - ich);
		}

		/// <summary>
		/// Concatenate two tagged text files.
		/// </summary>
		/// <param name="input1"></param>
		/// <param name="input2"></param>
		/// <param name="output"></param>
		public static void ConcatTaggedTextFiles(string input1, string input2, string output)
		{
			string result = File.ReadAllText(input1, Encoding.Unicode);

			// The first file is made to end in exactly one CRLF so the lines appended from the
			// second file start on a new line; a lone trailing LF or CR is replaced, not doubled.
			if (!result.EndsWith("\r\n", StringComparison.Ordinal))
			{
				if (result.EndsWith("\n", StringComparison.Ordinal) || result.EndsWith("\r", StringComparison.Ordinal))
					result = StringUtilities.Left(result, -1) + "\r\n";
				else
					result += "\r\n";
			}

			StringBuilder newResult = new StringBuilder(result);

			string[] newContent = File.ReadAllText(input2, Encoding.Unicode).Split(new [] { "\r\n" },
				StringSplitOptions.None);

			foreach (string str in newContent)
			{
				string s = str.TrimStart();
				// Header, version and definition lines of the second file are dropped, so only the
				// first file's header is kept in the joined output.
				if (s.StartsWith(TAGGED_TEXT_UNICODE_DEF, StringComparison.Ordinal) ||
					s.StartsWith("<Version", StringComparison.Ordinal) ||
					s.StartsWith("<Define", StringComparison.Ordinal)) continue;
				newResult.Append(str + "\r\n");
			}

			// Numbered keys from both files are reset to placeholders and then renumbered in a
			// single pass, so the joined file has one unbroken key chain, not two that both start
			// at zero.
			result = Regex.Replace(newResult.ToString(), "(<cConditionalText:[A-Za-z_]*>)\\d{6}:\\d{6}:", "$1previousKeyPlaceholder:newKeyPlaceholder:");
			result = CreateConditionalChecksums(result);
			File.WriteAllText(output, result, Encoding.Unicode);
		}

		public static bool IsCJKJob(Dictionary<string, string> vrs)
		{
			return vrs["ppJobType"] == "CJKGrid" && vrs["ppIDVersionRegion"] == "CJK";
		}

		/// <summary>
		/// Finds the anchor index from the top left corner of the page to the link-id anchor.
		/// </summary>
		/// <param name="text"></param>
		/// <returns></returns>
		public static Dictionary<string, int> FindIndexesOfAnchors(string text)
		{
			int tableNestingLevel = 0;
			int inTaggedTextElement = 0;

			// This is the number of technical character spaces used for in-line tagged text elements and table codes.
			int numberOfAnchors = 0;

			Dictionary<string, int> result = new Dictionary<string, int>();
			// Walks the text one character at a time and counts the character positions the layout
			// program will see, skipping tags, CRs and table content, so each link-id can be
			// mapped to the position of its anchor.
			for (int i = 0; i < text.Length; i++)
			{
				// Is there a table element?
				if (text.Substring(i).StartsWith("<TableStart", StringComparison.Ordinal))
				{
					tableNestingLevel++;
					// Pairs with the increment made at each row start, so a table with n rows adds
					// n - 1 to the count, since the table body itself is not counted.
					numberOfAnchors--;
				}
				if (text.Substring(i).StartsWith("<TableEnd", StringComparison.Ordinal))
					tableNestingLevel--;

				// Row start.
				if (text.Substring(i).StartsWith("<RowStart", StringComparison.Ordinal))
					numberOfAnchors++;

				// Can't have a \r or \n in note link anchors in tagged text
				if (text[i] == '\r') continue;
				if (text[i] == '<') inTaggedTextElement++;
				if (inTaggedTextElement == 0 && tableNestingLevel == 0) numberOfAnchors++;
				if (text[i] == '>') inTaggedTextElement--;

				// Notes.
				if (text.Substring(i).StartsWith("link-id=\"", StringComparison.Ordinal))
				{
					string id = Regex.Match(text.Substring(i), "link-id=\"([^\"]*)\"").Groups[1].Value;
					// The link-id attribute sits inside a tag, so the count was last raised by the
					// character just before the tag; that position is recorded, and the extra
					// increment afterwards reserves a position for the anchor itself.
					result.Add(id, numberOfAnchors - 1);
					numberOfAnchors++;
				}
			}

			return result;
		}

		public static string AddAnchorDefinitionsToTaggedText(string text)
		{
			return text;
		}

		/// <summary>
		/// Escapes all the tagged text discretionary characters.
		/// </summary>
		/// <param name="text"></param>
		/// <returns></returns>
		public static string EscapeTaggedTextStrings(string text)
		{
			// Puts a backslash before each tagged-text special character, for example "a:b"
			// becomes "a\:b"; UnescapeTaggedTextStrings undoes this.
			return Regex.Replace(text, "(_|,|\\\\|{|}|\\[|\\]|\\(|\\)|\\+|\\?|=|:|;|<|>)", "\\$1");
		}

		/// <summary>
		/// Removes escapes.
		/// </summary>
		/// <param name="text"></param>
		/// <returns></returns>
		public static string UnescapeTaggedTextStrings(string text)
		{
			// A single backslash is dropped and a double backslash gives one backslash; a trailing
			// lone backslash is dropped.
			var result = new StringBuilder();
			bool inEscape = false;
			foreach (var ch in text)
			{
				if (ch == '\\')
				{
					if (inEscape)
					{
						result.Append(ch);
						inEscape = false;
					}
					else
					{
						inEscape = true;
					}
				}
				else
				{
					result.Append(ch);
					inEscape = false;
				}
			}
			return result.ToString();
		}

		public static string FormatConditionalText(string conditionName, string data, BreakingChanges breakingChanges, bool breaking, bool escapeForID = false)
		{
			// The data must already hold at least two colon-separated fields; the two placeholder
			// keys are put in front of it and are numbered later by CreateConditionalChecksums.
			if (data.Count(x => x.Equals(':')) < 2)
			{
				throw new ArgumentException("The data must have at least two colons.");
			}
			var newData = HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER + ":" + HIDDEN_NEW_CHECKSUM_PLACEHOLDER + ":" + data;

			string tt = "<cConditionalText:" + conditionName + ">" + newData + "<cConditionalText:>";
			return escapeForID ? tt.Replace("<", "\\<").Replace(">", "\\>") : tt;
		}

		public static string FormatConditionalParagraph(string conditionName, string paraStyle, string data, bool escapeForID = false)
		{
			if (data.Count(x => x.Equals(':')) < 2)
			{
				throw new ArgumentException("The data must have at least two colons.");
			}
			var newData = HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER + ":" + HIDDEN_NEW_CHECKSUM_PLACEHOLDER + ":" + data;

			string tt = "<ParaStyle:" + paraStyle + "><cConditionalText:"  + conditionName + ">" + newData + "<cConditionalText:>";
			return escapeForID ? tt.Replace("<", "\\<").Replace(">", "\\>") : tt;
		}

		/// <summary>
		/// Static state shared by CreateConditionalChecksums and its replacer, so concurrent calls
		/// would interleave their numbering.
		/// </summary>
		static int previousConditionalKey;

		public static string CreateConditionalChecksums(string input)
		{
			// Keys chain one after another: the first marker gets 000000:000001, the next
			// 000001:000002, and so on. Each key is padded to at least six digits, and numbers
			// from 1000000 up come out with seven.
			previousConditionalKey = 0;
			return Regex.Replace(input, HIDDEN_PREVIOUS_CHECKSUM_PLACEHOLDER + ":" + HIDDEN_NEW_CHECKSUM_PLACEHOLDER, ConditionalChecksumReplace);
		}

		private static string ConditionalChecksumReplace(Match m)
		{
			var previousKey = previousConditionalKey.ToString().PadLeft(6, '0');
			previousConditionalKey++;
			var newKey = previousConditionalKey.ToString().PadLeft(6, '0');
			return previousKey + ":" + newKey;
		}

		public static string RemoveEscapeChars(string s, bool ignoreDoubleQuotes = true)
		{
			// The order matters: the escaped angle brackets are unescaped first, so that any
			// doubled brackets that result can then be escaped again when ignoreDoubleQuotes is
			// set.
			var _ = s.Replace(@"\<", "<"); // We always need this case.
			if (ignoreDoubleQuotes)
				_ = _.Replace(@"<<", @"\<\<"); // <<, when not ignoring <'s, allows << correctly to appear. For example, "He said <<Hello! I'm <<today>>>>".
			_ = _.Replace(@"\>", ">"); // We always need this case.
			if (ignoreDoubleQuotes)
				_ = _.Replace(@">>", @"\>\>");
			// The literal sequence \r\n has to be replaced before \r and \n on their own, or it
			// would turn into two line breaks.
			_ = _.Replace(@"\r\n", "\r\n");
			_ = _.Replace(@"\r", "\r\n");
			_ = _.Replace(@"\n", "\r\n");
			return _;
		}

		public static string AddEscapeChars(string s)
		{
			// Escapes CRLF before CR and LF, so that one line break becomes a single \r\n
			// sequence.
			return s.Replace("<", @"\<").Replace(">", @"\>").Replace("\r\n", @"\r\n").Replace("\r", @"\r").Replace("\n", @"\n");
		}

		/// <summary>
		/// Gets a default call sequence value for footnote and cross-reference callers if none is supplied.
		/// </summary>
		/// <returns></returns>
		public static string GetCallerSequence(string ppValue, string ppControlName, ScrText scrText)
		{
			// Only an empty string falls back to the default; a null value is returned as it is.
			string newValue = ppValue == "" ? GetDefaultCallerSequence(ppControlName, scrText) : ppValue;
			return newValue;
		}

		public static string GetDefaultCallerSequence(string ppControlName, ScrText scrText)
		{
			string defaultSequence;
			// A project's own caller list takes precedence; the built-in sequences are used when
			// the project is null or its list is empty.
			if (ppControlName == "ppFNoteCallerSequence" || ppControlName == "f" || ppControlName == "ppEFNoteCallerSequence" || ppControlName == "ef")
			{
				defaultSequence = scrText?.Language.FootnoteCallers;
				if (String.IsNullOrEmpty(defaultSequence))
					defaultSequence = DEFAULT_F_NOTE_CALLER_SEQUENCE;
			}
			else if (ppControlName == "ppXRefCallerSequence" || ppControlName == "x")
			{
				defaultSequence = scrText?.Language.CrossReferenceCallers;
				if (String.IsNullOrEmpty(defaultSequence))
					defaultSequence = DEFAULT_X_REF_CALLER_SEQUENCE;
			}
			else
			{
				throw new NotSupportedException("This can only be called with call sequence controls. It was called with " +
					ppControlName + ".");
			}
			return defaultSequence;
		}

		/// <summary>
		/// Converts a PA Key value to its default units.
		/// </summary>
		/// <param name="vrs"></param>
		/// <param name="ppKey"></param>
		/// <returns></returns>
		public static double GetMeasurementInDefaultUnits(Dictionary<string, string> vrs, string ppKey)
		{
			return GetMeasurementInDefaultUnits(vrs, ppKey, UI.TestMode);
		}

		protected static double GetMeasurementInDefaultUnits(Dictionary<string, string> vrs, string ppKey, bool testMode)
		{
			var cmsKey = StringUtilities.ReplacePPPrefix(ppKey, "ss");
			// A stored key with the ss prefix is taken as an already converted value, but it is
			// ignored in test mode.
			if (vrs.ContainsKey(cmsKey) && !testMode)
				return ParseUtilities.SafeParseDouble(vrs[cmsKey]);

			MeasuringUnits units = JobSpecificationsFormConfiguration.GetDefaultUnit(ppKey);
			// A line-based unit can't be converted here, so points stand in for it, and outside
			// test mode a line-based unit throws.
			if (units == MeasuringUnits.MuLines)
			{
				units = MeasuringUnits.MuPoints;
				if (!UI.TestMode)
				{
					throw new NotSupportedException("This should never be called outside of test mode");
				}
			}

			return UnitUtilities.ConvertStringValueToUnits(vrs[ppKey], units, units);
		}

		public static string GetMeasurementStringInDefaultUnits(Dictionary<string, string> vrs, string ppKey)
		{
			return GetMeasurementInDefaultUnits(vrs, ppKey).ToString("F6", CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// This is so that 12.0000005 displays and gets entered into the xml file as 12.000000 and not 12.000001.
		/// </summary>
		/// <param name="vrs"></param>
		/// <param name="ppKey"></param>
		/// <returns></returns>
		public static string GetMeasurementStringInDefaultUnitsRoundingDown(Dictionary<string, string> vrs, string ppKey)
		{
			// Note that the reason we don't use this as the getter for the control is that it can throw an exception.
			// The rounding needs to be done after the tests (%s are valid in ppKeys).
			if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.BodyFramePlacement))
			{
				// Taking 0.0000005 away before formatting with F6 makes the value round down, for
				// example 12.0000005 gives 12.000000, and the Max keeps the result from going
				// below zero.
				return Math.Max(0, GetMeasurementInDefaultUnits(vrs, ppKey) - 0.0000005)
					.ToString("F6", CultureInfo.InvariantCulture);
			}
			return GetMeasurementStringInDefaultUnits(vrs, ppKey);
		}

		/// <summary>
		/// Extracts chapter labels from a sfm file and code.
		/// This used to allow the alternate chapter numbers from
		/// sfm files to be used when the comment and footnote managers
		/// need to generate glossary entries and books labels.
		/// </summary>
		/// <param name="bookText"></param>
		/// <param name="verbose"></param>
		/// <returns></returns>
		public static string[] GetChapterLabels(string bookText, bool verbose)
		{
			var chapterLabels = new List<string>();

			//These regular expressions below are to accommodate different chapter representations as established in a project

			//1. "\cl label \c 1"
			//\cl marker appears before the \c marker with at least one whitespace between the \c and 1 (indicating no verses in chapter 1)
			//Example: \cl label \c 1 ... \c 2...
			bool isChapterLabelBeforeChaptersProj = Regex.IsMatch(bookText, @"\\cl\s[^\\]+[ \r\n]*\\c\s1\W", RegexOptions.Multiline);

			//2. "\cl label verse text \c 1" -- not matched in the above regex
			//\cl marker appears before the \c marker with hash preceding the 1 (indicating there is no white space between \c and 1)
			//Example: \cl label 1 reading... \c2...
			bool isChapterLabelBeforeChaptersProjV3 = Regex.IsMatch(bookText, @"\\cl\s[^\\]+[\W]*\\c\s([^1]\W|[0-9]{2,3})", RegexOptions.Multiline);

			//3. "\c 1 \cl label"
			//\cl marker appears after the \c marker with any spaces in chapter number
			//Example: \c 1 ... \cl label \c 2 ...
			bool isChapterLabelAfterChaptersProj = Regex.IsMatch(bookText, @"\\c\s[0-9]+[\W]*\\cl\s", RegexOptions.Multiline);

			MatchCollection chWithChLabels = Regex.Matches(bookText, @"\\cl\s[^\r\n\\]+");
			MatchCollection chLabels = Regex.Matches(bookText, @"\\c\s([^\r\n\\]+)");

			// When a book uses both placements, the warning is shown and an empty array is
			// returned.
			if (isChapterLabelBeforeChaptersProj && isChapterLabelAfterChaptersProj)
			{
				if (verbose)
					UI.TestableMessageBox("You cannot have both \\cl before \\c 1 and " +
						"\\cl following \\c markers in the same book. The \\cl markers following \\c's " +
						"will be ignored.",
						Localizer.Str("You cannot have both \\cl before \\c 1 and \\cl following \\c markers in the same book. " +
						"The \\cl markers following \\c's will be ignored."), Localizer.Str("Marker Error"), MessageBoxButtons.OK,
							MessageBoxIcon.Warning);
			}
			else if (isChapterLabelBeforeChaptersProjV3)
			{
				if (verbose)
					UI.TestableMessageBox("You cannot have any \\cl markers before any chapters other than \\c 1. The other " +
						"\\cl markers preceding \\c's will be ignored.", Localizer.Str("You cannot have any \\cl markers before any chapters other than \\c 1. " +
						"The other \\cl markers preceding \\c's will be ignored."), Localizer.Str("Marker Error"),
							MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			else if (isChapterLabelAfterChaptersProj)
			{
				if (chLabels.Count != chWithChLabels.Count)
				{
					string message = $"Every chapter in the book must contain a \\cl when using " +
						"\\cl following chapter numbers. This book contains " +
						$"{chLabels.Count} chapters but {chWithChLabels.Count} \\cl markers.";

					string messageToUser = string.Format(Localizer.Str("Every chapter in the book must contain a \\cl when using " +
						"\\cl following chapter numbers. This book contains {0} chapters but {1} \\cl markers."),
						chLabels.Count, chWithChLabels.Count);

					throw new InvalidPADataException(message, messageToUser);
				}

				// The nth \cl is paired with the nth \c, so the two counts must match; a chapter
				// number above 32767 or a non-numeric one throws.
				for (var i = 0; i < chWithChLabels.Count; i++)
				{
					int chNumber;
					try
					{
						chNumber = Convert.ToInt16(chLabels[i].Groups[1].Value);
					}
					catch (FormatException e)
					{
						ErrorUtils.LogException(e);
						string message = $@"There's a problem with this chapter field: """ +
						chLabels[i].Value + @""".";
						string messageToUser = string.Format(Localizer.Str("There's a problem with this chapter field: \"{0}\"."),
							chLabels[i].Value);
						throw new InvalidPADataException(message, messageToUser);
					}
					// The array is indexed by chapter number; index 0 and any chapters that are
					// skipped keep an empty label.
					while (chapterLabels.Count <= chNumber)
						chapterLabels.Add("");
					// Substring(3) drops the \cl marker and the whitespace that follows it.
					chapterLabels[chNumber] = chWithChLabels[i].Value.Substring(3).Trim();
				}
			}

			return chapterLabels.ToArray();
		}

		public static double GutterWidth(Dictionary<string, string> vrs)
		{
			// A missing or blank gutter value falls back to 4 mm; the result is given in points.
			return UnitUtilities.ConvertStringValueToUnits(vrs["ppColumnGutter"], MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints,
				UnitUtilities.ConvertUnits(4, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints));
		}

		public static double ColumnWidth(Dictionary<string, string> vrs)
		{
			// Each column gets an equal share of the ink width; a column count of zero divides by
			// zero.
			return PageInkWidth(vrs) / ParseUtilities.ParseDouble(vrs["ppNumberOfColumns"]);
		}

		public static double PageInkWidth(Dictionary<string, string> vrs)
		{
			// Page width minus both margins and the gutters, in points. With the defaults and two
			// columns: 135 − 14 − 10 − 4 = 107 mm of ink.
			return UnitUtilities.ConvertStringValueToUnits(vrs["ppPageWidth"], MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints, UnitUtilities.ConvertUnits(135, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints))
				- UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginInside"], MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints, UnitUtilities.ConvertUnits(14, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints))
				- UnitUtilities.ConvertStringValueToUnits(vrs["ppMarginOutside"], MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints, UnitUtilities.ConvertUnits(10, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints))
				- GutterWidth(vrs) * (ParseUtilities.ParseDouble(vrs["ppNumberOfColumns"]) - 1);
		}

		public static double SecondaryColumnWidth(Dictionary<string, string> vrs)
		{
			double secondaryProjectColWidth;
			if (vrs["ppDiglotSecondaryProjectColWidth"].Contains("%") || vrs["ppDiglotSecondaryProjectColWidth"] == "0" ||
				vrs["ppDiglotSecondaryProjectColWidth"] == "")
			{
				// A value in percent is a share of the page ink width; an empty value or zero
				// means 50%.
				double percentage = ParseUtilities.SafeParseDouble(vrs["ppDiglotSecondaryProjectColWidth"].Replace("%", ""));
				if (percentage == 0)
					percentage = 50;

				secondaryProjectColWidth = (PageInkWidth(vrs) * percentage / 100);
			}
			else
			{
				secondaryProjectColWidth = UnitUtilities.ConvertStringValueToUnits(vrs["ppDiglotSecondaryProjectColWidth"],
					MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints, 0);
			}

			return secondaryProjectColWidth;
		}

		/// <summary>
		/// Parses "name,value;name,value;" into pairs. Each pair must end with ';'; text left over
		/// after the last ';' throws, but only once enumeration reaches the end.
		/// </summary>
		public static IEnumerable<Tuple<string, string>> ParseRunInGrepStyles(string runInGrepStyle)
		{
			if (runInGrepStyle == "none")
				yield break;
			var sb1 = new StringBuilder(10);
			var sb2 = new StringBuilder(20);
			bool inName = true;
			foreach (var ch in runInGrepStyle)
			{
				if (ch == ',')
					inName = false;
				else if (ch == ';')
				{
					inName = true;
					yield return new Tuple<string, string>(sb1.ToString(), sb2.ToString());
					sb1 = new StringBuilder(10);
					sb2 = new StringBuilder(20);
				}
				else if (inName)
					sb1.Append(ch);
				else
					sb2.Append(ch);
			}
			if (sb1.Length > 0 || sb2.Length > 0)
				throw new System.ArgumentException("The feature string didn't parse correctly.");
		}
	}
}
