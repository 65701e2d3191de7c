using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Headers
{
	/// <summary>
	/// Turns one header code into tagged text, wrapping reference results in a character style
	/// unless suppressCharFormatting is set.
	/// </summary>
	class CustomCodeInterpreter
	{
		readonly string pageNumber;
		readonly NumberScripts.CustomScriptData scripts;
		readonly CustomReferenceInterpreter referenceInterpreter;
		readonly bool isLeft;
		readonly Dictionary<string,List<string>> userDefinedValues;
		readonly Interfaces.IDocPreferences docPreferences;
		readonly bool diglotSecondary;
		readonly bool suppressCharFormatting;

		public CustomCodeInterpreter(Dictionary<string, List<string>> userDefinedValues, Interfaces.IDocPreferences docPreferences, bool isLeft, CustomReferenceInterpreter referenceInterpreter, string pageNumber, NumberScripts.CustomScriptData scripts, bool diglotSecondary)
			: this(userDefinedValues, docPreferences, isLeft, referenceInterpreter, pageNumber, scripts, diglotSecondary, false)
		{ }

		public CustomCodeInterpreter(Dictionary<string, List<string>> userDefinedValues, Interfaces.IDocPreferences docPreferences, bool isLeft, CustomReferenceInterpreter referenceInterpreter, string pageNumber, NumberScripts.CustomScriptData scripts, bool diglotSecondary, bool suppressCharFormatting)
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

		// <p
		public string P()
		{
			var convertedPageNumber = scripts.ConvertPageNumber(pageNumber);
			// The page number always gets its own style, even when suppressCharFormatting is set.
			return (diglotSecondary ? "<CharStyle:pgNum_Diglot>" : "<CharStyle:pgNum>") + convertedPageNumber + "<CharStyle:>";
		}

		private string AddCharStyleTags(string value)
		{
			if (suppressCharFormatting)
				return value;
			return (diglotSecondary ? "<CharStyle:headFootRefText_Diglot>" : "<CharStyle:headFootRefText>") + value + "<CharStyle:>";
		}

		/// <summary>
		/// Any character other than a hex digit counts as 0, so "00g1" gives U+0001 rather than an
		/// error.
		/// </summary>
		private static int HexCharacter(char code)
		{
			if (code >= '0' && code <= '9')
			{
				return code - '0';
			}
			if (code >= 'a' && code <= 'f')
			{
				return 10 + code - 'a';
			}
			if (code >= 'A' && code <= 'F')
			{
				return 10 + code - 'A';
			}
			return 0;
		}

		/// <summary>
		/// Reads a code left to right: "&lt;" becomes an escaped "\&lt;", t or T becomes a tab, and
		/// every other group of four characters becomes one UTF-16 char. For example "t0041" gives
		/// a tab followed by "A". A tail shorter than four characters is returned unchanged.
		/// </summary>
		public static string Character(string code)
		{
			if (code.Length == 0)
			{
				return "";
			}
			if (code[0] == '<')
			{
				return @"\<" + Character(code.Substring(1));
			}
			if (code[0] == 't' || code[0] == 'T')
			{
				return "\t" + Character(code.Substring(1));
			}
			if (code.Length < 4)
			{
				return code;
			}
			return ((char)((HexCharacter(code[0]) * 4096) + (HexCharacter(code[1]) * 256) + (HexCharacter(code[2]) * 16) + HexCharacter(code[3]))).ToString() + Character(code.Substring(4));
		}

		// <b
		public string B(string options)
		{
			string result = referenceInterpreter.B(options);
			return AddCharStyleTags(result);
		}

		// <c
		public string C(string options)
		{
			string result = referenceInterpreter.C(options);
			return AddCharStyleTags(result);
		}

		// <v
		public string V(string options)
		{
			string result = referenceInterpreter.V(options);
			return AddCharStyleTags(result);
		}

		// <bc
		public string BC(string options)
		{
			string result = referenceInterpreter.BC(options);
			return AddCharStyleTags(result);
		}
	
		// <cv
		public string CV(string options)
		{
			string result = referenceInterpreter.CV(options);
			return AddCharStyleTags(result);
		}

		// <bcv
		public string BCV(string options)
		{
			string result = referenceInterpreter.BCV(options);
			return AddCharStyleTags(result);
		}

		/// <summary>
		/// <f
		/// <l
		/// <r
		/// places no letter in format string: hasFRL[True] (isLeft is stored in hasFRL[False]) otherwise 'f', 'l', or 'r'
		/// </summary>
		/// <param name="options"></param>
		/// <returns>'f', 'l', or 'r'</returns>
		[JetBrains.Annotations.NotNull]
		string ParseRangeOptions(string options)
		{
			// With no range letter, left pages show the first item and right pages the last.
			var rangeOptions = isLeft ? "f" : "l";
			if (options.Contains("f"))
			{
				rangeOptions = "f";
			}
			else if (options.Contains("l"))
			{
				rangeOptions = "l";
			}
			else if (options.Contains("r"))
			{
				rangeOptions = "r";
			}
			return rangeOptions;
		}

		/// <summary>
		/// A variable code is translated from format string to sfmString and optionString that contains
		/// options for _Cxy to be set in sfmString or/and options for [<\sfmString.optionString>] after calling
		/// the method. A _Diglot suffix or a 2 option will change sfmString from _C1 to _C1_Diglot and will put 2 in optionString.
		/// </summary>
		/// <param name="code">e.g. &lt;\_C1.2>, &lt;\_C123.1lr></param>
		/// <param name="sfmString">e.g. _C1, _C1_Diglot, _C123</param>
		/// <param name="optionString">e.g. '', 'l', '1', '1lr', '512'</param>
		public static void ParseSFMCode(string code, out string sfmString, out string optionString)
		{
			// code:              sfmString:   optionString:
			// \_C12.1lr          _C12         1lr
			// \_C34.2            _C34_Diglot  2
			// \Z1                Z1
			// \Z1.2r             Z1_Diglot    2r
			// \Z1_Diglot         Z1_Diglot    2
			// \Z1_Diglot.1       Z1_Diglot    12
			// \Z12.2             Z12_Diglot   2
			// \Z12_Diglot.2      Z12_Diglot   2
			var indexOfPeriod = code.IndexOf(".", StringComparison.Ordinal);
			if (indexOfPeriod > 0)
			{
				// The first two characters, "<\", are skipped, so sfmString is lower case and
				// starts after the backslash.
				sfmString = code.Substring(2, indexOfPeriod - 2).ToLowerInvariant();
				optionString = code.Substring(indexOfPeriod + 1);
			}
			else
			{
				// Without a period, the trailing ">" is dropped as well. The code must be at least
				// three characters long, or Substring throws.
				sfmString = code.Substring(2, code.Length - 3).ToLowerInvariant();
				optionString = "";
			}
			// With Diglot, put "2" also in optionString.
			if (sfmString.EndsWith("_diglot", StringComparison.Ordinal))
			{
				// Seven is the length of "_diglot"; the suffix is put back in mixed case because
				// the dictionary keys use that form.
				sfmString = sfmString.Substring(0, sfmString.Length - 7) + "_Diglot";
				if (!optionString.Contains("2"))
					optionString += "2";
				return;
			}
			// With "2" in optionString, put "_Diglot" also in sfmString.
			if (optionString.Contains("2"))
				sfmString += "_Diglot";
		}

		// <\sfm
		public string SFM(string options)
		{
			string sfmString;
			string optionString;
			ParseSFMCode(options, out sfmString, out optionString);
			var rangeOptions = ParseRangeOptions(optionString);
			// The indexer throws KeyNotFoundException when the dictionary has no entry for the
			// parsed code.
			var candidates = userDefinedValues[sfmString];
			if (candidates.Count == 0)
			{
				return ""; // no candidate to show
			}
			if (candidates.Count == 1)
			{
				return candidates[0];  // show the single candidate
			}
			if (rangeOptions.Contains("f"))
			{
				return candidates[0];
			}
			if (rangeOptions.Contains("l"))
			{
				return candidates[candidates.Count - 1];
			}
			// An "r" range, or any other value, shows the first and last candidates joined by the
			// separator.
			return candidates[0] + docPreferences.HeaderNonConsecutiveSeparator + candidates[candidates.Count - 1];
		}

		// <=
		public static string TaggedText(string options)
		{
			return "<" + options;
		}
	}
}
