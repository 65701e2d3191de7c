using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
// The InDesign namespace can conflict with the System.Windows.Forms.Application namespace when
// accessing Paratext Data Access. So instead of using InDesign; we specify InDesign.InDesign._Application in ADApp.cs
using InD = InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using SIL.Scripture;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
    /// <summary>
    /// The PAUtilities provides simple/generic utility services
    /// whereas PathUtilities handles the particular paths and filenames.
    /// </summary>
    public static class PAUtilities
    {
        private static int localizationErrorCount = 0;

        public const string FIGURE_SPACE = "\u2007";
        public const string ZERO_WIDTH_SPACE = "\u200B";
        public const string HEADER_DIVIDER = "------------------------------------------";
        public const int HWND_TOPMOST = -1;

        public static string BookFileNameDigits(int bookNum)
        {
            // Example: book 100 gives 160, written as "A0". Lower books are padded to two digits,
            // e.g. 5 gives "05".
            if (bookNum >= 100)
                // Book numbers from 100 up use a different base number in the .brg file
                return (bookNum + 60).ToString("X2");
            return bookNum.ToString("D2");
        }

        /// <summary>
        ///  Tells us if this COM error has anything to do with an Adobe Dead Object.
        /// </summary>
        public static bool ObjectDisconnectedOrNoRPCServer(COMException e)
        {
            if (e.ErrorCode == unchecked((int)0x800706BA)) // No RPC server
                return true;
            if (e.ErrorCode == unchecked((int)0x80010108)) // RPC_E_DISCONNECTED
                return true;
            if (e.ErrorCode == unchecked((int)0x800706BE)) // RPC_S_CALL_FAILED
                return true; // A job went zombie once InDesign told us that a hidden chapter was open. This error code was encountered.
            if (e.ErrorCode == unchecked((int)0x800706B5)) // RPC_S_UNKNOWN_IF
                return true;  // Pulled all PageItem references to unselected page items
            if (e.ErrorCode == unchecked((int)0x8001010b)) // RPC_E_SERVERFAULT
                return true; // Encountered when looking up status of "PDF Export Options Page" in CompareActualToExpectedStylesheet.cs in specs 5.6. This error showed. Adobe bug.
            if (e.ErrorCode == unchecked((int)0x80010100)) // RPC_E_SYS_CALL_FAILED
                return true; // Encountered when looking up status of "Conditional Text Visibility" in CompareActualToExpectedStylesheet.cs in specs 5.6. This error showed. Adobe bug.
            return false;
        }

        /// <summary>
        /// Returns true if the input document name corresponds to a Scripture book (according to Paratext)
        /// and that book is currently selected in the project's Project|Properties|General tab.
        /// Otherwise, returns false.
        /// </summary>
        public static bool DocIsScriptureBook(string docName)
        {
            BookSet scrBooks = Canon.ScriptureBooks;
            // The three letters at positions 2–4 of the name are read as the book ID, so names
            // shorter than 5 characters cannot hold one.
            if (docName.Length < 5)
                return false;
            int nBookNum = Canon.BookIdToNumber(docName.Substring(2, 3));
            return (nBookNum > 0 && scrBooks.IsSelected(nBookNum));
        }

        public static string GetSectionPrefix(string docName)
        {
            if (!DocIsScriptureBook(docName))
            {
                // The match is case-sensitive. Text after "periph " becomes the prefix, with
                // spaces turned into underscores.
                if (docName.Contains("periph "))
                    return docName.Substring(docName.IndexOf("periph ", StringComparison.CurrentCulture) + "periph ".Length).Replace(" ", "_");
                switch (docName.ToLowerInvariant()) // Compare the names in a lowercase comparison.
                {
                    case "pub":
                    case "pref":
                    case "intro":
                    case "glo":
                    case "idx":
                    case "chron":
                    case "wm":
                    case "maps":
                    case "cov":
                    case "spine":
                        return docName;
                    case "a8cnc":
                    case "conc":
                        return "CNC";
                    case "nidx":
                    case "b1ndx":
                        return "NDX";
                    case "aatdx":
                        return "TDX"; // there was some request to make the TDX shorter than the NDX
                    case "toc":
                    case "table of contents":
                        return "contents"; // in English headers/footers, this is shortened to "Cont."
                    default:
                        return docName;
                }
            }
            // Return an empty string for dotN3 docNames.
            return "";
        }

        /// <summary>
        /// This method returns the Paragraph Style name (with leading PageSide style) that should be applied
        /// to the running headers and running footers using Ctrl+! PA functionality.
        /// </summary>
        public static string LeadingFormatting(bool isHeader, InD.Page page, string paraStyle = "")
        {
            // "RightPg" or "LeftPg"
            if (paraStyle == "")
                paraStyle = (isHeader ? "head" : "foot") + " " + ((page.Side == InD.ID.idPageSideOptions.idLeftHand) ? "LeftPg" : "RightPg");
            // Output is a tagged-text header with the paragraph style, e.g. "head LeftPg" for a
            // left-hand header page.
            return "<UNICODE-WIN>\r\n<ParaStyle:" + paraStyle + ">";
        }

        public static string HeaderChanges(string rawText, Job job, bool isHeader)
        {
            // Works like TextRuns where the document.chg is always applied first.
            string sType = (isHeader ? "Header" : "Footer");
            // A job-specific headerchanges.txt, when present, replaces the FinalChanges table for
            // this text.
            if (File.Exists(Path.Combine(job.ChangesPath, "headerchanges.txt")))
                return ChangesTables.MapText(rawText, "HeaderChanges", job, sType);
            // Else fall through and treat the Headers like any other story text.
            return ChangesTables.MapText(rawText, "FinalChanges", job, sType);

        }

        public static string FormatHeaderDifferences(string current, string expected, bool isHeader)
        {
            // iLocOfDiff ends at the first differing index, or at the shorter string's length if
            // one string is a prefix of the other.
            int iLocOfDiff = 0;
            while ((iLocOfDiff < current.Length)
                && (iLocOfDiff < expected.Length)
                && (current[iLocOfDiff] == expected[iLocOfDiff]))
            {
                iLocOfDiff++;
            }

            string curr = current;
            string exp = expected;
            // Control characters 0–31 become spaces only in the readable lines. The hex lines use
            // the raw strings, and both have the same length.
            for (var i = 0; i <= 31; i++)
            {
                curr = curr.Replace(((char)i).ToString(), " ");
                exp = exp.Replace(((char)i).ToString(), " ");
            }

            string res;
            res = Localizer.Str(isHeader ? "header" : "footer");

            var s = "\r\n\r\n" + Localizer.Str("Details:") + "\r\n\r\n" + string.Format(Localizer.Str("The current and expected {0} values differ in location {1}."), res, iLocOfDiff + 1);
            s += "\r\n" + Localizer.Str("Current:  ") + curr.Substring(0, iLocOfDiff) + " >>> " + (curr.Substring(iLocOfDiff));
            s += "\r\n" + Localizer.Str("Expected: ") + exp.Substring(0, iLocOfDiff) + " >>> " + (exp.Substring(iLocOfDiff));
            s += "\r\n\r\n" + Localizer.Str("Geek Details:");
            // This shows up to 5 characters on each side of the difference. For iLocOfDiff = 2,
            // the prefix is Substring(0, 2).
            s += "\r\n\r\n" + Localizer.Str("Current: ") + StringUtilities.QuasiHexString(current.Substring(Math.Max(0, iLocOfDiff - 5), Math.Min(iLocOfDiff, 5))) + " >>>" + StringUtilities.QuasiHexString(current.Substring(iLocOfDiff, Math.Min(5, current.Length - iLocOfDiff)));
            s += "\r\n" + Localizer.Str("Expected:") + StringUtilities.QuasiHexString(expected.Substring(Math.Max(0, iLocOfDiff - 5), Math.Min(iLocOfDiff, 5))) + " >>>" + StringUtilities.QuasiHexString(expected.Substring(iLocOfDiff, Math.Min(5, expected.Length - iLocOfDiff)));
            return s;
        }
        /// <summary>
        /// Makes a regex to match where text begins or ends at a space or at the indicated separator.
        /// </summary>
        public static Regex MakeSeparatorRegex(string separator, RegexOptions reOptionRtlHandling)
        {
            // For "|" the pattern becomes "\| |\|": separator plus space, or the separator alone.
            // Any space is then also allowed as a non-breaking space.
            string pattern = Regex.Escape(separator);
            // If separator is a single character, allow a space to be used too.
            if (separator.Length == 1)
                pattern += " |" + pattern;
            // If the pattern includes a space, allow a non-breaking space as well.
            if (pattern.Contains(" "))
                pattern = pattern.Replace(" ", "\u00A0") + "|" + pattern;
            return new Regex(pattern, RegexOptions.Compiled | reOptionRtlHandling);
        }

        /// <returns>-1 if unable to guess</returns>
        public static int GuessBookNum(InD.BookContent bc)
        {
            return GuessBookNum(bc.Name);
        }

        /// <returns>-1 if unable to guess</returns>
        public static int GuessBookNum(string bookName)
        {
            string bookID = IDUtilities.BookIdFromFileName(bookName);
            if (bookID.Length == 3)
                return Canon.BookIdToNumber(bookID);
            return -1;
        }

        /// <summary>
        /// Emits a message as part of a stack trace (unless the message occurs too many times), with the
        /// information necessary for someone to look
        /// up the correct language ID and chapter to add into the alternate spelling
        /// file for the language.
        /// </summary>
        public static void RecordMissingLocalizations(string languageId, string path, string defaultValue)
        {
            // Only the first 100 reports per process are logged, because each one is slow and they
            // tend to come in bursts.
            if (languageId != "en" && defaultValue != ""
                && path != "Book.***") // ignore for untranslated text, which is expected to be in English
            {
                // There are a lot of error reports, and there appears to be a lot of delay
                // while each one is produced.  In addition, these messages are a hint that there is
                // a problem in the localization code, not a bug with these messages per se.
                // So, limit the number that are emitted.  If the developer looks at them, 
                // there would probably be only a whole bunch of them in a row, not widely spaced.
                if (localizationErrorCount++ < 100)
                {
                    ErrorUtils.LogStackTrace("###" + string.Format(" The localized version of a string is missing: Language==\"{0}\", Path==\"{1}\", Original Value==\"{2}\"",
                        languageId, path, defaultValue));

                    // this test causes an assert to occur in the Publishing Assistant development environment
                    // ~2x a day for developers, but isn't seen regularly by non-dev testers with the emailed
                    // translation reminder.
                    if ((DateTime.Today.Day == 1) || (new Random().Next(100) == 1)) // approximately monthly
                        if (ErrorUtils.IsFirstTime())  // only C# assert once per exe session
                            Trace.Fail("Missing localizations.");
                }
            }
        }
    }
}
