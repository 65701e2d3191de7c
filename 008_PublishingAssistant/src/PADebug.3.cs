/*
 * Overloads of Print turn a value into a list of debug text lines. Each list starts with a header
 * line and then adds one line per element, key, character or setting. The string and item lines
 * mostly come from PrintLine and PrintLineTuple. Some overloads return a single "(null)" line when
 * given null.
 */
#region using

using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Paratext.Data;
using PublishingAssistant.Utilities;

#endregion using

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// A list yields its header from PrintLine and then one PrintLine result per element, in
		/// list order.
		/// </summary>
		static List<string> Print(IList o)
		{
			List<string> returnValue = new List<string> { PrintLine(o) };
			returnValue.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
			return returnValue;
		}
		static List<string> Print(NameValueCollection o)
		{
			if(o == null)
				return new List<string> { "(null)" };
			List<string> returnValue = new List<string> { PrintLine(o) };
			// Each key is joined to its value with " :-- ". The indexer returns a key's values
			// comma-joined when it holds several.
			returnValue.AddRange(o.AllKeys.Select(key => key + " :-- " + o[key]));
			return returnValue;
		}
		static List<string> Print(object[] o)
		{
			if(o == null)
				return new List<string> { "(null)" };
			List<string> returnValue = new List<string>();
			returnValue.Add(PrintLine(o));
			// Walks from the lower to the upper bound inclusive, so an empty array gives only the
			// header line.
			for(int ii = o.GetLowerBound(0); ii <= o.GetUpperBound(0); ii++)
				returnValue.Add(PrintLine(o[ii]));
			// A four-element array of Doubles is also read as a rectangle: top, left, bottom,
			// right. For example {10, 20, 110, 220} adds Height = 100 and Width = 200.
			if(o.GetLowerBound(0) == 0 && o.GetUpperBound(0) == 3 && o[0].GetTypeName() == "Double" && o[1].GetTypeName() == "Double" && o[2].GetTypeName() == "Double" && o[3].GetTypeName() == "Double")
			{
				returnValue.Add("Top = " + o[0] + "      Bottom = " + o[2] + "      Height = " + ((double)o[2] - (double)o[0]));
				returnValue.Add("Left = " + o[1] + "      Right = " + o[3] + "      Width = " + ((double)o[3] - (double)o[1]));
			}

			return returnValue;
		}
		static List<string> Print(ScrText o)
		{
			// The cast to object makes this a reference comparison, so it bypasses any == operator
			// ScrText may define.
			if((object)o == null)
				return new List<string> { "(null)" };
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
				"  JoinedFullName== " + o.JoinedFullName,
				"  JoinedLanguage== " + o.JoinedLanguage,
				"  JoinedName== " + o.JoinedName,
				"  JoinedNameAndFullName== " + o.JoinedNameAndFullName,
				"  Language== " + (string)o.Language.LanguageTag,
				"  LDMLPath== " + o.LdmlPath,
				"  Name== " + o.Name,
				"  RightToLeft== " + o.RightToLeft,
				"  SettingsDirectory== " + o.SettingsDirectory,
				"  Vertical== " + o.Settings.Vertical
			};
		}
		static List<string> Print(string o)
		{
			List<string> returnValue = new List<string> { PrintLine(o) };
			// Only the first 50 characters get their own lines. "abc" gives 4 lines in all, and a
			// 200-character string gives 51.
			for(int ii = 0; ii < Math.Min(50, o.Length); ii++)
				returnValue.Add(PrintLine(o[ii]));
			return returnValue;
		}
		static List<string> Print(string[] o)
		{
			List<string> returnValue = new List<string>();
			returnValue.Add(PrintLine(o));
			returnValue.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
			return returnValue;
		}
		static List<string> PrintTuple(object o)
		{
			// dynamic resolves Item1 and Item2 at run time, so a value lacking them raises a
			// runtime binder error. A null item prints "(null)" without calling PrintLine.
			dynamic temp = o;
			List<string> returnValue = new List<string> { PrintLineTuple(o) };
			returnValue.Add("   Item1== " + (temp.Item1 != null ? PrintLine(temp.Item1) : "(null)"));
			returnValue.Add("   Item2== " + (temp.Item2 != null ? PrintLine(temp.Item2) : "(null)"));
			return returnValue;
		}
		static List<string> Print(Array o)
		{
			List<string> returnValue = new List<string> { PrintLine(o) };
			// Cast enumerates every element, and a multi-dimensional array is walked in row-major
			// order.
			returnValue.AddRange(o.Cast<object>().Select(t => PrintLine(t)));
			return returnValue;
		}
	}
}
