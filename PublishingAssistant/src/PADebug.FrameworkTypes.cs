/*
 * Helpers that turn framework and project values into lists of debug text lines. Most overloads
 * start with a header line from PrintLine for the value as a whole, then add one line per element,
 * key or character. Some add derived lines, such as rectangle sizes or project settings. The
 * dynamic tuple helper reads only Item1 and Item2.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    public static partial class PADebug
    {
        /// <summary>
        /// Cast&lt;object&gt; lets LINQ enumerate a non-generic IList, so each element gets its own
        /// line after the header, in enumeration order.
        /// </summary>
        private static List<string> Print(IList o)
        {
            List<string> results = new List<string> { PrintLine(o) };
            results.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
            return results;
        }

        private static List<string> Print(NameValueCollection o)
        {
            // A null collection yields a single "(null)" line instead of a header.
            if (o == null)
            {
                return new List<string> { "(null)" };
            }
            List<string> results = new List<string> { PrintLine(o) };
            // Each key is paired with its indexer value; for a key holding several values,
            // NameValueCollection returns them joined by commas.
            results.AddRange(o.AllKeys.Select(key => key + " :-- " + o[key]));
            return results;
        }

        private static List<string> Print(object[] o)
        {
            if (o == null)
            {
                return new List<string> { "(null)" };
            }
            List<string> results = new List<string>();
            results.Add(PrintLine(o));
            for (int j = o.GetLowerBound(0); j <= o.GetUpperBound(0); j++)
            {
                results.Add(PrintLine(o[j]));
            }
            // Exactly four Doubles at indices 0 to 3 are read as top, left, bottom, right. For
            // example, {10, 5, 30, 25} adds "Top = 10 Bottom = 30 Height = 20" and "Left = 5 Right
            // = 25 Width = 20".
            if (o.GetLowerBound(0) == 0 && o.GetUpperBound(0) == 3 &&
                DebugUtilities.GetTypeName(o[0]) == "Double" &&
                DebugUtilities.GetTypeName(o[1]) == "Double" &&
                DebugUtilities.GetTypeName(o[2]) == "Double" &&
                DebugUtilities.GetTypeName(o[3]) == "Double")
            {
                results.Add("Top = " + o[0] + "      Bottom = " + o[2] + "      Height = " + ((double)o[2] - (double)o[0]));
                results.Add("Left = " + o[1] + "      Right = " + o[3] + "      Width = " + ((double)o[3] - (double)o[1]));
            }
            return results;
        }

        private static List<string> Print(ScrText o)
        {
            if (o == null)
            {
                return new List<string> { "(null)" };
            }
            // Project name, settings and language properties go one per line, labelled as "Name==
            // value"; the language tag is cast to string before it is joined.
            return new List<string>
            {
                "ScrText: " + o.Name,
                "  AnnotatedName== " + o.Settings.AnnotatedName,
                "  ChapterVerseSeparator== " + o.Settings.ChapterVerseSeparator,
                "  DefaultFont== " + o.Language.FontName,
                "  DefaultFontFeatureSettings== " + o.Language.FontFeatures,
                "  DefaultFontSize== " + o.Language.FontSize,
                "  DefaultHtmlLang== " + o.Language.HtmlLang,
                "  DefaultStylesheetName== " + o.Settings.DefaultStylesheetFileName,
                "  DefaultSTYPath== " + o.DefaultSTYPath,
                "  Directory== " + o.Directory,
                "  Editable== " + o.Settings.Editable,
                "  Encoding== " + o.Settings.Encoder,
                "  FileNameForm== " + o.Settings.FileNameForm,
                "  FileNamePostPart== " + o.Settings.FileNamePostPart,
                "  FileNamePrePart== " + o.Settings.FileNamePrePart,
                "  FullName== " + o.Settings.FullName,
                "  Guid== " + o.Settings.Guid,
                "  IsEditableText== " + o.Settings.IsEditableText,
                "  IsProjectShared== " + o.IsProjectShared,
                "  IsStudyBible== " + o.Settings.IsStudyBible,
                "  Language== " + (string)o.Language.LanguageTag,
                "  LDMLPath== " + o.LdmlPath,
                "  Name== " + o.Name,
                "  RightToLeft== " + o.RightToLeft,
                "  SettingsDirectory== " + o.SettingsDirectory,
                "  Vertical== " + o.Settings.Vertical
            };
        }

        private static List<string> Print(string o)
        {
            List<string> results = new List<string> { PrintLine(o) };
            // Only the first 50 characters are listed, one per line; a shorter string lists every
            // character.
            for (int j = 0; j < Math.Min(50, o.Length); j++)
            {
                results.Add(PrintLine(o[j]));
            }
            return results;
        }

        private static List<string> Print(string[] o)
        {
            List<string> results = new List<string> { PrintLine(o) };
            results.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
            return results;
        }

        /// <summary>
        /// Dynamic binding lets any object with Item1 and Item2 members pass through here. A null
        /// item prints "(null)" rather than going to PrintLine, and members beyond Item2 are not
        /// listed.
        /// </summary>
        private static List<string> PrintTuple(object o)
        {
            dynamic item = o;
            List<string> results = new List<string> { PrintLineTuple(o) };
            results.Add("   Item1== " + (item.Item1 == null ? "(null)" : PrintLine(item.Item1)));
            results.Add("   Item2== " + (item.Item2 == null ? "(null)" : PrintLine(item.Item2)));
            return results;
        }

        private static List<string> Print(Array o)
        {
            // Cast<object> enumerates every element of a multidimensional array in row-major
            // order, so the element lines come out flattened with no indices.
            List<string> results = new List<string> { PrintLine(o) };
            results.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
            return results;
        }
    }
}
