/*
 * Converts the header, footer and page-number frame text of an InDesign page into tagged-text
 * strings with one layout: a paragraph style tag, then left, centre and right parts separated by a
 * tab and a backspace character. CalculateConvertedHeaderFooterStrings splits the existing header
 * and page-number text with ExtractParts. It then keeps only the header parts, merges both sources
 * into one header slot by slot through ChoosePart when their frames overlap, or rebuilds them as a
 * separate header and footer with CombineParts. Unmergeable or inconsistent frames are put to the
 * user in a warning dialog, and a ref flag shared across calls can remember the answer. Smaller
 * helpers migrate document preferences, copy XML values into an INI file and map InDesign version
 * labels both ways.
 */
using InDesign;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Extensions;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		/// <summary>
		/// Maps short lower-case codes to fixed five-character names. The default comparer is
		/// case-sensitive, so only these exact spellings match, and ndx/nidx and cnc/conc each
		/// share one target.
		/// </summary>
		private static readonly Dictionary<string, string> specialBookRenamingDictionary = new Dictionary<string, string>
		{
			{ "tdx", "AATDX" },
			{ "ndx", "B1NDX" },
			{ "nidx", "B1NDX" },
			{ "cnc", "A8CNC" },
			{ "conc", "A8CNC" },
			{ "glo", "A9GLO" },
		};

		/// <summary>
		/// Returns false only when the user cancels a dialog; otherwise true. In that case
		/// headerString and footerString are rewritten, headTab/footTab may be set to a centre tab
		/// position, and doRecalculate asks the caller to rebuild this page's headers and footers
		/// instead. doRecalculateOnMergeProblem carries a remembered Yes between calls; once it is
		/// true, problems are treated as Yes without a dialog.
		/// </summary>
		private static bool CalculateConvertedHeaderFooterStrings(double[] headerBounds, double[] pgNumBounds, double[] footerBounds, ref string headerString,
			string pgNumString, ref string footerString, string page, idPageSideOptions side, bool introCase, bool rtl, out bool doRecalculate, string headFormatting,
			string footFormatting, ref double headTab, ref double footTab, ref bool doRecalculateOnMergeProblem)
		{
			doRecalculate = false;
			string warnFutureString = Localizer.Str("Always recalculate when this problem occurs in this document");
			// Conversion goes on only with header bounds present and no footer bounds. Every other
			// combination empties both strings, whichever answer is given.
			if (headerBounds == null || footerBounds != null)
			{
				if (!doRecalculateOnMergeProblem)
				{
					string longText = string.Format(Localizer.Str("There is something seriously wrong with the headers and footers on page {0}."), page) + "\r\n\r\n";
					longText += (Localizer.Str("Would you like to recalculate the headers and footers for this page?"));
					DialogResult ynResponse;
					using (var form = new PAForms.WarningForm())
					{
						var shortText = string.Format("There is something seriously wrong with the headers and footers on page {0}.", page) + " Would you like to recalculate the headers and footers for this page?";
						form.SetStrings(shortText, longText, "", true, warnFutureString);
						form.TestableShowDialog();
						ynResponse = form.UserResponse;
						// The choice is remembered only for Yes with the box ticked, so a ticked
						// No still asks again next time.
						doRecalculateOnMergeProblem = form.DoNotTellAgain && form.UserResponse == DialogResult.Yes;
						form.Close();
					}

					if (ynResponse == DialogResult.Cancel)
					{
						return false;
					}

					if (ynResponse == DialogResult.Yes)
					{
						doRecalculate = true;
					}
				}
				else
				{
					doRecalculate = true;
				}

				// Reached on Yes, on No, or with the remembered choice; No leaves both strings
				// empty without requesting recalculation.
				headerString = "";
				footerString = "";
				return true;
			}
			// pTab is the last centre tab position found in the header text, or -1; pTabPg below
			// is the same for the page-number text.
			double pTab = ExtractParts(headerString, out string headLeft, out string headCenter, out string headRight, side, rtl);
			string pgLeft;
			string pgCenter;
			string pgRight;
			double pTabPg = ExtractParts(pgNumString, out pgLeft, out pgCenter, out pgRight, side, rtl);
			// With no page-number frame, or one with no text, only the header parts are kept. The
			// intro case moves them to the footer with page-number styling; otherwise they stay in
			// the header with reference styling.
			if (pgNumBounds == null || pgLeft == "" && pgCenter == "" && pgRight == "")
			{
				if (introCase)
				{
					headerString = "";
					footerString = CombineParts(headLeft, PG_NUM_FORMATTING, headCenter, PG_NUM_FORMATTING,
						headRight, PG_NUM_FORMATTING, footFormatting, rtl);
					if (pTab > 0 && headCenter.Length > 0)
					{
						footTab = pTab;
					}
				}
				else
				{
					headerString = CombineParts(headLeft, REF_FORMATTING, headCenter, REF_FORMATTING,
						headRight, REF_FORMATTING, headFormatting, rtl);
					footerString = "";
					if (pTab > 0 && headCenter.Length > 0)
					{
						headTab = pTab;
					}
				}

				return true;
			}
			// When the frame ranges overlap, header and page-number text are merged into a single
			// header one slot at a time, and each slot can take text from only one source.
			if (AreOverlapping(headerBounds, pgNumBounds))
			{
				footerString = "";
				string left = "";
				string center = "";
				string right = "";
				string leftFormatting = "";
				string centerFormatting = "";
				string rightFormatting = "";
				// When a remembered Yes is already in force, short-circuiting skips ChoosePart and
				// this slot stays empty. If all three slots are skipped, CombineParts returns an
				// empty header and recalculation is forced at the end.
				if (!doRecalculateOnMergeProblem && !ChoosePart(headLeft, pgLeft, ref left, ref leftFormatting))
				{
					string leftLongText = string.Format(Localizer.Str("The left headers and footers on page {0} cannot be merged."), page) +
					                      "\r\n\r\n" + Localizer.Str("Would you like to recalculate the headers and footers for this page?");
					DialogResult leftResponse;
					using (PAForms.WarningForm form = new PAForms.WarningForm())
					{
						string leftShortText = string.Format("The left headers and footers on page {0} cannot be merged.", page) +
												" Would you like to recalculate the headers and footers for this page?";
						form.SetStrings(leftShortText, leftLongText, "", true, warnFutureString);
						form.TestableShowDialog();
						leftResponse = form.UserResponse;
						doRecalculateOnMergeProblem = form.DoNotTellAgain && form.UserResponse == DialogResult.Yes;
						form.Close();
					}

					if (leftResponse == DialogResult.Cancel)
					{
						return false;
					}

					if (leftResponse == DialogResult.Yes)
					{
						doRecalculate = true;
					}
				}

				// The centre tab comes from whichever source supplies the only centre text; when
				// both or neither have centre text, headTab is left as it was.
				if (string.IsNullOrEmpty(headCenter) && !string.IsNullOrEmpty(pgCenter))
				{
					if (pTabPg > 0)
					{
						headTab = pTabPg;
					}
				}
				else if (string.IsNullOrEmpty(pgCenter) && !string.IsNullOrEmpty(headCenter))
				{
					if (pTab > 0)
					{
						headTab = pTab;
					}
				}

				// Once recalculation is chosen, the centre and right slots are neither merged nor
				// asked about, so they stay empty.
				if (!doRecalculateOnMergeProblem && !doRecalculate && !ChoosePart(headCenter, pgCenter, ref center, ref centerFormatting))
				{
					string centerLongText = string.Format(Localizer.Str("The center headers and footers on page {0} cannot be merged."), page) +
											"\r\n\r\n" + Localizer.Str("Would you like to recalculate the headers and footers for this page?");
					DialogResult centerResponse;
					using (PAForms.WarningForm form = new PAForms.WarningForm())
					{
						string centerShortText = string.Format("The center headers and footers on page {0} cannot be merged.", page) +
												 " " + Localizer.Str("Would you like to recalculate the headers and footers for this page?");
						form.SetStrings(centerShortText, centerLongText, "", true, warnFutureString);
						form.TestableShowDialog();
						centerResponse = form.UserResponse;
						doRecalculateOnMergeProblem = form.DoNotTellAgain && centerResponse == DialogResult.Yes;
						form.Close();
					}

					if (centerResponse == DialogResult.Cancel)
					{
						return false;
					}

					if (centerResponse == DialogResult.Yes)
					{
						doRecalculate = true;
					}
				}

				if (!doRecalculateOnMergeProblem && !doRecalculate && !ChoosePart(headRight, pgRight, ref right, ref rightFormatting))
				{
					string rightLongText = string.Format(Localizer.Str("The right headers and footers on page {0} cannot be merged."), page) +
											"\r\n\r\n" + Localizer.Str("Would you like to recalculate the headers and footers for this page?");
					DialogResult rightResponse;
					using (PAForms.WarningForm form = new PAForms.WarningForm())
					{
						string rightShortText = string.Format("The right headers and footers on page {0} cannot be merged.", page) +
												" Would you like to recalculate the headers and footers for this page?";
						form.SetStrings(rightShortText, rightLongText, "", true, warnFutureString);
						form.TestableShowDialog();
						rightResponse = form.UserResponse;
						doRecalculateOnMergeProblem = form.DoNotTellAgain && form.UserResponse == DialogResult.Yes;
						form.Close();
					}

					if (rightResponse == DialogResult.Cancel)
					{
						return false;
					}

					if (rightResponse == DialogResult.Yes)
					{
						doRecalculate = true;
					}
				}

				// Example: header parts ("Mark 1", "", "") and page parts ("", "", "12") give left
				// "Mark 1" with reference styling and right "12" with page-number styling.
				headerString = CombineParts(left, leftFormatting, center, centerFormatting, right, rightFormatting, headFormatting, rtl);
				// A ticked Yes in any slot dialog also counts as a recalculation request for this
				// page.
				if (!doRecalculate && doRecalculateOnMergeProblem)
				{
					doRecalculate = true;
				}

				return true;
			}

			// Frames that don't overlap: header parts become the header and page-number parts
			// become the footer, each with its own styling and centre tab.
			headerString = CombineParts(headLeft, REF_FORMATTING, headCenter, REF_FORMATTING, headRight, REF_FORMATTING, headFormatting, rtl);
			if (pTab > 0 && headCenter.Length > 0)
			{
				headTab = pTab;
			}

			footerString = CombineParts(pgLeft, PG_NUM_FORMATTING, pgCenter, PG_NUM_FORMATTING, pgRight, PG_NUM_FORMATTING, footFormatting, rtl);
			if (pTabPg > 0 && pgCenter.Length > 0)
			{
				footTab = pTabPg;
			}

			return true;
		}

		/// <summary>
		/// Splits one tagged-text frame string into left, centre and right text. Returns the
		/// position of its last centre tab ruler, or -1 when there is none. Regex.Matches throws on
		/// null, so s must not be null.
		/// </summary>
		protected static double ExtractParts(string s, out string sLeft, out string sCenter, out string sRight, idPageSideOptions side, bool rtl)
		{
			// The verbatim pattern needs a literal backslash before ",Center", as in
			// "pTabRuler:144\,Center"; when several rulers appear, the last one wins.
			var matches = Regex.Matches(s, @"pTabRuler:([0-9.]+)\\,Center");
			double pTab;
			if (matches.Count == 0)
			{
				pTab = -1;
			}
			else
			{
				pTab = ParseUtilities.ParseDouble(matches[matches.Count - 1].Groups[1].Value);
			}

			sLeft = "";
			sCenter = "";
			sRight = "";
			// get rid of header/footer para style name since we are replacing it with a new consistent format (ws id may include other character formatting styles)
			string sValue = Regex.Replace(s, @"^.*<ParaStyle:[^>]*>", "", RegexOptions.Singleline);
			if (sValue.EndsWith("\r\n", StringComparison.Ordinal))
			{
				sValue = sValue.Substring(0, sValue.Length - 2);
			}
			// get the paragraph style name, which will be aligned to the outside (except header for the intro case)
			string paragraphStyle = ExtractParagraphStyleName(s);
			// get the alignment for the paragraph
			int j = s.LastIndexOf("pTextAlignment", StringComparison.Ordinal);
			string alignment;
			// An index of 0 also counts as not found. The value is read from 15 characters past
			// the match, skipping "pTextAlignment:", up to the next ">", so
			// "<pTextAlignment:ToSpine>" gives "ToSpine". A trailing "<pTextAlignment:>" yields an
			// empty value, which ends up Left.
			if (j > 0)
			{
				alignment = Regex.Replace(s.Substring(j + 15), ">.*", "", RegexOptions.Singleline);
				// Spine-relative values become fixed sides. A style name containing Left, tested
				// before Right, decides first; otherwise the page side does. AwayFromSpine is Left
				// on a left-hand page and Right on any other, and ToSpine is the reverse.
				if (alignment == "AwayFromSpine" && paragraphStyle.Contains("Left"))              // if it was a nonspecial left/right paragraph we want to change so its at out side
				{
					alignment = "Left";
				}
				else if (alignment == "AwayFromSpine" && paragraphStyle.Contains("Right"))
				{
					alignment = "Right";
				}
				else if (alignment == "AwayFromSpine" && side == idPageSideOptions.idLeftHand)   // if its a left page alignment its positioned at outside with "AwayFromSpine"
				{
					alignment = "Left";
				}
				else if (alignment == "AwayFromSpine")
				{
					alignment = "Right";
				}
				else if (alignment == "ToSpine" && paragraphStyle.Contains("Left"))
				{
					alignment = "Right";
				}
				else if (alignment == "ToSpine" && paragraphStyle.Contains("Right"))
				{
					alignment = "Left";
				}
				else if (alignment == "ToSpine" && side == idPageSideOptions.idLeftHand)
				{
					alignment = "Right";
				}
				else if (alignment == "ToSpine")
				{
					alignment = "Left";
				}
				else if (alignment == "JustifyRight")
				{
					alignment = "Right";
				}
				else if (alignment == "JustifyFull")
				{
					alignment = "Left";
					// Justified text is read as left-aligned, and each U+2001 becomes the
					// backspace character that the split below uses as the right-part separator.
					sValue = sValue.Replace("\u2001", '\b'.ToString());
				}
				else if (alignment != "Center" && alignment != "Right")
				{
					// other values for alignment could include ParagraphAlignCenter, AlignHorizontalJustify, etc.
					// all up-convertible style will be either AwayFromSpine or ToSpine, except headerIntro and footerIntro which will be left
					// but, it could be weird non-specialized paragraphs where the alignment is somehow left, which would be a tabbed paragraph
					alignment = "Left";
				}
			}
			else
			{
				// this could happen with weird non-specialized paragraphs where the alignment isn't set and default is left in this case, also tabbed paragraph
				alignment = "Left";
			}

			// A paragraph that switches to centre alignment and resets it at its end is taken as
			// centre text only, with every tag removed.
			if (sValue.Contains("<pTextAlignment:Center>") && sValue.EndsWith("<pTextAlignment:>", StringComparison.Ordinal))
			{
				sCenter = Regex.Replace(sValue, "<[^>]*>", "");
				if (sCenter.EndsWith("\r\n", StringComparison.Ordinal))
				{
					sCenter = sCenter.Substring(0, sCenter.Length - 2);
				}

				return pTab;
			}

			// "\x8" is the same character as '\b'. The first backspace starts the right part and
			// the first tab before it ends the left part, so "A\tB\bC" gives "A", "B", "C". Tags
			// inside the parts are kept.
			if (sValue.Contains("\t") || sValue.Contains("\x8"))
			{
				int i = sValue.IndexOf('\b');
				if (i >= 0)
				{
					sRight = sValue.Substring(i + 1);
					sValue = sValue.Substring(0, i);
				}

				int i2 = sValue.IndexOf("\t", StringComparison.Ordinal);
				if (i2 >= 0)
				{
					sLeft = sValue.Substring(0, i2);
					sCenter = sValue.Substring(i2 + 1);
				}
				else
				{
					sLeft = sValue;
				}

				// a lone space on the right side is only a placeholder, and figure spaces at the ends are not content
				if (sRight == " ")
				{
					sRight = "";
				}

				sRight = RemoveTrailingFigureSpace(sRight);
				sCenter = RemoveTrailingFigureSpace(sCenter);
				sLeft = RemoveTrailingFigureSpace(sLeft);

				// For right-to-left text the left and right parts are swapped.
				if (rtl)
				{
					// CombineParts makes the same swap, so splitting and rebuilding keeps each
					// side in place.
					string temp = sLeft;
					sLeft = sRight;
					sRight = temp;
				}

				return pTab;
			}

			// With no separators, the whole text goes to one slot; after the mapping above, only
			// "Right" reaches the default branch.
			switch (alignment)
			{
				case "Left":
					sLeft = sValue;
					break;
				case "Center":
					sCenter = sValue;
					break;
				default:
					sRight = sValue;
					break;
			}

			return pTab;
		}

		/// <summary>
		/// Keeps only the last paragraph of each string, from its ParaStyle tag onward, under a
		/// fresh UNICODE-WIN line.
		/// </summary>
		private static void PA41CalculateConvertedHeaderFooterStrings(ref string headerString, ref string footerString)
		{
			headerString = "<UNICODE-WIN>\r\n" + ExtractLastLine(headerString);
			footerString = "<UNICODE-WIN>\r\n" + ExtractLastLine(footerString);
		}

		private static string ExtractLastLine(string s)
		{
			// A string without any ParaStyle tag is returned unchanged, apart from one trailing
			// CRLF.
			string sValue = Regex.Replace(s, "^.*<ParaStyle:", "<ParaStyle:", RegexOptions.Singleline);
			if (sValue.EndsWith("\r\n", StringComparison.Ordinal))
			{
				sValue = sValue.Substring(0, sValue.Length - 2);
			}

			return sValue;
		}

		private static string RemoveTrailingFigureSpace(string s)
		{
			return StringUtilities.EnsureNotEndsWith(s, "\u2007", StringComparison.Ordinal);
		}

		/// <summary>
		/// Builds the layout ExtractParts splits: "&lt;UNICODE-WIN&gt;", CRLF, ParaStyle tag,
		/// styled left, tab, styled centre, backspace, styled right. For example, ("A", f, "", f,
		/// "7", g, p, false) gives
		/// "&lt;UNICODE-WIN&gt;\r\n&lt;ParaStyle:p&gt;&lt;CharStyle:f&gt;A&lt;CharStyle:&gt;\t\b&lt;CharStyle:g&gt;7&lt;CharStyle:&gt;".
		/// </summary>
		protected static string CombineParts(string sLeft, string fLeft, string sCenter, string fCenter, string sRight, string fRight, string fParagraph, bool rtl)
		{
			if (string.IsNullOrEmpty(sLeft) && string.IsNullOrEmpty(sCenter) && string.IsNullOrEmpty(sRight))
			{
				return "";
			}

			string sValue;
			if (rtl)
			{
				string temp = sLeft;
				sLeft = sRight;
				sRight = temp;
			}

			sValue = "<ParaStyle:" + fParagraph + ">";
			sRight = AddCharacterFormatting(sRight, fRight);
			// An empty right part is written as a single space, which ExtractParts drops again on
			// reading.
			if (sRight.Length == 0)
			{
				sRight = " ";
			}

			sValue = "<UNICODE-WIN>\r\n" + sValue + AddCharacterFormatting(sLeft, fLeft) + "\t" + AddCharacterFormatting(sCenter, fCenter) +
					  "\b" + sRight;

			return sValue;
		}

		private static string AddCharacterFormatting(string s, string cFormat)
		{
			// Empty parts get no CharStyle tags, so an empty slot adds nothing between the
			// separators.
			if (string.IsNullOrEmpty(s))
			{
				return "";
			}

			return "<CharStyle:" + cFormat + ">" + s + "<CharStyle:>";
		}

		/// <summary>
		/// Picks the one non-empty source for a slot together with its styling. Returns false,
		/// leaving text and formatting untouched, only when both sources have text.
		/// </summary>
		private static bool ChoosePart(string header, string pgNum, ref string text, ref string formatting)
		{
			if (string.IsNullOrEmpty(header) && string.IsNullOrEmpty(pgNum))
			{
				text = "";
				formatting = "";
			}
			else if (String.IsNullOrEmpty(header))
			{
				text = pgNum;
				formatting = PG_NUM_FORMATTING;
			}
			else if (String.IsNullOrEmpty(pgNum))
			{
				text = header;
				formatting = REF_FORMATTING;
			}
			else
			{
				return false;
			}
			return true;
		}

		protected static string ExtractParagraphStyleName(string s)
		{
			return Regex.Replace(Regex.Replace(s, "^.*<ParaStyle:", "", RegexOptions.Singleline), ">.*", "", RegexOptions.Singleline);
		}

		private static bool AreOverlapping(double[] headerBounds, double[] pgNumBounds)
		{
			double buffer = 0;
			// Elements 0 and 2 are read as the start and end of each frame's extent, so each array
			// needs at least three elements. Ranges that merely touch count as overlapping; for
			// example, 10..20 and 20..30 overlap.
			return pgNumBounds[0] + buffer <= headerBounds[2] + buffer && pgNumBounds[2] + buffer >= headerBounds[0] + buffer;
		}

		private static void RemoveMasterPgNumFrame(Document doc)
		{
			var masters = doc.MasterSpreads;
			if (masters == null)
			{
				return;
			}

			// InDesign collections are indexed from 1, hence the loops run from 1 up to Count
			// inclusive. Every master page loses its frame labelled "pgnum" when one is found.
			for (int i = 1; i <= masters.Count; i++)
			{
				var spread = masters.IDItem(i);
				for (int j = 1; j <= spread.Pages.Count; j++)
				{
					var page = spread.Pages.IDItem(j);
					var pgNum = IDUtilities.GetFrameByLabel("pgnum", page, true);
					pgNum?.Delete();
				}
			}
		}

		private struct ParsedTemplateStyles
		{
			public string commonSize;

			public Dictionary<string, TemplateStyle> parsedStyles;
		}

		/// <summary>
		/// Turns ShowFigReference on and stamps the preferences with the current data and program
		/// versions.
		/// </summary>
		private static void FixShowFigReference(PADocPreferences docPrefs)
		{
			docPrefs.ShowFigReference = true;
			docPrefs.PADataVersion = PAGlobal.AppDataVersion;
			docPrefs.PAProgramVersion = PAGlobal.AppVersion;
		}

		private static void FixDiglotColumnWidth(PADocPreferences docPrefs)
		{
			docPrefs.DiglotSecondaryProjectColWidth = FixDiglotColumnWidth(docPrefs.DiglotSecondaryProjectColWidth);
			docPrefs.PADataVersion = PAGlobal.AppDataVersion;
			docPrefs.PAProgramVersion = PAGlobal.AppVersion;
		}

		/// <summary>
		/// null becomes "50%", and a value without a percent sign is returned unchanged. Otherwise
		/// the distance from 100 is halved, then the result is divided by 200, a fraction that the
		/// "%" format multiplies by 100. Assuming "120%" parses to 120: 120 → 110 → 0.55 → "55%";
		/// 80 → 90 → 0.45 → "45%"; 100 → "50%".
		/// </summary>
		protected static string FixDiglotColumnWidth(string value)
		{
			if (value == null)
			{
				return "50%";
			}

			if (!value.Contains("%"))
			{
				return value;
			}

			var diglotColWidth = ParseUtilities.ParseDoublePercent(value);
			// if the diglot column width is over 100, I think it was handled by symetric margins correctly before calculating the width, so undo that calculation
			if (diglotColWidth > 100)
			{
				diglotColWidth = ((diglotColWidth - 100) / 2) + 100;
			}
			// if the diglot column width is under 100, then it already would have been computed on the asymetric margins correctly
			// so bring it back to 100 already so it doesn't get shrunk a second time
			else if (diglotColWidth < 100)
			{
				diglotColWidth = 100 - ((100 - diglotColWidth) / 2);
			}

			// divide by 2 because it's half on each side of the spine and formatted as a percent
			diglotColWidth /= 200;
			// The invariant culture keeps '.' as the decimal mark, and at most three decimals are
			// written.
			return string.Format(CultureInfo.InvariantCulture, "{0:#0.###%}", diglotColWidth);
		}

		/// <summary>
		/// Copies each XML line whose trimmed text starts with "&lt;pp" into the TypesettingSpecs
		/// section, keyed by everything inside the opening tag, and stores "NullValue" as empty.
		/// The INI file is saved once, after all lines.
		/// </summary>
		private static void AddValuesFromXmlToIni(string xmlPath, string iniPath)
		{
			var iniFile = new IniFile(iniPath);
			iniFile.Load();
			var docInfoLines = File.ReadAllLines(xmlPath);
			Regex parser = new Regex("<([^>]*)>([^<]*)</", RegexOptions.Compiled);
			foreach (var line in docInfoLines)
			{
				if (line.Trim().StartsWith("<pp", StringComparison.Ordinal))
				{
					// The opening tag, its text and the start of the closing tag must sit on one
					// line; a line without that shape yields an empty name and value, which are
					// still written.
					var match = parser.Match(line);
					var val = match.Groups[2].Value == "NullValue" ? "" : match.Groups[2].Value;
					iniFile.Write("TypesettingSpecs", match.Groups[1].Value, val);
				}
			}
			iniFile.Save();
		}

		/// <summary>
		/// Adds the version number to a bare year label, and unknown labels pass through.
		/// BackMigrateIDVersion is the exact inverse for these five pairs.
		/// </summary>
		public static string MigrateIDVersion(string version)
		{
			switch (version)
			{
				// Update this when the list of allowed corresponding versions changes...
				// ...but, of course, don't change the migration mapping if it's still accurate
				case "ID 2020":
					return "ID 2020 (v 15)";
				case "ID 2021":
					return "ID 2021 (v 16)";
				case "ID 2022":
					return "ID 2022 (v 17)";
				case "ID 2023":
					return "ID 2023 (v 18)";
				case "ID 2024":
					return "ID 2024 (v 19)";
				default:
					return version;
			}
		}

		private static string BackMigrateIDVersion(string version)
		{
			switch (version)
			{
				case "ID 2020 (v 15)":
					return "ID 2020";
				case "ID 2021 (v 16)":
					return "ID 2021";
				case "ID 2022 (v 17)":
					return "ID 2022";
				case "ID 2023 (v 18)":
					return "ID 2023";
				case "ID 2024 (v 19)":
					return "ID 2024";
				default:
					return version;
			}
		}
	}
}
