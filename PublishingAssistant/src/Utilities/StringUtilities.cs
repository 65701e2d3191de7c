using System;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using NetLoc;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
    public static partial class StringUtilities
    {
        /// <summary>
        /// Import form wraps the joiner in a character-style tag; export uses the bare U+2060.
        /// </summary>
        public const string IMPORT_WJ = "<CharStyle:wordJoiner>\u2060<CharStyle:>";      // This is the character we insert for word joiners in the ICU
        public const string EXPORT_WJ = "\u2060";              // This the the WJ character that is put back into the document
        public const string BOM = "\uFEFF";
        public const string ZWJ = "\u200D";
        public const string THIN_SP = "\u2009";
        public const string HAIR_SP = "\u200A";
        public const string NBSP = "\u00A0";
        public const string ZWNJ = "\u200C";
        public const string NARROW_NBSP = "\u202F";
        public const string EN_SP = "\u2002";
        public const string EM_SP = "\u2003";
        public const string FIGURE_SPACE = "\u2007";
        public const string ZERO_WIDTH_SPACE = "\u200B";
        public const string DROP_CAP_END = "\x0003";
        /// <summary>
        /// A U+0008 control followed by a thin space stands for a right-aligned tab.
        /// </summary>
        public const string RIGHT_ALIGNED_TAB = "\x0008" + THIN_SP;
        public const string END_OF_LINE = "\n";
        public const char SOFT_HYPHEN = '\u00AD';
        public const string NB_HYPHEN = "‑";
        public const string EMDASH = "—";
        public const string ENDASH = "–";
        public const string SPACE_HOLDER = "�";
        public const string ANCHOR = "⚓";
        public const string PER_MILLE = "‰";
        public const string DEGREE = "°";

        public static string EnsureStartsWith(string baseString, string prefix,
           StringComparison stringComparison = StringComparison.Ordinal)
        {
            if (!baseString.StartsWith(prefix, stringComparison))
                return prefix + baseString;
            return baseString;
        }

        public static string EnsureEndsWith(string baseString, string suffix,
            StringComparison stringComparison = StringComparison.Ordinal)
        {
            if (!baseString.EndsWith(suffix, stringComparison))
                return baseString + suffix;
            return baseString;
        }

        // We need this for formats like %TIMESTAMP% so we don't accidentally get rid of a slash we just put in there (ignoring the percents)
        public static string EnsureNotStartsWith(string baseString, string prefix,
           StringComparison stringComparison = StringComparison.Ordinal)
        {
            // Strips the prefix repeatedly: "//a" with "/" gives "a". An empty prefix would loop
            // forever.
            string fname = baseString;
            while(fname.StartsWith(prefix, stringComparison))
                fname = fname.Substring(prefix.Length);
            return fname;
        }

        public static string EnsureNotEndsWith(string baseString, string suffix,
            StringComparison stringComparison = StringComparison.Ordinal)
        {
            string str = baseString;
            // Strips the suffix repeatedly; an empty suffix would loop forever.
            while (str.EndsWith(suffix, stringComparison))
                str = str.Substring(0, str.Length - suffix.Length);
            return str;
        }

        /// <summary>
        /// Return the left most characters/elements of an array
        /// </summary>
        public static string Left(string s, int length)
        {
            if (s == null)
                return null;
            if (length == 0)
                return "";
            if (length > 0)
            {
                // Make sure the string is long enough to work with
                if (s.Length >= length)
                    return (s.Substring(0, length));
                else
                    return s;
            }
            else
            {
                // Negative length. Remove from the end by truncating the original string.
                if (s.Length >= (0 - length))
                    return (s.Substring(0, (s.Length + length)));
                else
                    return "";
            }
        }

        /// <summary>
        /// Return the right most characters/elements of an array
        /// </summary>
        public static string Right(string s, int length)
        {
            if (s == null)
                return null;
            if (length == 0)
                return ("");
            if (length > 0)
            {
                // Make sure the string is long enough to work with
                if (s.Length >= length)
                    return (s.Substring(s.Length - length));
                else
                    return (s);
            }
            else
            {
                // Negative length. Remove the end by skipping n chars plus the begining or the end
                if (s.Length >= (0 - length))
                    return (s.Substring(0 - length));
                else
                    return "";
            }
        }

        public static string TruncateString(string s, int maxLength)
        {
            // Otherwise the result is exactly maxLength with "..." at the end; maxLength below 3
            // makes Substring throw.
            if (s.Length <= maxLength)
                return s;
            return s.Substring(0, maxLength - 3) + "...";
        }

        /// <summary>
        /// returns the next line from a string (...unless a blank line is encountered)
        /// </summary>
        /// <param name="lines">all lines in the string that have not been read yet</param>
        /// <returns>the next line</returns>
        public static string NextLine(ref string lines)
        {
            return TextToNextDelimiter(ref lines, "\r\n");
        }

        /// <summary>
        /// returns the all text before specified delimitor
        /// </summary>
        /// <param name="delimiter"></param>
        /// <returns>the next delimitor, s is passed by ref</returns>
        public static string TextToNextDelimiter(ref string s, string delimiter)
        {
            // Split never returns an empty array here, so the empty check does not trigger; with
            // no delimiter the whole text is returned and s becomes empty.
            string[] subs = s.Split(new[] {delimiter}, StringSplitOptions.None);
            if (subs.Length == 0)
                return "";
            string ret = subs[0];
            s = String.Join(delimiter, subs.Skip(1));
            return ret;
        }

        /// <summary>
        /// This takes the string and returns the text within the first pair of delimiter (opener/closer)
        /// It removes that pair and everything before it from s (if opener found in s)
        /// </summary>
        public static string TextBetweenDelimiters(ref string s, string opener, string closer)
        {
            if (s == "")
                return "";

            int openerIndex = s.IndexOf(opener, StringComparison.Ordinal);
            if (openerIndex == -1)
            {
                ErrorUtils.LogParameters("s", s, "opener", opener, "closer", closer);
                throw new ArgumentException("Problem in markup text: opener missing.");
            }
            // Text before the opener is dropped; nesting is counted from just after it.
            string usfmPostOpener = s.Substring(openerIndex + opener.Length);

            int openCnt = 1;
            for (int i = 0; i < usfmPostOpener.Length; i++)
            {
                // Nested openers raise the count so only the matching closer ends the scan:
                // "(a(b)c)d" yields "a(b)c" and leaves "d".
                if (usfmPostOpener.Substring(i).StartsWith(opener, StringComparison.Ordinal))
                {
                    openCnt++;
                    continue;
                }

                if (usfmPostOpener.Substring(i).StartsWith(closer, StringComparison.Ordinal))
                {
                    openCnt--;
                    if (openCnt == 0)
                    {
                        s = usfmPostOpener.Substring(i + closer.Length);
                        return usfmPostOpener.Substring(0, i);
                    }
                }
            }
            ErrorUtils.LogParameters("s", s, "opener", opener, "closer", closer);
            throw new ArgumentException("Markup string not well formed: closer missing.");
        }

        /// <summary>
        /// format string for BuildStage to show what type of program it is (Alpha, Beta, Final)
        /// </summary>
        /// <param name="revision">Build revision</param>
        /// <returns>Buid Stage Text</returns>
        public static string FormatBuildStage(int revision)
        {
            // Revision 0 to 49 is Alpha, 50 to 99 Beta, 100 and above shows no stage.
            if (revision <= 49)
                return Localizer.Str("Alpha") + @" ";
            if (revision < 100)
                return Localizer.Str("Beta") + @" ";
            return "";
        }

        /// <summary>
        /// Used for debugging/fault analysis, create a string representation of the typed string
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static string QuasiHexString(string s)
        {
            string str = "";
            foreach (Char c in s)
            {
                str += " " + string.Format("{0:X4}", (int)c);
            }
            // Replacements can also hit a matching digit run that straddles two code units.
            str = str.Replace("0018", "0018(Page)").Replace("0009", "0009(Tab)").Replace("0008", "0008(RTab)");
            return str;
        }
        public static string ToHexString(string s)
        {
            // Four upper-case hex digits per UTF-16 code unit: "A" gives "0041".
            var sb = new StringBuilder(4*s.Length);
            foreach (var c in s)
            {
                sb.AppendFormat("{0:X4}", (int) c);
            }

            return sb.ToString();
        }

        public static bool IsHexString(string s)
        {
            // Valid input is a multiple of four hex digits, matching ToHexString output.
            if (s.Length % 4 != 0)
                return false;
            return Regex.IsMatch(s, @"^[0-9a-fA-F]*$");
        }

        public static string FromHexString(string s)
        {
            int FromHexChar(char f)
            {
                if ('0' <= f && f <= '9')
                    return (int) (f - '0');
                if ('a' <= f && f <= 'f')
                    return (int) (f + 10 - 'a');
                if ('A' <= f && f <= 'F')
                    return (int) (f + 10 - 'A');
                throw new ArgumentException(@"This should be a hex character.");
            }
            
            string str = "";
            for (int i = 0; i < s.Length; i += 4)
            {
                // Each group of four digits is one code unit: "0041" gives 0x41, "A".
                int c = FromHexChar(s[i]);
                for (int j = 1; j <= 3; j++)
                    c = 16 * c + FromHexChar(s[i + j]);
                str += ((char) c).ToString();
            }
            return str;
        }

        // This does a case-sensitive and culture-specific replacement (you can't do a locale sensitive case-sensitive replacement with .NET so we temporarily lower/upper)
        // Also, it does the replacement in one unbroken no-recursive pass (unlike String.Replace() which recursively looks for matches in recent replacements)
        /// <summary>
        /// Replaces all occurences of oldValue with newValue in str using the criteria set by comparisonType
        /// </summary>
        /// <param name="str"></param>
        /// <param name="oldValue"></param>
        /// <param name="newValue"></param>
        /// <param name="comparisonType"></param>
        /// <returns></returns>
        public static string Replace(this string str, string oldValue, string newValue, StringComparison comparisonType)
        {
            if (str == null)
                throw new ArgumentNullException("str");
            if (str.Length == 0)
                return str;
            if (oldValue == null)
                throw new ArgumentNullException("oldValue");
            if (oldValue.Length == 0)
                throw new ArgumentException("String cannot be of zero length.");

            var sb = new StringBuilder(str.Length);
            var foundAt = 0;
            var startSearchFrom = 0;
            // A null newValue is treated as empty, removing each match.
            bool replacementIsEmpty = string.IsNullOrEmpty(newValue);
            while ((foundAt = str.IndexOf(oldValue, startSearchFrom, comparisonType)) != -1)
            {
                var charsUntilReplacment = foundAt - startSearchFrom;
                sb.Append(str, startSearchFrom, charsUntilReplacment);

                if (!replacementIsEmpty)
                    sb.Append(newValue);

                // The search continues after the inserted text, so replacements are never
                // rescanned.
                startSearchFrom = foundAt + oldValue.Length;
                // A match ending the string returns immediately with nothing left to copy.
                if (startSearchFrom == str.Length)
                {
                    return sb.ToString();
                }
            }

            var charsUntilStringEnd = str.Length - startSearchFrom;
            sb.Append(str, startSearchFrom, charsUntilStringEnd);

            return sb.ToString();
        }

        public static string ReplacePPPrefix(string value, string newPrefix)
        {
            // Removes every leading "pp" before adding newPrefix: "pppx" with "q" gives "qx".
            return newPrefix + EnsureNotStartsWith(value, "pp");
        }

        /// <summary>
        /// Wraps the text of each line so that no line is longer than maxLength (unless a single word is)
        /// </summary>
        public static string SplitStringIntoMultipleLines(string value, int maxLength = 60)
        {
            var sb = new StringBuilder();
            foreach (string line in value.Split('\n'))
            {
                int lineLength = 0;
                foreach (string word in line.Split(' '))
                {
                    // Split on one space yields empty strings for runs of spaces, never " ", so an
                    // empty word is still counted against the line.
                    if (word == " ")
                        continue;
                    // A word longer than maxLength stands on its own line and is never broken.
                    if (word.Length > maxLength)
                    {
                        if (lineLength == 0)
                            sb.AppendLine(word);
                        else
                        {
                            sb.AppendLine();
                            sb.AppendLine(word);
                            lineLength = 0;
                        }
                    }
                    else if (lineLength + (lineLength > 0 ? 1 : 0) + word.Length > maxLength)
                    {
                        sb.AppendLine();
                        sb.Append(word);
                        lineLength = word.Length;
                    }
                    else
                    {
                        if (lineLength > 0)
                        {
                            sb.Append(" ");
                            lineLength++;
                        }
                        sb.Append(word);
                        lineLength += word.Length;
                    }
                }
                sb.AppendLine();
            }
            // Trailing blank lines go and the result uses LF line endings only.
            return sb.ToString().TrimEnd().Replace("\r\n", "\n");
        }

        public static string MakeNameBITSSafe(string value)
        {
            // Null passes through as null.
            return value?.Replace("+", "_").Replace("%", "_");
        }
    }
}
