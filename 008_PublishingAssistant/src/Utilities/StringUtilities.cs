using System;
using System.Linq;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public static partial class StringUtilities
	{
		/// <summary>
		/// Returns baseString with prefix added at the start, unless baseString
		/// already starts with prefix, in which case baseString is returned unchanged.
		/// </summary>
		/// <param name="baseString">String to possbly AddTo</param>
		/// <param name="prefix">String prefix to add</param>
		/// <returns>The modified string, possibly AddTo'd</returns>
		public static string EnsureStartsWith(string baseString, string prefix)
		{
			// Return early if there is nothing to do...
			if (!baseString.StartsWith(prefix, StringComparison.InvariantCulture))
				return prefix + baseString;
			return baseString;
		}

		/// <summary>
		/// Returns baseString with suffix appended at the end, unless baseString
		/// already ends with suffix, in which case baseString is returned unchanged.
		/// </summary>
		/// <param name="baseString">String to possbly AddTo</param>
		/// <param name="suffix">String suffix to add</param>
		/// <returns>The modified string, possibly AddTo'd</returns>
		public static string EnsureEndsWith(string baseString, string suffix)
		{
			// Return early if there is nothing to do...
			if (!baseString.EndsWith(suffix, StringComparison.InvariantCulture))
				return baseString + suffix;
			return baseString;
		}

		/// <summary>
		/// Removes prefix from the start of baseString repeatedly, for as long as
		/// baseString starts with it.
		/// </summary>
		/// <param name="baseString">String to possibly be truncated/trimmed recursively from the start.</param>
		/// <param name="prefix">String prefix to look for and remove recursively</param>
		/// <returns>The modified string, possibly trimmed</returns>
		public static string EnsureNotStartsWith(string baseString, string prefix)
		{
			string returnValue = baseString;
			// The loop strips every leading copy: "aaab" with prefix "a" gives "b". An empty
			// prefix would loop forever, since every string starts with "".
			while (returnValue.StartsWith(prefix, StringComparison.InvariantCulture))
				returnValue = returnValue.Substring(prefix.Length);
			return returnValue;
		}

		/// <summary>
		/// Removes suffix from the end of baseString repeatedly, for as long as
		/// baseString ends with it.
		/// </summary>
		/// <param name="baseString">String to possbly be truncated/trimmed recursively from the END.</param>
		/// <param name="suffix">String suffix to look for and remove recursively</param>
		/// <returns>The modified string, possibly trimmed</returns>
		public static string EnsureNotEndsWith(string baseString, string suffix)
		{
			string returnValue = baseString;
			// Same rule at the end, and the same empty-suffix hazard: "x;;" with suffix ";" gives
			// "x".
			while (returnValue.EndsWith(suffix, StringComparison.InvariantCulture))
				returnValue = returnValue.Substring(0, returnValue.Length - suffix.Length);
			return returnValue;
		}

#if false // repeat: in 011's StringUtilities
		/// <summary>
		/// Left mimics the VB6/VBScript Left$() function.
		/// </summary>
		public static string Left(string s, int length)
		{
			if (s == null)
				return null;
			if (length == 0)
				return "";
			if (length > 0)
			{
				if (s.Length >= length)
					return s.Substring(0, length);
				return s;
			}
			// A negative length drops that many characters from the end: Left("abcde", -2) gives
			// "abc".
			if (s.Length >= -length)
				return s.Substring(0, s.Length + length);
			return "";
		}
#endif
#if false // repeat: in 011's StringUtilities
		/// <summary>
		/// Right mimics the VB6/VBScript right$() function.
		/// </summary>
		public static string Right(string s, int length)
		{
			if (s == null)
				return null;
			if (length == 0)
				return "";
			if (length > 0)
			{
				if (s.Length >= length)
					return s.Substring(s.Length - length);
				return s;
			}
			// A negative length drops that many characters from the start: Right("abcde", -2)
			// gives "cde".
			if (s.Length >= -length)
				return s.Substring(-length);
			return "";
		}
#endif

#if false // repeat: in 011's StringUtilities
		public static string TruncateString(string s, int maxLength)
		{
			if (s.Length <= maxLength)
				return s;
			// The result, including "...", is exactly maxLength long; maxLength under 3 makes
			// Substring throw.
			return s.Substring(0, maxLength - 3) + "...";
		}
#endif

#if false // repeat: in 011's StringUtilities
		//NextLine does the following:
		//1)  finds the index of the first line break
		//2)  trims off the delimeter from the text
		//3)  Deletes everything up to and including the first delimeter
		/// <summary>
		/// Cuts the first line from the lines string, removes it from lines
		/// and returns it.
		/// </summary>
		/// <param name="lines"></param>
		/// <returns></returns>
		public static string NextLine(ref string lines)
		{
			return NextDelimiter(ref lines, "\r\n");
		}
#endif

		public static string NextDelimiter(ref string s, String delimiter)
		{
			// StringSplitOptions.None keeps empty parts, so a blank line comes back as "" and
			// looks the same as end of text.
			String[] parts = s.Split(new string[] { delimiter }, StringSplitOptions.None);
			if (parts.Length == 0)
				return "";
			var cur = parts[0];
			s = String.Join(delimiter, parts.Skip(1));
			return cur;
		}

#if false // repeat: in 011's StringUtilities
		public static string FormatBuildStage(int revision)
		{
			// Build numbers 0–49 show "Alpha", 50–99 "Beta", and 100 and up show no stage.
			if (revision <= 49)
				return Localizer.Str("Alpha") + " ";
			if (revision < 100)
				return Localizer.Str("Beta") + " ";
			return ""; // Released version
		}
#endif

#if false // repeat: in 011's StringUtilities
		/// <summary>
		/// Creates a QuasiHex string from a regular string. Replaces Page End, Tab, and Right Align Tab
		/// (0018, 0009, 0008, resp) with corresponding strings for display and log results.
		/// </summary>
		/// <param name="s">String to process</param>
		/// <returns>Quasi-Hex string</returns>
		public static string QuasiHexString(string s)
		{
			string sr = "";

			foreach (char ch in s)
			{
				sr = sr + " " + String.Format("{0:X4}", (int)ch);
			}

			// Runs on the joined text, so a match can span two characters, e.g. "1000" followed by
			// "18xx" also gets tagged.
			sr = sr.Replace("0018", "0018(Page)").Replace("0009", "0009(Tab)").Replace("0008", "0008(RTab)");
	
			return sr;
		}
#endif

#if false // repeat: in 011's StringUtilities
		/// <summary>
		/// Creates Hex '0000' representation of string.
		/// </summary>
		/// <param name="s">String to be converted to Unicode Hex</param>
		/// <returns>The converted string</returns>
		public static string ToHexString(string s)
		{
			string sr = "";

			foreach (char ch in s)
			{
				sr += String.Format("{0:X4}", (int)ch);
			}

			return sr;
		}
#endif

#if false // repeat: in 011's StringUtilities
		public const string DEGREE = "°";
#endif
	}
}
