/*
 * Turns single codes from a format string into output text: page numbers, book, chapter and verse
 * references from a reference interpreter, user-defined SFM values, literal characters from hex
 * codes, and raw tagged text. The page number and references are wrapped in InDesign
 * character-style tags unless that is suppressed, with a separate style for the diglot secondary
 * column. All state is set once in the constructors and only read afterwards. SFM splits its code
 * with ParseSFMCode and then uses ParseRangeOptions to choose which value to return.
 */
using System;
using System.Collections.Generic;
using PublishingAssistant.NumberScripts;

namespace PublishingAssistant.Headers
{
	/// <summary>
	/// CustomCodeInterpreter's job is to produce the string that will be output in response to
	/// a CodeString coded for in a FormatString.
	/// </summary>
	public class CustomCodeInterpreter
	{
		private readonly string pageNumber;
		private readonly CustomScriptData scripts;
		private readonly CustomReferenceInterpreter referenceInterpreter;
		/// <summary>
		/// Sets the default range option: the first value on left pages and the last value on right
		/// pages.
		/// </summary>
		private readonly bool isLeft;
		/// <summary>
		/// Keyed by lower-case SFM name, with "_Diglot" appended for diglot codes, matching the
		/// keys ParseSFMCode builds.
		/// </summary>
		private readonly Dictionary<string, List<string>> userDefinedValues;
		private readonly PADocPreferences docPreferences;
		private readonly bool diglotSecondary;
		private readonly bool suppressCharFormatting;

		public CustomCodeInterpreter(Dictionary<string, List<string>> userDefinedValues, PADocPreferences docPreferences,
			bool isLeft, CustomReferenceInterpreter referenceInterpreter, string pageNumber, CustomScriptData scripts,
			bool diglotSecondary)
		{
			this.referenceInterpreter = referenceInterpreter;
			this.pageNumber = pageNumber;
			this.scripts = scripts;
			this.isLeft = isLeft;
			this.userDefinedValues = userDefinedValues;
			this.docPreferences = docPreferences;
			this.diglotSecondary = diglotSecondary;
			// This constructor always leaves character formatting on.
			suppressCharFormatting = false;
		}

		/// <summary>
		/// Constructor when wish to suppress character formatting.
		/// </summary>
		public CustomCodeInterpreter(Dictionary<string, List<string>> userDefinedValues, PADocPreferences docPreferences,
			bool isLeft, CustomReferenceInterpreter referenceInterpreter, string pageNumber, CustomScriptData scripts,
			bool diglotSecondary, bool suppressCharFormatting)
		{
			this.referenceInterpreter = referenceInterpreter;
			this.pageNumber = pageNumber;
			this.scripts = scripts;
			this.isLeft = isLeft;
			this.userDefinedValues = userDefinedValues;
			this.docPreferences = docPreferences;
			this.diglotSecondary = diglotSecondary;
			this.suppressCharFormatting = suppressCharFormatting;
		}

		/// <summary>
		/// The empty "&lt;CharStyle:&gt;" tag closes the style again, so the value is fully
		/// enclosed.
		/// </summary>
		private string AddCharStyleTags(string value)
		{
			if (suppressCharFormatting)
				return value;

			return (diglotSecondary ? "<CharStyle:headFootRefText_Diglot>"
				: "<CharStyle:headFootRefText>") +
				value + "<CharStyle:>";
		}

		// Note - we have adopted InDesign special character codes, which are the same as UTF characters ONLY for
		// character codes in the BMP (Unicode area 0).

		public string P()
		{
			// The page number goes through scripts before tagging, and it uses the pgNum style
			// rather than headFootRefText.
			var pageNumberString = scripts.ConvertPageNumber(pageNumber);

			return suppressCharFormatting ? pageNumberString: (diglotSecondary ? "<CharStyle:pgNum_Diglot>"
				: "<CharStyle:pgNum>") +
				pageNumberString + "<CharStyle:>";
		}

		/// <summary>
		/// A character that is not a hex digit counts as 0 instead of raising an error.
		/// </summary>
		private static int HexCharacter(char code)
		{
			if (code >= '0' && code <= '9')
				return code - '0';
			if (code >= 'a' && code <= 'f')
				return 10 + code - 'a';
			if (code >= 'A' && code <= 'F')
				return 10 + code - 'A';
			return 0;
		}

