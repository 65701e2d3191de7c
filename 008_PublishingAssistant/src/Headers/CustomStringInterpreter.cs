using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text.RegularExpressions;
using PublishingAssistant.DataManagers;
using PublishingAssistant.Interfaces;
using SIL.Scripture;

namespace PublishingAssistant.Headers
{
	public class CustomStringInterpreter
	{
		/// <summary>
		///     Interprets the header text for real.
		/// </summary>
		/// <param name="userDefinedValues"> </param>
		/// <param name="docPreferences">The preferences.</param>
		/// <param name="pageNumber"> </param>
		/// <param name="isHeader"> </param>
		/// <param name="isLeft"> </param>
		/// <param name="isRTLReversed"> </param>
		/// <param name="referenceInterpreter"> </param>
		/// <returns></returns>
		public static string HeaderFooter(Dictionary<string, List<string>> userDefinedValues, IDocPreferences docPreferences, bool isHeader, bool isLeft, bool isRTLReversed, CustomReferenceInterpreter referenceInterpreter, string pageNumber)
		{
			string formatString;
			if (!isHeader)
			{
				// Footers take their side from isLeft, while headers have separate left-page and
				// right-page settings.
				formatString = Joiner(docPreferences.FooterOutside, docPreferences.FooterCenter, docPreferences.FooterInside, isLeft, isRTLReversed, false);
			}
			else if (isLeft)
			{
				formatString = Joiner(docPreferences.HeaderOutsideLP, docPreferences.HeaderCenterLP, docPreferences.HeaderInsideLP, true, isRTLReversed, false);
			}
			else
			{
				formatString = Joiner(docPreferences.HeaderOutsideRP, docPreferences.HeaderCenterRP, docPreferences.HeaderInsideRP, false, isRTLReversed, false);
			}

			// Interpret already pads, so padding again here changes nothing; a padded string ends
			// in a space, not in char 8.
			return PadRightIndentTab(Interpret(userDefinedValues, docPreferences, isLeft, formatString, referenceInterpreter, pageNumber, new NumberScripts.CustomScriptData(docPreferences)));
		}

		/// <summary>
		///     Works on chapters 2 and greater
		/// </summary>
		/// <param name="userDefinedValues"> </param>
		/// <param name="vrs"> </param>
		/// <param name="bookHeader"> </param>
		/// <param name="chapter"> </param>
		/// <param name="job"> </param>
		/// <returns></returns>
		public static string ChapterTitle(Dictionary<string, List<string>> userDefinedValues, NameValueCollection vrs, string bookHeader, int chapter, Job job)
		{
			var bookSet = new BookSet(new[] { vrs.Get("Books") });
			string ppChapterString;
			// Book 19 is used as Psalms; if it is among the selected books, every chapter title
			// uses the Psalm string.
			if (bookSet.SelectedBookNumbers.Contains(19)) // Psalms
			{
				ppChapterString = vrs.Get("ppPsalmString");
			}
			else
			{
				ppChapterString = vrs.Get("ppChapterString");
			}

			// sometimes, but rarely, chapter titles are defined in the text
			// Get "\cl" from about a dozen lines of Paratext base text

			var regexMatch = Regex.Match(vrs.Get("ppScrBaseText"), @"\\cl [^\r\n\\]+").Value;
			// A match is always longer than four characters; the check only rules out an empty
			// result when no \cl line exists.
			if (regexMatch.Length > 4)
			{
				ppChapterString = regexMatch.Substring(4).Trim();  // remove "\cl" at beginning and any trailing spaces
			}

			// <c> is a misnomer, since the <c tag in the vrs refers to chapter range
			if (!ppChapterString.Contains("<"))
			{
				ppChapterString += " <c>";
			}

			// Chapter titles skip the character styles and are not padded.
			return Interpret(userDefinedValues, null, true, ppChapterString, new CustomReferenceInterpreter(bookHeader, chapter, vrs, null, job), "", new NumberScripts.CustomScriptData(vrs), true);
		}

