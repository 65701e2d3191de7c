using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Paratext.Data;
using PublishingAssistant.NumberScripts;
using SIL.Scripture;

namespace PublishingAssistant.Headers
{
	/// <summary>
	/// CustomStringInterpreter interprets FormatStrings to produce custom strings such as headers, footers and chapter titles.
	/// A CodeString is the <..> part of a FormatString.
	/// HeaderFooter, ChapterTitle and CenteredPageNumber create a FormatString and call Interpret on it.
	/// </summary>
	public class CustomStringInterpreter
	{
		/// <summary>
		/// HeaderFooter prints for any header or footer. Chapter Headers are handled differently.
		/// This method just munges the three options of the Header or Footer into a single Format String.
		/// </summary>
		public static string HeaderFooter(Dictionary<string, List<string>> userDefinedValues, PADocPreferences docPreferences, bool isHeader, bool isLeft, bool isRTLReversed,
			CustomReferenceInterpreter referenceInterpreter, string pageNumber)
		{
			string formatString;
			if (!isHeader)
			{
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
			// turn the Format String into a string suitable for a chapter heading, RunningHeader or Footer.
			return Interpret(userDefinedValues, docPreferences, isLeft, formatString, referenceInterpreter, pageNumber, new CustomScriptData(docPreferences), false);
		}

		/// <summary>
		/// Return the ChapterTitle string
		/// </summary>
		public static string ChapterTitle(Dictionary<string, List<string>> userDefinedValues, Dictionary<string, string> vrs, string bookCode,
			string chapter, Job job)
		{
			var books = new BookSet(new[] { vrs["Books"] });

			// Book number 19 is Psalms, so Psalms use their own chapter label.
			var chapterString = vrs[books.SelectedBookNumbers.Contains(19) && string.Equals(bookCode, "PSA", StringComparison.OrdinalIgnoreCase) ? "ppPsalmString" : "ppChapterString"];
			// A \cl marker in the base text overrides the configured label. The check for length >
			// 4 skips the "\cl " prefix and a failed match, whose Value is empty.
			var clMatch = Regex.Match(vrs["ppScrBaseText"], @"\\cl [^\r\n\\]+");
			if (clMatch.Value.Length > 4)
				chapterString = clMatch.Value.Substring(4).Trim();
			// A label with no code gets the chapter number appended, so "Chapter" becomes "Chapter
			// <c>".
			if (!chapterString.Contains("<"))
				chapterString += " <c>";
			return Interpret(userDefinedValues, null, true, chapterString, new CustomReferenceInterpreter(bookCode,
				vrs["ppDefaultHeader"], chapter, vrs, null, job), "", new CustomScriptData(vrs), true);
		}

		/// <summary>
		/// Return the string for a page number when used as a running header -- not included inside the text frame
		/// </summary>
		public static string CenteredPageNumber(PADocPreferences docPreferences, string pageNumber)
		{
			var formatString = Joiner(new HeaderContentsOptions(HeaderContentsEnum.None),
				new HeaderContentsOptions(HeaderContentsEnum.PageNumber),
				new HeaderContentsOptions(HeaderContentsEnum.None), false, false, false);
			return Interpret(null, docPreferences, false, formatString, null, pageNumber, new CustomScriptData(docPreferences), false);
		}

		/// <summary>
		/// Interpret FormatString into the string it represents.
		/// A CodeString is something like  <p.2>
		/// </summary>
		public static string Interpret(Dictionary<string, List<string>> userDefinedValues, PADocPreferences docPreferences, bool isLeft, string formatString,
			CustomReferenceInterpreter referenceInterpreter, string pageNumber, CustomScriptData scripts, bool suppressCharFormatting)
		{
			// Parse the string into CodeString or RealString sections
			var text = "";
			// Secondary (diglot) styling is never requested here; the diglot forms come only from
			// SFM codes.
			var interpreter = new CustomCodeInterpreter(userDefinedValues, docPreferences, isLeft, referenceInterpreter,
				pageNumber, scripts, false, suppressCharFormatting);

			// Process each section.
			foreach (var s in Regex.Split(formatString, "(<[^>]*>)").Where(s1 => s1.Length > 0))
			{
				// Plain text, and codes too short to carry a name such as "<>", pass through with
				// ">" escaped. The split leaves a lone "<" in plain text unescaped.
				if (!s.StartsWith("<", StringComparison.OrdinalIgnoreCase) || s.Length < 3)
				{
					text += s.Replace(">", @"\>");
					continue;
				}
				// The order of these tests matters because they are prefix matches. "<bcv" must
				// come before "<bc" and "<b", and "<cv" before "<c". Any code starting with p,
				// such as "<page>", is taken as the page number.
				if (s.StartsWith("<p", StringComparison.OrdinalIgnoreCase)) // This is the page NUMBER
				{
					text += interpreter.P();
					continue;
				}
				if (s.StartsWith("<bcv", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.BCV(s.Substring(4).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith("<bc", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.BC(s.Substring(3).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith("<cv", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.CV(s.Substring(3).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith("<b", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.B(s.Substring(2).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith("<c", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.C(s.Substring(2).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith("<v", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.V(s.Substring(2).ToLowerInvariant());
					continue;
				}
				if (s.StartsWith(@"<\", StringComparison.OrdinalIgnoreCase))
				{
					text += interpreter.SFM(s.ToLowerInvariant());
					continue;
				}
				// "<t...>", "<<...>", and codes starting with a digit or a–f are all
				// special-character codes. Because of this, "<b..." and "<c..." are taken by the
				// reference tests above and never reach here.
				if (s.StartsWith("<t", StringComparison.OrdinalIgnoreCase))
				{
					text += CustomCodeInterpreter.Character(s.Substring(1, s.Length - 2));
					continue;
				}
				if (s.StartsWith("<<", StringComparison.OrdinalIgnoreCase))
				{
					text += CustomCodeInterpreter.Character(s.Substring(1, s.Length - 2));
					continue;
				}
				if (s[1] >= '0' && s[1] <= '9')
				{
					text += CustomCodeInterpreter.Character(s.Substring(1, s.Length - 2));
					continue;
				}
				if (s.ToLowerInvariant()[1] >= 'a' && s.ToLowerInvariant()[1] <= 'f')
				{
					text += CustomCodeInterpreter.Character(s.Substring(1, s.Length - 2));
					continue;
				}
				// "<=xyz>" outputs "<xyz>" unchanged, so raw InDesign tags can be inserted.
				if (s[1] == '=') // just tag it up
				{
					text += CustomCodeInterpreter.TaggedText(s.Substring(2));
					continue;
				}
				// Any other code is copied verbatim as InDesign markup.
				text += s;
			}
			text = ReorderTags(text);
			return text;
		}

		/// <summary>
		/// Reorder HeadFootRefText and Page Number tags to go around InDesign tags. Those tags could
		/// overlap a closing InDesign tag, which would result in an invalid InDesign string.
		/// </summary>
		public static string ReorderTags(string taggedText)
		{
			// Moves a headFootRefText or pgNum character style that sits just inside an InDesign tag to enclose it instead.
			// This repeats until no changes are made because a header or footer can have as many overlapping tags as it wants.
			var prevTaggedText = taggedText;
			// Each pass moves one style run outward by one enclosing tag level. The loop repeats
			// until nothing changes, so nested tags each get fixed.
			do
			{
				prevTaggedText = taggedText;
				taggedText = Regex.Replace(taggedText,
					@"(<(c\w*):[^>]*>)(<CharStyle:(?:headFootRefText|pgNum)(?:_Diglot)?>)(.*?)<CharStyle:>(<\2:>)",
					"$3$1$4$5<CharStyle:>");
			} while (prevTaggedText != taggedText);

			return taggedText;
		}

		/// <summary>
		/// Joiner joins the three parts of a header or footer into a single FormatString.
		/// </summary>
		protected static string Joiner(HeaderContentsOptions outside, HeaderContentsOptions center, HeaderContentsOptions inside, bool switch1, bool switch2, bool switch3)
		{

			var o = outside.GetCodes();
			var c = center.GetCodes();
			var i = inside.GetCodes();
			// The comparison runs first, then the XOR: (switch1 != switch2) ^ switch3. The outside
			// part comes first when exactly one of isLeft and isRTLReversed is true, given that
			// switch3 is false. Tab and backspace (9 and 8) separate the three parts.
			if (switch1 != switch2 ^ switch3)
				return o + Convert.ToChar(9) + c + Convert.ToChar(8) + i;
			return i + Convert.ToChar(9) + c + Convert.ToChar(8) + o;
		}
	}
}