		/// <summary>
		/// Works recursively from the front of the code: a leading '&lt;' becomes an escaped
		/// "\&lt;", 't' or 'T' becomes a tab, and each following group of four hex digits becomes
		/// one character. For example, "t0041" gives a tab, then 16*4+1 = 65, which is 'A'.
		/// </summary>
		public static string Character(string code)
		{
			if (code.Length == 0)
				return "";

			if (code[0] == '<')
				return @"\<" + Character(code.Substring(1));

			if (code[0] == 't' || code[0] == 'T')
				return "\t" + Character(code.Substring(1));
			
			// A remainder shorter than four characters is copied unchanged, so "ab" stays "ab".
			if (code.Length < 4)
				return code;

			return ((char)
				(  4096 * HexCharacter(code[0]) +
					256 * HexCharacter(code[1]) +
					 16 * HexCharacter(code[2]) +
						 HexCharacter(code[3]))).ToString() + Character(code.Substring(4));
		}

		/// <summary>
		/// B, C, V, BC, CV and BCV all pass their options unchanged to the matching reference
		/// method and only add the style tags.
		/// </summary>
		public string B(string options)
		{
			var value = referenceInterpreter.B(options);
			return AddCharStyleTags(value);
		}

		public string C(string options)
		{
			var value = referenceInterpreter.C(options);
			return AddCharStyleTags(value);
		}

		public string V(string options)
		{
			var value = referenceInterpreter.V(options);
			return AddCharStyleTags(value);
		}

		public string BC(string options)
		{
			var value = referenceInterpreter.BC(options);
			return AddCharStyleTags(value);
		}

		public string CV(string options)
		{
			var value = referenceInterpreter.CV(options);
			return AddCharStyleTags(value);
		}

		public string BCV(string options)
		{
			var value = referenceInterpreter.BCV(options);
			return AddCharStyleTags(value);
		}

		/// <summary>
		/// Explicit letters are checked in the order f, l, r, so options holding both "f" and "l"
		/// give "f".
		/// </summary>
		private string ParseRangeOptions(string options)
		{
			var rangeOption = isLeft ? "f" : "l";
			if (options.Contains("f"))
				rangeOption = "f";
			else if (options.Contains("l"))
				rangeOption = "l";
			else if (options.Contains("r"))
				rangeOption = "r";
			return rangeOption;
		}

		/// <summary>
		/// The name starts at index 2, after "&lt;\". For "&lt;\toc3.2&gt;" the name is "toc3" and
		/// the options are "2&gt;", whose "2" gives the key "toc3_Diglot". Without a dot, the
		/// trailing '&gt;' is dropped instead.
		/// </summary>
		public static void ParseSFMCode(string code, out string sfmString, out string optionString)
		{
			// Some options may not have a ".", in which case the whole string must be the SFM.
			var dotIndex = code.IndexOf(".", StringComparison.Ordinal);
			if (dotIndex > 0)
			{
				sfmString = code
					.Substring(2, dotIndex - 2)
					.ToLowerInvariant(); // <\h.2> or <\toc3.2> or <\toca2.f>
				optionString = code.Substring(dotIndex + 1);
			}
			else
			{
				sfmString = code.Substring(2, code.Length - 3).ToLowerInvariant(); // <\h> or <\toc3> or <\toca2>
				optionString = ""; // no range or option was supplied; the default values will be used.
			}
			// A name ending in "_diglot" is re-cased and gets option "2", so "<\h_diglot>" and
			// "<\h.2>" both give the key "h_Diglot".
			if (sfmString.EndsWith("_diglot", StringComparison.Ordinal))
			{
				sfmString = sfmString.Substring(0, sfmString.Length - 7) + "_Diglot";
				if (!optionString.Contains("2"))
					optionString = optionString + "2";
			}
			else if (optionString.Contains("2"))
				sfmString = sfmString + "_Diglot";
		}

		public string SFM(string options)
		{
			string sfmString, optionString;
			ParseSFMCode(options, out sfmString, out optionString);
			var rangeOption = ParseRangeOptions(optionString);

			// The key must be present, because the dictionary indexer throws on a missing key. SFM
			// values get no style tags.
			var values = userDefinedValues[sfmString];
			if (values.Count == 0)
			{
				return "";
			}
			if (values.Count == 1)
			{
				// A single value is returned whatever the range option says.
				return values[0];
			}

			if (rangeOption.Contains("f")) // Single reference in this case
			{
				return values[0];
			}

			if (rangeOption.Contains("l")) // Single reference in this case
			{
				return values[values.Count-1];
			}

			// rangeOption.Contains("r")
			// Print the range from first to last
			return values[0] + docPreferences.HeaderNonConsecutiveSeparator + values[values.Count - 1];
		}

		public static string TaggedText(string options)
		{
			// Puts back the '<' that the caller removed together with '=', so "=ParaStyle:x>"
			// comes back as "<ParaStyle:x>".
			return "<" + options;
		}
	}
}
