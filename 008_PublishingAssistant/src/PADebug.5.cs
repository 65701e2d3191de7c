/*
 * Builds one-line text descriptions of values for PADebug, covering InDesign objects and plain
 * .NET types. Each PrintLine overload handles one type, and C# overload resolution picks it from
 * the argument's compile-time type. PrintLineTuple instead binds at run time, so each tuple item
 * reaches the overload that matches its actual type. PrintItem renders array contents and style
 * names, and falls back on PrintLine when its type-name switch has no case. Long content is capped
 * near 50 characters, and ErrorTrapper turns COM and cast failures into a bracketed message.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.Eventing.Reader;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic;
using PublishingAssistant.Utilities;
using Paratext.Data;
using PublishingAssistant.Classes;
using PublishingAssistant.PAForms;
using SIL.IO;
using SIL.Scripture;
using PtxUtils;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		static string PrintLine(InDesign.ViewPreference o)
		{
			return "ViewPreference (v12e) : HorizontalMeasurementUnits=" + PrintLine(o.HorizontalMeasurementUnits) + "; VerticalMeasurementUnits=" + PrintLine(o.VerticalMeasurementUnits);
		}

		static string PrintLine(InDesign.Tints o)
		{
			return "Tints (ti2s) [" + o.Count + "]";
		}

		static string PrintLine(InDesign.Windows o)
		{
			return "Windows (w5s) [" + o.Count + "]";
		}

		static string PrintLine(InDesign.Word o)
		{
			return "Word (w2d): " + PrintLine(o.Contents);
		}

		static string PrintLine(InDesign.Words o)
		{
			string words = "";
			// Collects word contents, each followed by a space, until the text reaches 50
			// characters; when the cap is hit, "..." marks that words were left out, while the
			// count still shows all of them.
			for (int i = 1; i <= o.Count && words.Length < 50; i++)
			{
				words += ((InDesign.Word)o[i]).Contents + " ";
				if (words.Length >= 50) { break; }
			}
			if (words.Length >= 50) { words += "..."; }
			return "Words (w3s) [" + o.Count + "] " + words;
		}

		static string PrintLine(char o)
		{
			// For example, 'A' gives "Char: A x0041".
			return "Char: " + o + " x" + ((int)o).ToString("X4");
		}

		static string PrintLine(Collection o)
		{
			return "Collection[" + o.Count + "]";
		}

		static string PrintLine(System.Collections.IDictionary o)
		{
			// The greedy pattern keeps only the text inside the brackets of the type name, so
			// "System.Collections.Generic.Dictionary`2[System.String,System.Int32]" shows as
			// "System.String,System.Int32"; a name without brackets passes through unchanged.
			return "Dictionary<" + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1") + ">[" + o.Keys.Count + "]";
		}

		static string PrintLine(double o)
		{
			// The "n6" format adds group separators and six decimals, so 1234.5 also shows as
			// "1,234.500000" under an English culture.
			return "Double: " + o + " (" + o.ToString("n6") + ")";
		}

		static string PrintLine(double[] o)
		{
			if (o.Length == 4)
			{
				// A four-element array is read as margins or bounds, stored as index 0 top, 1 left
				// or inside, 2 bottom, 3 right or outside.
				return "Top=" + o[0] + "; Bottom=" + o[2] + "; Left/Inside=" + o[1] + "; Right/Outside=" + o[3];
			}
			else
			{
				return "Double[" + o.Length + "]: " + PrintItem((object)o);
			}
		}

		static string PrintLine(int o)
		{
			// The enum values are checked first, so a value that is also one of the three fixed
			// constants below gets its enum name.
			foreach (int value in Enum.GetValues(typeof(InDesign.idSpecialCharacters)))
			{
				if (o == value)
				{
					return "Integer: " + (InDesign.idSpecialCharacters)value + " (" + o + ")";
				}
			}

			if (o == 0x6E616461)
			{
				return "Integer: idNothing (" + o + ")";
			}

			if (o == 0x6174696C)
			{
				return "Integer: idAuto (" + o + ")";
			}

			if (o == 0x6175746F)
			{
				return "Integer: idAutoValue (" + o + ")";
			}

			return "Integer: " + o;
		}

		static string PrintLine(System.Collections.IList o)
		{
			return "List<" + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1") + ">[" + o.Count + "]";
		}

		static string PrintLine(System.Collections.Specialized.NameValueCollection o)
		{
			return "NameValueCollection[" + o.Count + "]";
		}

		static string PrintLine(object[] o)
		{
			// Only the first element's type is checked before the array is treated as a four-sided
			// margin set.
			if (o.Length == 4 && DebugUtilities.GetTypeName(o[0]) == "Double")
			{
				return "Top=" + o[0] + "; Bottom=" + o[2] + "; Left/Inside=" + o[1] + "; Right/Outside=" + o[3];
			}
			else
			{
				return "Object[" + o.Length + "]: " + PrintItem(o);
			}
		}

		static string PrintLine(ScrText o)
		{
			return "ScrText: " + o.Name;
		}

		static string PrintLine(string o)
		{
			return "String: [" + o.Length + "] \"" + o + "\"";
		}

		static string PrintLine(string[] o)
		{
			return "String[" + o.Length + "]: " + PrintItem(o);
		}

		/// <summary>
		/// Print out each component of a tuple
		/// </summary>
		static string PrintLineTuple(object o)
		{
			dynamic tuple = o;
			string line = "Tuple: ";
			// With dynamic items, the PrintLine overload is chosen at run time from each item's
			// actual type; only the first two items are shown.
			line += (tuple.Item1 != null ? PADebug.PrintLine(tuple.Item1) : "(null)");
			line += "; ";
			line += (tuple.Item2 != null ? PADebug.PrintLine(tuple.Item2) : "(null)");
			return line;
		}

		static string PrintLine(Array o)
		{
			// The count is the length of the first dimension, e.g. bounds 1 to 5 give 5.
			return "Array<" + Regex.Replace(o.ToString(), @".*\[(.*)]", "$1") + ">[" + (o.GetUpperBound(0) - o.GetLowerBound(0) + 1) + "]";
		}
		
		static string ErrorTrapper(Func<string> func)
		{
			try
			{
				// Only COM and cast exceptions become text; any other exception reaches the
				// caller.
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

		/// <summary>
		/// String-format a string as its length and a truncated copy of it.
		/// </summary>
		/// <param name="s">Any string</param>
		/// <returns>A short string describing the string.</returns>
		static string PrintShortString(string s)
		{
			return "[" + s.Length + "] \"" + StringUtilities.TruncateString(s, 50) + "\"";
		}

		/// <summary>
		/// Print a series of objects.
		/// </summary>
		/// <param name="o"></param>
		/// <returns></returns>
		static string PrintItem(object[] o) {
			string line = "";
			foreach(var v in o)
			{
				line += v + "; ";
			}
			return StringUtilities.TruncateString(line, 50);
		}

		static string PrintItem(string[] o)
		{
			string line = "";
			foreach (var v in o)
			{
				line += v + "; ";
			}
			return StringUtilities.TruncateString(line, 50);
		}

		static string PrintItem(object o) {
			var type = DebugUtilities.GetTypeName(o);
			// Dispatch is by the simple type-name string, so an unlisted type reaches the default
			// case.
			switch (type) {
				case "CharacterStyle":
					return PrintItem((InDesign.CharacterStyle)o);
				case "ObjectStyle":
					return PrintItem((InDesign.ObjectStyle)o);
				case "ParagraphStyle":
					return PrintItem((InDesign.ParagraphStyle)o);				
				case "Object[]":
					return PrintItem((object[])o);
				default:
					return type + ": (PrintItem Missing) " + PrintLine(o);
			}
		}
		
		static string PrintItem(InDesign.CharacterStyle o) {
			return o.Name;
		}
		
		static string PrintItem(InDesign.ObjectStyle o) {
			return o.Name;
		}
		
		static string PrintItem(InDesign.ParagraphStyle o) {
			return o.Name;
		}
	}
}
