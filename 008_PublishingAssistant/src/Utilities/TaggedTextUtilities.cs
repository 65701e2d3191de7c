using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using System.Text;
using System.Windows.Forms;
using InDesign;
using PtxUtils;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public partial class TaggedTextUtilities
	{
#if false // repeat: in 011's TaggedTextUtilities
		/// <summary>
        /// This constant indicates that sText is a valid InDesign TaggedText stream,
        /// and also that this tells InDesign what code page to expect/use when
        /// parsing the stream.
		/// </summary>
		public const string TAGGED_TEXT_UNICODE_DEF = "<UNICODE-WIN>";
#endif
#if false // repeat: in 011's TaggedTextUtilities
        public const string HIDDEN_RUBY_CONDITION_NAME = "HiddenRuby";
#endif
#if false // repeat: in 011's TaggedTextUtilities
        public const string HIDDEN_ATTRIBUTE_CONDITION_NAME = "HiddenAttribute";
#endif
#if false // repeat: in 011's TaggedTextUtilities
        public const string HIDDEN_MILESTONE_CONDITION_NAME = "HiddenMilestone";
#endif
#if false // repeat: in 011's TaggedTextUtilities
        public static string RemoveTaggedTextFormatting(string text)
        {
            // Strips the header only when it is followed by CRLF; every other <...> tag is then
            // removed by the regex.
            if (text.StartsWith(TAGGED_TEXT_UNICODE_DEF + "\r\n", StringComparison.InvariantCulture))
            {
                text = text.Substring(TAGGED_TEXT_UNICODE_DEF.Length + "\r\n".Length);
            }
            return Regex.Replace(text, "<[^<>]*>", "");
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
        public static List<string> GetCatsInIdString(string str)
        {
            List<string> catList = new List<string>();
            // The pattern matches backslash-escaped tags, so it only finds categories in text that
            // still holds escaped "\<" sequences.
            MatchCollection matches = Regex.Matches(str, @"\\<(Para|Char)Style:cat\\>(.*?)(\\<CharStyle:\\>|\\r\\n)");
            foreach (Match myMatch in matches)
            {
                string category = myMatch.Groups[2].ToString().Trim();
                catList.Add(category);
            }
            return catList;
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
        public static string GetCategoryName(string note)
        {
            string catName = "";
            Match m = Regex.Match(note, @"\\<(Para|Char)Style:cat\\>(.*?)(\\<CharStyle:\\>|\\r\\n)");
            if (m.Length > 0)
                catName = m.Groups[2].ToString().Trim();
            return catName;
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
        public static string GetNoteType(string noteText)
        {
            int startPosition = 0;
            while (startPosition < noteText.Length && (noteText[startPosition] < '0' || noteText[startPosition] > '9'))
            {
                startPosition++;
            }
            // Returns everything before the first ASCII digit, e.g. "fn12" gives "fn"; with no
            // digit the whole string is returned.
            return noteText.Substring(0, startPosition);
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
        public static string GetNoteId(string noteText)
        {
            int startPosition = 0;
            while (startPosition < noteText.Length && (noteText[startPosition] < '0' || noteText[startPosition] > '9'))
            {
                startPosition++;
            }
            int endPosition = startPosition;
            while (endPosition < noteText.Length && noteText[endPosition] >= '0' && noteText[endPosition] <= '9')
            {
                endPosition++;
            }

            // Returns the first run of ASCII digits, e.g. "fn12a" gives "12"; with no digit it
            // returns "".
            return noteText.Substring(startPosition, endPosition - startPosition);
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
        public static void ConcatTaggedTextFiles(string input1, string input2, string output)
        {
            string text1 = File.ReadAllText(input1, Encoding.Unicode);
            // Makes sure text1 ends in CRLF so the first appended line starts on its own line.
            if (!text1.EndsWith("\r\n", StringComparison.Ordinal))
            {
                if (text1.EndsWith("\n", StringComparison.Ordinal) ||
                    text1.EndsWith("\r", StringComparison.Ordinal))
                    text1 = StringUtilities.Left(text1, -1) + "\r\n";
                else
                    text1 += "\r\n";
            }

            string text2 = File.ReadAllText(input2, Encoding.Unicode);

            string line;
            // Reads every line of input2, blank lines included, until the text is used up.
            while (text2.Length > 0)
            {
                line = StringUtilities.NextDelimiter(ref text2, "\r\n");
                // Header lines from the second file are skipped so the output keeps only the first
                // file's header.
                if (!line.Trim().StartsWith(TAGGED_TEXT_UNICODE_DEF, StringComparison.Ordinal) &&
                    !line.Trim().StartsWith("<Version", StringComparison.Ordinal) &&
                    !line.Trim().StartsWith("<Define", StringComparison.Ordinal))
                {
                    text1 += line + "\r\n";
                }
            }

            File.WriteAllText(output, text1, Encoding.Unicode);
        }
#endif

        #region Find href and anchors in text

#if false // repeat: in 011's TaggedTextUtilities
        /// <summary>
        /// This finds the position of each anchor (<Anchor:link-id="1234">) in the text &
        /// returns a Dictionary with the link-id and position of each one found
        /// </summary>
        /// <param name="text"></param>
        /// <returns></returns>
        public static Dictionary<string, int> FindIndexesOfAnchors(string text)
        {
            int tagcount = 0;
            int tableCount = 0;
            int rCount = 0;
            Dictionary<string, int> idList = new Dictionary<string, int>();
            for (int i = 0; i < text.Length; i++)
            {
                // rCount counts text characters outside tags and tables; table and row starts
                // adjust it because each anchor is counted as one character.
                if (text.Substring(i).StartsWith("<TableStart", StringComparison.Ordinal))
                {
                    tableCount++;
                    rCount--; // the anchor== \r before it hits the end of the table
                }
                if (text.Substring(i).StartsWith("<TableEnd", StringComparison.Ordinal))
                {
                    tableCount--;
                }
                if (text.Substring(i).StartsWith("<RowStart", StringComparison.Ordinal))
                {
                    rCount++; // the anchor== \r before it hits the end of the row
                }
                if (text[i] != '\r')
                {
                    if (text[i] == '<')
                    {
                        tagcount++;
                    }
                    if (tagcount == 0 && tableCount == 0)
                    {
                        rCount++;
                    }
                    if (text[i] == '>')
                    {
                        tagcount--;
                    }
                }
                if (text.Substring(i).StartsWith("link-id=\"", StringComparison.Ordinal))
                {
                    string id = Regex.Match(text.Substring(i), "link-id=\"([^\"]*)\"").Groups[1].Value;
                    // Adding a link-id that is already present throws, so every id must be unique
                    // within the text.
                    idList.Add(id, rCount - 1);
                    rCount++; // count the <Anchor> \r to indicate it has been processed
                }
            }
            return (idList);
        }
#endif
#if false // repeat: in 011's TaggedTextUtilities
        /// <summary>
        /// This adds the anchor definitions to the end of the text from the Dictionary
        /// </summary>
        /// <param name="text"></param>
        /// <returns></returns>
        public static string AddAnchorDefinitionsToTaggedText(string text)
        {
            if (!text.Contains("link-id=\""))
                return (text);
            Dictionary<string, int> idList = FindIndexesOfAnchors(text);
            int key_i = 1;
            foreach (KeyValuePair<string, int> kvp in idList)
            {
                // Destination keys are numbered from 1 in dictionary enumeration order, each
                // pointing to the index found above.
                text += "<HyperlinkDestDefn:=<HyperlinkDestName:" + kvp.Key + "><HyperlinkDestKey:" + key_i + "><HyperlinkDestIndex:" + kvp.Value + "><IsParagraphDest:0><Hidden:0>>";
                key_i++;
            }
            return (text);
        }
#endif

        #endregion Find href and anchors in text

        #region Layout of Splitter

		public static string UnescapeIdStrings(string text)
		{
			StringBuilder sb = new StringBuilder();
			bool wasEscape = false;
			foreach (char c in text)
			{
				if (c == '\\')
				{
					// A double backslash becomes one backslash, and a lone backslash is dropped:
					// "a\\<b" gives "a<b".
					if (wasEscape)
					{
						sb.Append(c);
						wasEscape = false;
					}
					else
						wasEscape = true;
				}
				else 
				{
					 sb.Append(c);
					 wasEscape = false;
				}
			}
			return sb.ToString();
		}

#if false // repeat: in 011's TaggedTextUtilities
        public static string[] GetChapterLabels(string bookText, bool verbose)
        {
            List<string> chapterLabelCache = new List<string>();

            bool labelBeforeOne = Regex.IsMatch(bookText, @"\\cl\s[^\\]+[ \r\n]*\\c\s1\W", RegexOptions.Multiline);
            bool labelBeforeNonOne = Regex.IsMatch(bookText, @"\\cl\s[^\\]+[\W]*\\c\s([^1]\W|[0-9]{2,3})", RegexOptions.Multiline);
            bool labelAfterChapters = Regex.IsMatch(bookText, @"\\c\s[0-9]+[\W]*\\cl\s", RegexOptions.Multiline);

            MatchCollection clmatches = Regex.Matches(bookText, @"\\cl\s[^\r\n\\]+");
            MatchCollection cmatches = Regex.Matches(bookText, @"\\c\s([^\r\n\\]+)");
            // In the two warning cases an empty array is returned, so no labels are applied.
            if (labelBeforeOne && labelAfterChapters)
            {
                if (verbose)
                    MessageBox.Show(Localizer.Str("You cannot have both \\cl before \\c 1 and \\cl following \\c markers in the same book. The \\cl markers following \\c's will be ignored."), Localizer.Str("Marker Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else if (labelBeforeNonOne)
            {
                if (verbose)
                    MessageBox.Show(Localizer.Str("You cannot have any \\cl markers before any chapters other than \\c 1. The other \\cl markers preceding \\c's will be ignored."), Localizer.Str("Marker Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else if (labelAfterChapters)
            {
                if (clmatches.Count != cmatches.Count)
                {
                    string msg1 = $"Every chapter in the book must contain a \\cl when using \\cl following chapter numbers. This book contains {cmatches.Count} chapters but {clmatches.Count} \\cl markers.";
                    string msg2 = String.Format(Localizer.Str("Every chapter in the book must contain a \\cl when using \\cl following chapter numbers. This book contains {0} chapters but {1} \\cl markers."), cmatches.Count, clmatches.Count);
                    throw new InvalidPADataException(msg1, msg2);
                }
                for (int i = 0; i < clmatches.Count; i++)
                {
                    int cVal;
                    try
                    {
                        // Convert.ToInt16 also throws OverflowException above 32767, and that case
                        // is not caught here.
                        cVal = Convert.ToInt16(cmatches[i].Groups[1].Value);
                    }
                    catch(FormatException fExcept)
                    {
                        ErrorUtils.LogException(fExcept);
                        string msg1 = $"There's a problem with this chapter field: \"{cmatches[i].Value}\".";
                        string msg2 = String.Format(Localizer.Str("There's a problem with this chapter field: \"{0}\"."), cmatches[i].Value);
                        throw new InvalidPADataException(msg1, msg2);
                    }
                    // The array is indexed by chapter number, so index 0 and any skipped chapters
                    // stay "".
                    while (chapterLabelCache.Count <= cVal)
                        chapterLabelCache.Add("");

                    // Substring(3) drops the "\cl" marker before trimming the label text.
                    chapterLabelCache[cVal] = clmatches[i].Value.Substring(3).Trim();
                }
            }
            return (chapterLabelCache.ToArray());
        }
#endif

#if false // repeat: in 011's TaggedTextUtilities
		public static string[] XT_MARKERS = new string[] {"xt", "xdc", "xnt", "xot"};
#endif

		#endregion Layout of Splitter

	}
}
