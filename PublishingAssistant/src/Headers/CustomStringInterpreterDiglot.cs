using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using PublishingAssistant.NumberScripts;
using static PublishingAssistant.HeaderContentsEnum;


namespace PublishingAssistant.Headers
{
	/// <summary>
	/// This class provides string-level interpretation of the running header or footer codes.
	/// </summary>
	public class CustomStringInterpreterDiglot
	{
		/// <summary>
		/// Level 0 (first) encode to run string (FormatString).
		/// </summary>
		public static string HeaderFooter(
			Dictionary<string, List<string>> primaryUserDefinedValues,
			Dictionary<string, List<string>> secondaryUserDefinedValues,
			PADocPreferences primaryDocPreferences,
			PADocPreferences secondaryDocPreferences,
			bool isHeader, bool isLeft, bool isRTLReversed,
			CustomReferenceInterpreter primaryReferenceInterpreter,
			CustomReferenceInterpreter secondaryReferenceInterpreter,
			string pageNumber)
		{
			string formatString;
			// Both source flags are read only from the primary preferences, and the secondary
			// preferences supply only interpreted values.
			bool runningHeaderUseSecondarySource = primaryDocPreferences.RunningHeaderUseSecondarySource(isLeft);
			bool pgNumUseSecondarySource = primaryDocPreferences.PgNumUseSecondarySource(isLeft);
			if (!isHeader)
			{
				formatString = Joiner(primaryDocPreferences.FooterOutside, primaryDocPreferences.FooterCenter,
					primaryDocPreferences.FooterInside,
					runningHeaderUseSecondarySource, pgNumUseSecondarySource, isLeft, isRTLReversed, false);
			}
			else if (isLeft)
			{
				formatString = Joiner(primaryDocPreferences.HeaderOutsideLP, primaryDocPreferences.HeaderCenterLP,
					primaryDocPreferences.HeaderInsideLP,
					runningHeaderUseSecondarySource, pgNumUseSecondarySource, true, isRTLReversed, false);
			}
			else
			{
				formatString = Joiner(primaryDocPreferences.HeaderOutsideRP, primaryDocPreferences.HeaderCenterRP,
					primaryDocPreferences.HeaderInsideRP,
					runningHeaderUseSecondarySource, pgNumUseSecondarySource, false, isRTLReversed, false);
			}
			return Interpret(primaryUserDefinedValues, secondaryUserDefinedValues, primaryDocPreferences, secondaryDocPreferences,
				isLeft, formatString, primaryReferenceInterpreter, secondaryReferenceInterpreter, pageNumber,
				new CustomScriptData(primaryDocPreferences), new CustomScriptData(secondaryDocPreferences));
		}

		/// <summary>
		/// This is used when the user overrides the running header content entirely. It directly creates a string
		/// that is centered and contains the page number, and then processes it as though it was the format text
		/// for a centered footer. Used when a Note or Toolset running header option is specified and a diglot is
		/// in use.
		/// </summary>
		public static string CenteredPageNumber(PADocPreferences primaryDocPreferences, PADocPreferences secondaryDocPreferences,
			string pageNumber, bool isLeft)
		{
			bool pgNumUseSecondarySource = primaryDocPreferences.PgNumUseSecondarySource(isLeft);
			// The page number goes in the center column, and the designator is passed for both
			// references and page number. The switches are all false, so inside comes first, which
			// is harmless because both side columns are empty.
			string formatString = Joiner(new HeaderContentsOptions(None), new HeaderContentsOptions(PageNumber),
				new HeaderContentsOptions(None), pgNumUseSecondarySource, pgNumUseSecondarySource, false, false, false);
			// No user values or reference interpreters are given. This is only sound because the
			// joined format holds nothing but a page-number code.
			return Interpret(null, null, primaryDocPreferences, secondaryDocPreferences,
				true, formatString, null, null, pageNumber,
				new CustomScriptData(primaryDocPreferences), new CustomScriptData(secondaryDocPreferences));
		}