		/// <summary>
		///     This cryptic expression says to put the page number centered at the bottom of the page.
		///     This is not supported by PubMan XML.  Alternately, one could make a very thin (&lt; 5 pts)
		///     footer region with a centered value.
		/// </summary>
		/// <param name="docPreferences"> </param>
		/// <param name="pageNumber"> </param>
		/// <returns>a special format string</returns>
		public static string CenteredPageNumber(IDocPreferences docPreferences, string pageNumber)
		{
			var formatString = Joiner(new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.None), new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.PageNumber), new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.None), false, false, false);
			return PadRightIndentTab(Interpret(null, docPreferences, false, formatString, null, pageNumber, new NumberScripts.CustomScriptData(docPreferences)));
		}

		protected static string Interpret(Dictionary<string, List<string>> userDefinedValues, IDocPreferences docPreferences, bool isLeft, string formatString, CustomReferenceInterpreter referenceInterpreter, string pageNumber, NumberScripts.CustomScriptData scripts)
		{
			return PadRightIndentTab(Interpret(userDefinedValues, docPreferences, isLeft, formatString, referenceInterpreter, pageNumber, scripts, false));
		}

		private static string Interpret(Dictionary<string, List<string>> userDefinedValues, IDocPreferences docPreferences, bool isLeft, string formatString, CustomReferenceInterpreter referenceInterpreter, string pageNumber, NumberScripts.CustomScriptData scripts, bool suppressCharFormatting)
		{
			var result = "";
			var interpreter = new CustomCodeInterpreter(userDefinedValues, docPreferences, isLeft, referenceInterpreter, pageNumber, scripts, false, suppressCharFormatting);
			// The capture group keeps each <...> code in the split result; without it the codes
			// would be dropped. Empty pieces between adjacent codes are skipped.
			foreach (var code in Regex.Split(formatString, "(<[^>]*>)").Where(s1 => s1.Length > 0)) // do not remove the (), they are needed!
			{
				// Codes of two characters or fewer, such as "<>", are treated as text. Unmatched
				// ">" characters in text are escaped so the tagged text stays valid.
				if (!code.ToLowerInvariant().StartsWith("<", StringComparison.Ordinal) || code.Length < 3) // plain text or invalid code
				{
					result += code.Replace(">", @"\>");
				}
				else
				{
					// Cn:/Vn: not used in Publishing Assistant
					// Rn: not supported
					// Pm: (plus) not supported
					// Cm2: (Cm followed by 2, i.e., chapter numbers to two decimal places) not supported
					if (code.ToLowerInvariant().StartsWith("<p", StringComparison.Ordinal)) // current page
					{
						result += interpreter.P();
					}
					else if (code.ToLowerInvariant().StartsWith("<bcv", StringComparison.Ordinal)) // Book Chapter Verse
					{
						result += interpreter.BCV(code.Substring(4).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<bc", StringComparison.Ordinal)) // Book Chapter
					{
						result += interpreter.BC(code.Substring(3).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<cv", StringComparison.Ordinal)) // Chapter Verse
					{
						result += interpreter.CV(code.Substring(3).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<b", StringComparison.Ordinal)) // Book
					{
						result += interpreter.B(code.Substring(2).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<c", StringComparison.Ordinal)) // Chapter
					{
						result += interpreter.C(code.Substring(2).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<v", StringComparison.Ordinal)) // Verse
					{
						result += interpreter.V(code.Substring(2).ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<\\", StringComparison.Ordinal)) // variable code \_C###.###lrf
					{
						result += interpreter.SFM(code.ToLowerInvariant());
					}
					else if (code.ToLowerInvariant().StartsWith("<t", StringComparison.Ordinal)) // tab, optionally followed by character codes
					{
						result += CustomCodeInterpreter.Character(code.Substring(1, code.Length - 2));
					}
					else if (code.ToLowerInvariant().StartsWith("<<", StringComparison.Ordinal)) // literal "<", optionally followed by character codes
					{
						result += CustomCodeInterpreter.Character(code.Substring(1, code.Length - 2));
					}
					else if (code[1] >= '0' && code[1] <= '9') // hexadecimal character code e.g. <0546> <5461>
					{
						result += CustomCodeInterpreter.Character(code.Substring(1, code.Length - 2));
					}
					else if (code.ToLowerInvariant()[1] >= 'a' && code.ToLowerInvariant()[1] <= 'f') // hexadecimal character code e.g. <a02d>
					{
						result += CustomCodeInterpreter.Character(code.Substring(1, code.Length - 2));
					}
					else if (code[1] == '=') // literal "<" in tagged text e.g. <=t> <=p>
					{
						result += CustomCodeInterpreter.TaggedText(code.Substring(2));
					}
					else
					{
						result += code;
					}
				}
			}

			// We use nested CharStyle codes, which inInDesign XML import works reliably, but
			// it does not inInDesign on direct paste.  ReorderTags fixes this.
			result = ReorderTags(result);
			return result;
		}

		/// <summary>
		/// If formatting codes are nested, we need to turn off inner formatting.
		/// For instance, if <CharStyle:pgNum>, that appears inside a <CharStyle:literal>
		/// block, it does not end the span of <CharStyle:literal>, so we need to 
		/// switch <CharStyle:pgNum> back to default first.
		/// </summary>
		/// <param name="taggedText"></param>
		/// <returns></returns>
		public static string ReorderTags(string taggedText)
		{
			string before;
			var after = taggedText;
			// Retry until there are no nested matches.
			do
			{
				before = after;
				// Matches a style span whose first content is a header style span ending right
				// before the outer close tag, and moves the header span outside it. Runs until
				// nothing changes, so deeper nesting is also undone.
				after = Regex.Replace(before, @"(<(c\w*):[^>]*>)(<CharStyle:(?:headFootRefText|pgNum)(?:_Diglot)?>)(.*?)<CharStyle:>(<\2:>)", @"$3$1$4$5<CharStyle:>");
			} while (before != after);
			return after;
		}

		/// <summary>
		///     Add a space after a right indent tab that is followed by nothing.
		/// </summary>
		/// <param name="formattedString"> </param>
		/// <returns></returns>
		public static string PadRightIndentTab(string formattedString)
		{
			// Char 8 is the right-indent tab that Joiner places before the inside text; a trailing
			// space is added when nothing follows it.
			if (formattedString.EndsWith(Convert.ToChar(8).ToString(), StringComparison.Ordinal))
			{
				return formattedString + " ";
			}
			return formattedString;
		}

		/// <summary>
		/// Convert the 3 headerContentsOptions to a format string.
		/// </summary>
		/// <param name="outside"> </param>
		/// <param name="center"> </param>
		/// <param name="inside"> </param>
		/// <param name="switch1"> </param>
		/// <param name="switch2"></param>
		/// <param name="switch3">inverts the order chosen by the first two switches</param>
		/// <returns></returns>
		protected static string Joiner(HeaderContentsOptions outside, HeaderContentsOptions center, HeaderContentsOptions inside, bool switch1, bool switch2, bool switch3)
		{
			var simpleHeaderString = outside.GetCodes();
			var simpleHeaderString2 = center.GetCodes();
			var simpleHeaderString3 = inside.GetCodes();
			// != binds tighter than ^, so the test is (switch1 != switch2) ^ switch3. For example,
			// a left page not reversed gives true, so the outside text comes first; setting
			// switch2 or switch3 flips the order.
			if (switch1 != switch2 ^ switch3)
			{
				return simpleHeaderString + Convert.ToChar(9) + simpleHeaderString2 + Convert.ToChar(8) + simpleHeaderString3;
			}
			return simpleHeaderString3 + Convert.ToChar(9) + simpleHeaderString2 + Convert.ToChar(8) + simpleHeaderString;
		}
	}
}
