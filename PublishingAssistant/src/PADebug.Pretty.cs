/*
 * Builds short one-line text descriptions of debug values: InDesign COM collections and styles,
 * Paratext project texts, characters, numbers, strings, arrays, lists and dictionaries. Each
 * PrintLine overload covers one type. The array overloads hand their elements to PrintItem, which
 * switches on the runtime type name to reach the style overloads. Element lists are joined with ";
 * " and passed through TruncateString with a limit of 50. ErrorTrapper wraps a description call so
 * that COM and cast failures come back as text in parentheses instead of exceptions.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using InDesign;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    public static partial class PADebug
    {
        #region Supportive Pretty Stuff

        #region Print Line
        /// <summary>
        /// Walks the word collection from index 1, appending each word's Contents and a space until
        /// the text reaches 50 characters. idx is not advanced past the word that crosses the
        /// limit, so the later check finds words left and adds "...".
        /// </summary>
        private static string PrintLine(Words o)
        {
            string wordlist = "";
            int idx = 1;
            while (idx <= o.Count && wordlist.Length < 50)
            {
                wordlist += ((Word)o[idx]).Contents + " ";
                if (wordlist.Length < 50)
                    idx++;
            }

            if (idx <= o.Count)
                wordlist += "...";
            return "Words (w3s) [" + o.Count + "] " + wordlist;
        }

        private static string PrintLine(char o)
        {
            // Appends the UTF-16 code as four hex digits, so 'A' gives "Char: A x0041".
            return "Char: " + o + " x" + ((int)o).ToString("X4");
        }

        private static string PrintLine(Collection o)
        {
            return "Collection[" + o.Count + "]";
        }

        private static string PrintLine(IDictionary o)
        {
            // The regex keeps only what sits between the brackets of the type's ToString text, so
            // a generic name ending in "Dictionary`2[System.String,System.Int32]" becomes
            // "System.String,System.Int32". Text without brackets passes through unchanged.
            return "Dictionary<"
                   + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1")
                   + ">[" + o.Keys.Count + "]";
        }

        private static string PrintLine(double o)
        {
            // The "n6" form adds the culture's group separators and six decimals beside the
            // default rendering.
            return "Double: " + o + " (" + o.ToString("n6") + ")";
        }

        private static string PrintLine(double[] o)
        {
            // A four-element array is read as edge values in the order top, left, bottom, right,
            // but printed with bottom before left: {1,2,3,4} gives "Top=1; Bottom=3;
            // Left/Inside=2; Right/Outside=4".
            if (o.Length == 4)
                return "Top=" + o[0] + "; Bottom=" + o[2] + "; Left/Inside=" + o[1] + "; Right/Outside=" + o[3];
            else
                return "Double[" + o.Length + "]: " + PrintItem((object)o);
        }

        private static string PrintLine(Int32 o)
        {
            // A value equal to a member of idSpecialCharacters is printed with that enum name, and
            // the first match in GetValues order wins. Three further fixed values are then
            // labelled by name before falling back to the plain number.
            foreach (var i in Enum.GetValues(typeof(idSpecialCharacters)))
                if (o == (int)i)
                    return "Integer: " + ((idSpecialCharacters)i) + " (" + o + ")";
            if (o == 1851876449)
                return "Integer: idNothing (" + o + ")";
            if (o == 1635019116)
                return "Integer: idAuto (" + o + ")";
            if (o == 1635087471)
                return "Integer: idAutoValue (" + o + ")";
            return "Integer: " + o;
        }

        private static string PrintLine(IList o)
        {
            return "List<"
                   + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1")
                   + ">[" + o.Count + "]";
        }

        private static string PrintLine(NameValueCollection o)
        {
            return "NameValueCollection[" + o.Count + "]";
        }

        private static string PrintLine(object[] o)
        {
            // Uses the same edge layout as the double[] overload, chosen only when the first
            // element's type name is "Double".
            if (o.Length == 4 && DebugUtilities.GetTypeName(o[0]) == "Double")
                return "Top=" + o[0] + "; Bottom=" + o[2] + "; Left/Inside=" + o[1] + "; Right/Outside=" + o[3];
            else
                return "Object[" + o.Length + "]: " + PrintItem(o);
        }

        private static string PrintLine(ScrText o)
        {
            return "ScrText: " + o.Name;
        }

        private static string PrintLine(string o)
        {
            return "String: [" + o.Length + "] \"" + o + "\"";
        }

        private static string PrintLine(string[] o)
        {
            return "String[" + o.Length + "]: " + PrintItem(o);
        }

        // ReSharper disable once SuggestBaseTypeForParameter
        private static string PrintLineTuple(object o)
        {
            var s = "Tuple: ";
            // dynamic dispatch picks the PrintLine overload that matches each item's runtime type.
            // Null is checked first and printed as "(null)".
            s += (o as dynamic).Item1 == null ? "(null)" : PrintLine((o as dynamic).Item1);
            s += "; ";
            s += (o as dynamic).Item2 == null ? "(null)" : PrintLine((o as dynamic).Item2);
            return s;
        }

        private static string PrintLine(Array o)
        {
            // Counts only the first dimension from its bounds, so an array indexed 1 to 5 reports
            // 5.
            return "Array<"
                   + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1")
                   + ">[" + (o.GetUpperBound(0) - o.GetLowerBound(0) + 1) + "]";
        }
        #endregion

        #region Support Print Function(s)
        private static string PrintShortString(string s)
        {
            // The length shown is the full length before truncation.
            return "[" + s.Length + "] \"" + s.TruncateString(50) + "\"";
        }

        private static string PrintItem(object[] o)
        {
            string arr = "";
            // Each element's ToString is followed by "; ", so the joined text ends with a
            // separator before truncation; an empty array gives an empty string.
            foreach (var oi in o)
                arr += oi + "; ";
            return arr.TruncateString(50);
        }

        private static string PrintItem(string[] o)
        {
            string arr = "";
            foreach (var oi in o)
                arr += oi + "; ";
            return arr.TruncateString(50);
        }

        private static string PrintItem(object o)
        {
            var type = DebugUtilities.GetTypeName(o);
            // Dispatches on the type-name string. Style types return just their Name, object
            // arrays are joined, and anything else is labelled and described through PrintLine.
            switch (type)
            {
                case "CharacterStyle":
                    return PrintItem((CharacterStyle)o);

                case "ObjectStyle":
                    return PrintItem((ObjectStyle)o);

                case "ParagraphStyle":
                    return PrintItem((ParagraphStyle)o);

                case "Object[]":
                    return PrintItem((object[])o);

                default:
                    return type + ": (PrintItem Missing) " + PrintLine(o);
            }
        }

        private static string PrintItem(CharacterStyle o)
        {
            return o.Name;
        }

        private static string PrintItem(ObjectStyle o)
        {
            return o.Name;
        }

        private static string PrintItem(ParagraphStyle o)
        {
            return o.Name;
        }

        #endregion

        #region Error Trapper Support Function(s)
        /* 
        Some InDesign COM interactions are either reserved for licensed versions of InDesign or
        simply produce exceptions in the available feature-subsets of the COM interface.
        This wrapper function traps those are rethrows any other exception and just continues.
        So use this carefully when calling PrintLine fuctions that may throw a wide range of
        possible COM interface correlated exceptions, or must inspect data that can produce
        exceptions within a set of legacy branching.

        On the other hand, if you get an exception that is inviolable, when you add a print statement,
        it is sometimes helpful to just leave this in place to prevent the debugging code from being the
        source of a downstream exception(s).
         */
        private static string ErrorTrapper(Func<string> func)
        {
            try
            {
                // Only COMException and InvalidCastException are turned into "(message)" text; any
                // other exception propagates to the caller.
                return func();
            }
            catch (COMException e)
            {
                return "(" + e.Message + ")";
            }
            catch (InvalidCastException e)
            {
                return "(" + e.Message + ")";
            }
        }
        #endregion Error Trapper Support Function(s)
        #endregion Supportive Pretty Stuff
    }
}
