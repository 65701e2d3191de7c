/*
 * Builds diglot running header and footer strings. It picks the outside, center and inside
 * contents for a page, joins them into a code string whose tags name a primary (.1) or secondary
 * (.2) source, and expands each tag. Each tag goes to one of two CustomCodeInterpreter instances:
 * one is built from the primary text's preferences and values, the other from the secondary's, so
 * references and page numbers can come from either text. The expanded string is then tag-reordered
 * and tab-padded.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Linq;

using PublishingAssistant.Interfaces;
using PublishingAssistant.NumberScripts;
namespace PublishingAssistant.Headers
{
	class CustomStringInterpreterDiglot
	{
		/// <summary>
		/// Left and right headers have separate slots, while footers share one set. isLeft still
		/// reaches Joiner and the interpreters, so footer slots swap sides and choose their sources
		/// per page. Both source flags are read from the primary preferences.
		/// </summary>
		public static string HeaderFooter(Dictionary<string, List<string>> primaryUserDefinedValues, Dictionary<string, List<string>> secondaryUserDefinedValues, IDocPreferences primaryDocPreferences, IDocPreferences secondaryDocPreferences, bool isHeader, bool isLeft, bool isRTLReversed, 
			CustomReferenceInterpreter primaryReferenceInterpreter, CustomReferenceInterpreter secondaryReferenceInterpreter, string pageNumber)
		{
			string formatString;
			var res = primaryDocPreferences.RunningHeaderUseSecondarySource(isLeft);
			var pgRes = primaryDocPreferences.PgNumUseSecondarySource(isLeft);
			if (!isHeader)
				formatString = Joiner(primaryDocPreferences.FooterOutside, primaryDocPreferences.FooterCenter, primaryDocPreferences.FooterInside, res, pgRes, isLeft, isRTLReversed, false);
			else if (isLeft)
				formatString = Joiner(primaryDocPreferences.HeaderOutsideLP, primaryDocPreferences.HeaderCenterLP, primaryDocPreferences.HeaderInsideLP, res, pgRes, true, isRTLReversed, false);
			else
				formatString = Joiner(primaryDocPreferences.HeaderOutsideRP, primaryDocPreferences.HeaderCenterRP, primaryDocPreferences.HeaderInsideRP, res, pgRes, false, isRTLReversed, false);
			return CustomStringInterpreter.PadRightIndentTab(Interpret(primaryUserDefinedValues, secondaryUserDefinedValues, primaryDocPreferences, secondaryDocPreferences, isLeft, formatString, primaryReferenceInterpreter, secondaryReferenceInterpreter, pageNumber, new CustomScriptData(primaryDocPreferences), new CustomScriptData(secondaryDocPreferences)));
		}

		/// <summary>
		/// With all three switches false, Joiner puts the inside slot first, but both side slots
		/// are None, so the format is "\t&lt;p.1&gt;" or "\t&lt;p.2&gt;" followed by character 8.
		/// The same flag drives both Joiner source arguments, and Interpret gets isLeft true with
		/// no user values or reference interpreters.
		/// </summary>
		public static string CenteredPageNumber(IDocPreferences primaryDocPreferences, IDocPreferences secondaryDocPreferences, string pageNumber, bool isLeft)
		{
			var res = primaryDocPreferences.PgNumUseSecondarySource(isLeft);
			var formatString = Joiner(new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.None), new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.PageNumber), new HeaderContentsOptions(JobSpecs.HeaderContentsEnum.None), res, res, false, false, false);
			return CustomStringInterpreter.PadRightIndentTab(Interpret(null, null, primaryDocPreferences, secondaryDocPreferences, true, formatString, null, null, pageNumber, new CustomScriptData(primaryDocPreferences), new CustomScriptData(secondaryDocPreferences)));
		}

		protected static string Interpret(Dictionary<string, List<string>> primaryUserDefinedValues, Dictionary<string, List<string>> secondaryUserDefinedValues, IDocPreferences primaryDocPreferences, IDocPreferences secondaryDocPreferences, bool isLeft, string formatString,
			CustomReferenceInterpreter primaryReferenceInterpreter, CustomReferenceInterpreter secondaryReferenceInterpreter, string pageNumber, CustomScriptData primaryScripts, CustomScriptData secondaryScripts)
		{
			var result = "";
			// The two interpreters share isLeft and pageNumber but get the primary or the
			// secondary values, preferences, reference interpreter and script data. Only the
			// second is built with its seventh argument true.
			var code = new CustomCodeInterpreter(primaryUserDefinedValues, primaryDocPreferences, isLeft, primaryReferenceInterpreter, pageNumber, primaryScripts, false, false);
			var otherCode = new CustomCodeInterpreter(secondaryUserDefinedValues, secondaryDocPreferences, isLeft, secondaryReferenceInterpreter, pageNumber, secondaryScripts, true, false);
			// The capturing group keeps each whole "<...>" tag as its own piece between the text
			// pieces, and empty pieces are dropped: "Page <p.2>!" splits into "Page ", "<p.2>" and
			// "!".
			foreach (var format in Regex.Split(formatString, "(<[^>]*>)").Where(s1 => s1.Length > 0))
			{
				// The tests run by prefix in order, so "<bcv" must come before "<bc" and "<b", and
				// "<cv" before "<c". Text pieces, and tags shorter than three characters such as
				// "<>", are copied with each ">" escaped as "\>".
				if (!format.ToLowerInvariant().StartsWith("<", StringComparison.Ordinal) || format.Length < 3)
					result += format.Replace(">", @"\>");
				else if (format.ToLowerInvariant().StartsWith("<p", StringComparison.Ordinal) && IsSecondaryPgNumSource(primaryDocPreferences, isLeft, format))
					result += otherCode.P();
				else if (format.ToLowerInvariant().StartsWith("<p", StringComparison.Ordinal))
					result += code.P();
				else if (format.ToLowerInvariant().StartsWith("<bcv", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.BCV(format.Substring(4).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<bcv", StringComparison.Ordinal))
					result += code.BCV(format.Substring(4).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<bc", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.BC(format.Substring(3).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<bc", StringComparison.Ordinal))
					result += code.BC(format.Substring(3).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<cv", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.CV(format.Substring(3).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<cv", StringComparison.Ordinal))
					result += code.CV(format.Substring(3).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<b", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.B(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<b", StringComparison.Ordinal))
					result += code.B(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<c", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.C(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<c", StringComparison.Ordinal))
					result += code.C(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<v", StringComparison.Ordinal) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, format))
					result += otherCode.V(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<v", StringComparison.Ordinal))
					result += code.V(format.Substring(2).ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith(@"<\", StringComparison.Ordinal) && (Regex.IsMatch(format, @"\..*2") || Regex.IsMatch(format, @"[^.]*_diglot[.>]")))
					result += otherCode.SFM(format.ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith(@"<\", StringComparison.Ordinal))
					result += code.SFM(format.ToLowerInvariant());
				else if (format.ToLowerInvariant().StartsWith("<t", StringComparison.Ordinal))
					result += CustomCodeInterpreter.Character(format.Substring(1, format.Length - 2));
				else if (format.ToLowerInvariant().StartsWith("<<", StringComparison.Ordinal))
					result += CustomCodeInterpreter.Character(format.Substring(1, format.Length - 2));
				else if (format[1] >= '0' && format[1] <= '9')
					result += CustomCodeInterpreter.Character(format.Substring(1, format.Length - 2));
				else if (format.ToLowerInvariant()[1] >= 'a' && format.ToLowerInvariant()[1] <= 'f')
					result += CustomCodeInterpreter.Character(format.Substring(1, format.Length - 2));
				else if (format[1] == '=')
					result += CustomCodeInterpreter.TaggedText(format.Substring(2));
				else
					result += format;
			}

			result = CustomStringInterpreter.ReorderTags(result);
			return CustomStringInterpreter.PadRightIndentTab(result);
		}

		/// <summary>
		/// Joins the slots as first slot, tab, center, character 8, last slot. The outside slot
		/// comes first when switch1 and switch2 differ and switch3 is false, or when they match and
		/// switch3 is true. So a left page that is not RTL-reversed (true, false, false) reads
		/// outside, center, inside, and reversing it flips the order.
		/// </summary>
		protected static string Joiner(HeaderContentsOptions outside, HeaderContentsOptions center, HeaderContentsOptions inside, bool secondarySource, bool pgNumUseSecondarySource, bool switch1, bool switch2, bool switch3)
		{
			var outsideString = outside.GetCodes(secondarySource, pgNumUseSecondarySource);
			var centerString = center.GetCodes(secondarySource, pgNumUseSecondarySource);
			var insideString = inside.GetCodes(secondarySource, pgNumUseSecondarySource);
			if (!((switch1 == switch2) ^ switch3))
				return outsideString + "\t" + centerString + Convert.ToChar(8) + insideString;
			return insideString + "\t" + centerString + Convert.ToChar(8) + outsideString;
		}

		/// <summary>
		/// A "2" anywhere in the tag selects the secondary text, and then a "1" selects the
		/// primary, before any preference is read, so "&lt;bc.r.2&gt;" is always secondary. Without
		/// a digit, the primary preferences' running header source decides.
		/// </summary>
		static private bool IsDiglotRunningHeaderSource(IDocPreferences primaryDocPreferences, bool isLeft, string formatString)
		{
			if (formatString.Contains("2"))
				return true;
			else if (formatString.Contains("1"))
				return false;
			else if (primaryDocPreferences.DiglotRunningHeaderSource == DiglotRunningHeaderSources.SecondaryText)
				return true;
			else if (primaryDocPreferences.DiglotRunningHeaderSource == DiglotRunningHeaderSources.PrimaryText)
				return false;
			else if (primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
				return primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInLeftColumn && !isLeft;
			// Otherwise right pages use the secondary text and left pages the primary.
			return !isLeft;
		}
		/// <summary>
		/// Follows the same ladder for page number tags, using the page number source. Under
		/// PrimaryTextInOutsideColumn the secondary text supplies the number on both page sides.
		/// </summary>
		static private bool IsSecondaryPgNumSource(IDocPreferences primaryDocPreferences, bool isLeft, string formatString)
		{
			if (formatString.Contains("2"))
				return true;
			else if (formatString.Contains("1"))
				return false;
			else if (primaryDocPreferences.DiglotPgNumSource == DiglotRunningHeaderSources.SecondaryText)
				return true;
			else if (primaryDocPreferences.DiglotPgNumSource == DiglotRunningHeaderSources.PrimaryText)
				return false;
			else if (primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
				return true;
			return !isLeft;
		}
	}
}