		/// <summary>
		/// Level 1 (second) to interpret the FormatString.
		/// </summary>
		protected static string Interpret(Dictionary<string, List<string>> primaryUserDefinedValues,
			Dictionary<string, List<string>> secondaryUserDefinedValues,
			PADocPreferences primaryDocPreferences,
			PADocPreferences secondaryDocPreferences,
			bool isLeft, string formatString,
			CustomReferenceInterpreter primaryReferenceInterpreter,
			CustomReferenceInterpreter secondaryReferenceInterpreter,
			string pageNumber,
			CustomScriptData primaryScripts,
			CustomScriptData secondaryScripts)
		{
			string returnValue = "";
			CustomCodeInterpreter primaryCodeInterpreter = new CustomCodeInterpreter(primaryUserDefinedValues, primaryDocPreferences, isLeft,
				primaryReferenceInterpreter, pageNumber, primaryScripts, false);
			CustomCodeInterpreter secondaryCodeInterpreter = new CustomCodeInterpreter(secondaryUserDefinedValues, secondaryDocPreferences, isLeft,
				secondaryReferenceInterpreter, pageNumber, secondaryScripts, diglotSecondary: true);
			// Splitting on the capture group keeps each "<...>" code as its own element between
			// the literal runs, and empty pieces between adjacent codes are dropped. For
			// "<p.1>\t<bc.r.2>" this gives "<p.1>", "\t" and "<bc.r.2>".
			string[] figures = Regex.Split(formatString, @"(<[^>]*>)").Where(s1 => s1.Length > 0).ToArray();
			foreach (var figure in figures)
			{
				// Literal text, and anything shorter than three characters such as "<>", is copied
				// through with each ">" escaped as "\>", so it is not read as the end of a code
				// later.
				if (!figure.StartsWith("<", StringComparison.OrdinalIgnoreCase) || figure.Length < 3)
				{
					returnValue += (figure.Replace(">", @"\>"));
				}
				else if (figure.StartsWith("<p", StringComparison.OrdinalIgnoreCase) && IsSecondaryPgNumSource(primaryDocPreferences, isLeft, figure)) // Page Number
				{
					returnValue += (secondaryCodeInterpreter.P());
				}
				else if (figure.StartsWith("<p", StringComparison.OrdinalIgnoreCase)) // Page Number
				{
					returnValue += (primaryCodeInterpreter.P());
				}
				else if (figure.StartsWith("<bcv", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Book Chapter Verse
				{
					// The remainder after the prefix is lowercased, so ".R.2>" and ".r.2>" reach
					// BCV the same way.
					returnValue += (secondaryCodeInterpreter.BCV(figure.Substring(4).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<bcv", StringComparison.OrdinalIgnoreCase)) // Book Chapter Verse
				{
					returnValue += (primaryCodeInterpreter.BCV(figure.Substring(4).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<bc", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Book Chapter
				{
					returnValue += (secondaryCodeInterpreter.BC(figure.Substring(3).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<bc", StringComparison.OrdinalIgnoreCase)) // Book Chapter
				{
					returnValue += (primaryCodeInterpreter.BC(figure.Substring(3).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<cv", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Chapter Verse
				{
					returnValue += (secondaryCodeInterpreter.CV(figure.Substring(3).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<cv", StringComparison.OrdinalIgnoreCase)) // Chapter Verse
				{
					returnValue += (primaryCodeInterpreter.CV(figure.Substring(3).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<b", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Book
				{
					returnValue += (secondaryCodeInterpreter.B(figure.Substring(2).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<b", StringComparison.OrdinalIgnoreCase)) // Book
				{
					returnValue += (primaryCodeInterpreter.B(figure.Substring(2).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<c", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Chapter
				{
					returnValue += (secondaryCodeInterpreter.C(figure.Substring(2).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<c", StringComparison.OrdinalIgnoreCase)) // Chapter
				{
					returnValue += (primaryCodeInterpreter.C(figure.Substring(2).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<v", StringComparison.OrdinalIgnoreCase) && IsDiglotRunningHeaderSource(primaryDocPreferences, isLeft, figure)) // Verse
				{
					returnValue += (secondaryCodeInterpreter.V(figure.Substring(2).ToLowerInvariant()));
				}
				else if (figure.StartsWith("<v", StringComparison.OrdinalIgnoreCase)) // Verse
				{
					returnValue += (primaryCodeInterpreter.V(figure.Substring(2).ToLowerInvariant()));
				}
				else
				{
					// An SFM code goes to the secondary interpreter when a "2" follows a dot, as
					// in "<\mt.2>", or when its marker ends in "_diglot". Every other SFM code
					// falls through to the primary interpreter below.
					if (figure.StartsWith(@"<\", StringComparison.OrdinalIgnoreCase))  // Two treatments for SFM codes.
					{
						if (Regex.IsMatch(figure, @"\..*2") || Regex.IsMatch(figure, @"[^.]*_diglot[.>]"))
						{
							returnValue += (secondaryCodeInterpreter.SFM(figure.ToLowerInvariant()));
							continue;
						}
					}
					if (figure.StartsWith(@"<\", StringComparison.OrdinalIgnoreCase))  // If first if block failed, this will pick it up.
					{
						returnValue += (primaryCodeInterpreter.SFM(figure.ToLowerInvariant()));
					}
					else if (figure.StartsWith("<t", StringComparison.OrdinalIgnoreCase))
					{
						// "<t...>", "<<...>", digit and a-f codes all hand the text between the
						// angle brackets to Character. For "<2014>" that is "2014".
						returnValue += (CustomCodeInterpreter.Character(figure.Substring(1, figure.Length - 2)));
					}
					else if (figure.StartsWith("<<", StringComparison.OrdinalIgnoreCase))
					{
						returnValue += (CustomCodeInterpreter.Character(figure.Substring(1, figure.Length - 2)));
					}
					else if (figure[1] >= '0' && figure[1] <= '9') // digit character codes
					{
						returnValue += (CustomCodeInterpreter.Character(figure.Substring(1, figure.Length - 2)));
					}
					else if (figure.ToLowerInvariant()[1] >= 'a' && figure.ToLowerInvariant()[1] <= 'f') // hex character codes
					{
						returnValue += (CustomCodeInterpreter.Character(figure.Substring(1, figure.Length - 2)));
					}
					else if (figure[1] == '=') // text tagging
					{
						returnValue += (CustomCodeInterpreter.TaggedText(figure.Substring(2)));
					}
					else // Unrecognized code - just send back out
					{
						returnValue += (figure);
					}
				}
			}
			// ReorderTags runs once on the whole joined string, after the codes from both sources
			// have been expanded.
			returnValue = CustomStringInterpreter.ReorderTags(returnValue);

			return returnValue;
		}

		/// <summary>
		/// Gets the codes for the three column textboxes in display order.
		/// </summary>
		protected static string Joiner(HeaderContentsOptions outside, HeaderContentsOptions center, HeaderContentsOptions inside,
			bool secondarySource, bool pgNumUseSecondarySource,
			bool switch1, bool switch2, bool switch3)
		{
			string outsideString = outside.GetCodes(secondarySource, pgNumUseSecondarySource);
			string centerString = center.GetCodes(secondarySource, pgNumUseSecondarySource);
			string insideString = inside.GetCodes(secondarySource, pgNumUseSecondarySource);
			// The result is true when an odd number of the three switches are set. In that case
			// outside comes first, otherwise inside comes first. For example, a left page that is
			// not RTL-reversed puts outside first, and a right page puts inside first.
			if ((switch1 != switch2) != switch3)
			{
				// The tab and the (char)8 mark the boundaries of the three columns, in display
				// order.
				return outsideString + "\t" + centerString + (char)8 + insideString;
			}
			return insideString + "\t" + centerString + (char)8 + outsideString;
		}

		/// <summary>
		/// True if running header should employ the secondary text source. This is determined as follows.
		/// A "2" anywhere -> true, else a "1" anywhere -> false, else secondary text source or primary text source
		/// explicitly selected -> true or -> false else divine from column layout.
		/// </summary>
		private static bool IsDiglotRunningHeaderSource(PADocPreferences primaryDocPreferences, bool isLeft, string formatString)
		{
			// This tests the whole figure, so any "1" or "2" in it decides the source, including a
			// digit inside a modifier. "2" wins over "1" when both are present.
			if (formatString.Contains("2"))
			{
				return true;
			}
			if (formatString.Contains("1"))
			{
				return false;
			}
			if (primaryDocPreferences.DiglotRunningHeaderSource == DiglotRunningHeaderSources.SecondaryText)
			{
				return true;
			}
			if (primaryDocPreferences.DiglotRunningHeaderSource == DiglotRunningHeaderSources.PrimaryText)
			{
				return false;
			}
			if (primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
			{
				// Inside this branch the layout equals PrimaryTextInOutsideColumn, so the
				// comparison with PrimaryTextInLeftColumn is false unless the two values are
				// equal.
				return (primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInLeftColumn) && !isLeft;
			}
			return !isLeft;
		}

		/// <summary>
		/// True if page number should employ the secondary text source. This is determined as follows.
		/// A "2" anywhere -> true, else a "1" anywhere -> false, else secondary text source or primary text source
		/// explicitly selected -> true or -> false else divine from column layout.
		/// </summary>
		private static bool IsSecondaryPgNumSource(PADocPreferences primaryDocPreferences, bool isLeft, string formatString)
		{
			if (formatString.Contains("2"))
			{
				return true;
			}
			if (formatString.Contains("1"))
			{
				return false;
			}
			if (primaryDocPreferences.DiglotPgNumSource == DiglotRunningHeaderSources.SecondaryText)
			{
				return true;
			}
			if (primaryDocPreferences.DiglotPgNumSource == DiglotRunningHeaderSources.PrimaryText)
			{
				return false;
			}
			if (primaryDocPreferences.DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
			{
				return true;
			}
			return !isLeft;
		}
	}
}
