/*
 * Parses one tagged-text style definition into a type, an unescaped name and a list of tag/value
 * features, then answers two kinds of question about it. GetLowestCommonValue answers from the
 * parsed text. It walks the BasedOn chain through a caller-supplied list of parsed styles,
 * matching parents by Key. GetCurrentValue instead reads the live paragraph style of the same name
 * from an InDesign document and renders the requested setting in the same textual form. Values it
 * cannot or should not render come back as the sentinel "*default*", sometimes after a diagnostic
 * is logged. The parsing constructor must run before the feature-based methods are used.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using PtxUtils;

namespace PublishingAssistant
{
	public class ExportStyle
	{
		/// <summary>
		/// Holds one entry per tag match in the definition text, in the order the matches appear;
		/// set only by the parsing constructor.
		/// </summary>
		public readonly List<ExportStyleFeature> Features;
		/// <summary>
		/// Stored unescaped, so it can be compared directly against document style names in
		/// GetCurrentValue.
		/// </summary>
		public readonly string StyleName;
		/// <summary>
		/// Holds either "DefineCharStyle" or "DefineParaStyle" and forms the first half of Key, so
		/// parent lookups never cross between character and paragraph styles.
		/// </summary>
		private readonly string styleType;

		/// <summary>
		/// Leaves Features, StyleName and styleType null. GetLowestCommonValue, GetBasedOnName and
		/// GetBasedOnStyle read Features, so they need an instance built by the string constructor.
		/// </summary>
		public ExportStyle() { }

		public ExportStyle(string styleText)
		{
			// The header returned here is parsed for type and name. styleText is passed by ref,
			// and whatever remains in it afterwards is what gets scanned for features below.
			var styleStart = StringUtilities.NextDelimiter(ref styleText, "=");

			// The prefix test ignores case, and any header that does not start with
			// "<definecharstyle" becomes a paragraph style. For example, "<DefineCharStyle:..."
			// and "<definecharstyle:..." both give DefineCharStyle.
			styleType = styleStart.StartsWith("<definecharstyle", StringComparison.OrdinalIgnoreCase) ? "DefineCharStyle" : "DefineParaStyle";

			// Takes everything after the first colon, e.g. "<DefineParaStyle:Body" gives "Body".
			// If there is no colon, IndexOf returns -1, so the +1 makes the substring start at 0
			// and keep the whole header.
			StyleName = TaggedTextUtilities.UnescapeIdStrings(styleStart.Substring(styleStart.IndexOf(":", StringComparison.Ordinal) + 1));
			// Only the text left after the header is scanned, so the header itself is never read
			// as a feature.
			Features = GetFeatures(styleText);
		}

		/// <summary>
		/// Get the lowest common value of the tag in this style or its parent(s).
		/// </summary>
		public string GetLowestCommonValue(string tagName, List<ExportStyle> allStyles)
		{
			// This tag is never inherited or reported, whatever the style or its parents contain.
			if (tagName == "KeyboardShortcut")
				return "";

			// If the same tag appears twice, the first match in definition order wins. A feature
			// present with an empty value counts the same as a missing one and falls through to
			// the parent.
			var newValue = "";
			var ef = Features.FirstOrDefault(f => f.TagName == tagName);
			if (ef != null) newValue = ef.Value;

			// if there's no value, check its Based-On style(s)
			if (newValue == "")
			{
				// The recursion goes up one parent per call, so a chain such as Child, Body, Base
				// is searched nearest-first and stops at the first non-empty value. The check
				// against this only stops a style named as its own parent.
				var style = GetBasedOnStyle(allStyles);
				if (style != null && style != this)
					newValue = style.GetLowestCommonValue(tagName, allStyles);
			}

			// Returns the empty string when neither this style nor any parent reachable through
			// the list has a non-empty value.
			return newValue;
		}

		public string GetBasedOnName()
		{
			// Returns null when no BasedOn feature exists, which GetBasedOnStyle reads as having
			// no parent.
			var ef = Features.FirstOrDefault(f => f.TagName == "BasedOn");
			return ef?.Value;
		}

		public ExportStyle GetBasedOnStyle(List<ExportStyle> allStyles)
		{
			var basedOnName = GetBasedOnName();
			// Builds the parent's Key from this style's own type, e.g. a paragraph style based on
			// "Base" is matched only against "DefineParaStyle:Base". Returns null when no listed
			// style has that key.
			return basedOnName == null ? null : allStyles.FirstOrDefault(s => s.Key == styleType + ":" + basedOnName);
		}

		private static List<ExportStyleFeature> GetFeatures(string style)
		{
			// Each match is "<", a tag name of one or more non-colon characters, ":", an optional
			// value and then ">". The value must end in a character other than a backslash,
			// followed by zero or more backslash pairs. A ">" behind an odd number of backslashes
			// therefore stays inside the value. "<cSize:12.000000>" is one match, and
			// "<pTabRuler:>" matches with an empty value.
			const string FeaturePattern = @"<[^:]+?:(.*?[^\\])??(\\\\)*>";

			var re = new Regex(FeaturePattern, RegexOptions.None);

			// Each match's full text, angle brackets included, is handed whole to
			// ExportStyleFeature; an input with no matches gives an empty list, not null.
			var result = re.Matches(style).Cast<Match>().Select(m => new ExportStyleFeature(m.Value)).ToList();

			return result;
		}

		/// <summary>
		/// Joins type and name, e.g. "DefineParaStyle:Body"; GetBasedOnStyle compares against this
		/// exact string.
		/// </summary>
		public string Key { get { return styleType + ":" + StyleName; } }

		public override string ToString()
		{
			// Gives, for example, "Body (DefineParaStyle)".
			return StyleName + " (" + styleType + ")";
		}

		public string GetCurrentValue(string tagName, Document idDoc)
		{
			// Always looks the name up among the document's paragraph styles, whatever styleType
			// is. Every case below that reads ps depends on this lookup.
			var ps = IDUtilities.IDItemOrNothing(idDoc.ParagraphStyles, StyleName);

			// Tag matching is exact and case-sensitive. Known enum values map to fixed strings,
			// and booleans become "1" or "0". Measurements are formatted with F6 in the invariant
			// culture. A case that ends in break instead of return drops to the trace and
			// "*default*" at the end of the method.
			switch (tagName)
			{
				// If their value is default, return nothing so that they get omitted from the file.
				// Really, this file should be the difference between the master style name and the real style, but
				// that will take writing a stylexml parser to comparison in InCopy, which is then a major expense.
				// for now this is a "good enough" solution to trim down the file for at least most of the unwanted
				// fields.
				case "BasedOn": return "*default*";

				// These values should always be unset, thus *notimplemented*
				case "KeyboardShortcut": return "";
				// Reported as "*default*" without reading the document, like BasedOn above.
				case "Nextstyle": return "*default*";

				// Numbering and Lists features
				case "bnListType":
					// Maps the list type to its tag text; any other value is logged and then ends
					// up as "*default*".
					switch (ps.BulletsAndNumberingListType) // bulNNS, bnBNType
					{
						case idListType.idBulletList: return "Bullet";
						case idListType.idNumberedList: return "Numbered";
						case idListType.idNoList: return "None";
						default:
							ErrorUtils.LogParameters("ps.BulletsAndNumberingListType", ps.BulletsAndNumberingListType);
							break;
					}
					break;

				case "bnBulletCharacter":
					// Known character types give a "Kind,value" pair built from CharacterValue.
					// For an unknown type, styles with no list or a numbered list get "*default*",
					// while bullet lists are logged and fall to the end.
					switch (ps.BulletChar.CharacterType)
					{
						case idBulletCharacterType.idGlyphWithFont: return "GlyphWithFont," + ps.BulletChar.CharacterValue;
						case idBulletCharacterType.idUnicodeWithFont: return "UnicodeWithFont," + ps.BulletChar.CharacterValue;
						case idBulletCharacterType.idUnicodeOnly: return "UnicodeOnly," + ps.BulletChar.CharacterValue;
						default:
							if (ps.BulletsAndNumberingListType == idListType.idNoList)
								return "*default*";
							if (ps.BulletsAndNumberingListType == idListType.idNumberedList)
								return "*default*";
							// it's in the range of Styles View | Bullets, but it's of unknown value
							ErrorUtils.LogParameters("ps.BulletChar.CharacterType", ps.BulletChar.CharacterType);
							break;
					}
					break;

				case "bnNumberingStyle":
					// The enum value is written using its own ToString rather than a mapped name.
					return ps.NumberingFormat.ToString();

				case "bnNumberStartAt":
					return ps.NumberingStartAt.ToString();

				case "bulAlignment":
					switch (ps.BulletsAlignment)
					{
						case idListAlignment.idLeftAlign: return "Left";
						case idListAlignment.idCenterAlign: return "Center";
						case idListAlignment.idRightAlign: return "Right";
						default:
							ErrorUtils.LogParameters("ps.BulletsAlignment", ps.BulletsAlignment);
							break;
					}
					break;

				case "bulFont":
					// The literal font family "text font family" is written as "<TextFont>".
					// Otherwise, non-bullet list types give "*default*", and a bullet list with a
					// real font falls to the end.
					if (ps.BulletChar.BulletsFont.Equals("text font family")) return "<TextFont>";
					if (ps.BulletsAndNumberingListType == idListType.idNoList)
						return "*default*";
					if (ps.BulletsAndNumberingListType == idListType.idNumberedList)
						return "*default*";
					break;

				case "bulTextAfter":
					return ps.BulletsTextAfter;

				case "bulTypeFace":
					// Only the one fixed code noted alongside becomes "<TextStyle>". Any other
					// value is treated like bulFont: "*default*" for no list or a numbered list,
					// and the end-of-method fallback for bullet lists.
					if (ps.BulletChar.BulletsFontStyle.Equals(1635087471)) // 'auto'
						return "<TextStyle>";

					if (ps.BulletsAndNumberingListType == idListType.idNoList)
						return "*default*";
					if (ps.BulletsAndNumberingListType == idListType.idNumberedList)
						return "*default*";
					break;

				// Character Settings features
				case "cAutoPairKern":
					return ps.KerningMethod;

				case "cBaselineShift":
					// The invariant culture keeps a dot as the decimal separator, so a shift of
					// 1.5 is always "1.500000" and never "1,500000".
					return ps.IDBaselineShift().ToString("F6", CultureInfo.InvariantCulture);

				case "cBoutenFontVariant":
					return "*default*";

				case "cCase":
					switch (ps.Capitalization)
					{
						case idCapitalization.idAllCaps: return "All Caps";
						case idCapitalization.idCapToSmallCap: return "Caps To Small Caps";
						case idCapitalization.idNormal: return "Normal";
						case idCapitalization.idSmallCaps: return "Small Caps";
						default:
							ErrorUtils.LogParameters("ps.Capitalization", ps.Capitalization);
							break;
					}
					break;

				case "cColor":
					return ps.IDFillColorName();

				case "cColorTint":
					// A negative tint is reported as "*default*"; a tint of 50 becomes
					// "50.000000".
					return ps.FillTint < 0 ? "*default*" : ps.FillTint.ToString("F6", CultureInfo.InvariantCulture);

				case "cDiacVPos":
					return ps.YOffsetDiacritic.ToString("F6", CultureInfo.InvariantCulture);

				case "cDirOverride":
					switch (ps.CharacterDirection)
					{
						case idCharacterDirectionOptions.idDefaultDirection: return "CDefault";
						case idCharacterDirectionOptions.idLeftToRightDirection: return "CLTR";
						case idCharacterDirectionOptions.idRightToLeftDirection: return "CRTL";
						default:
							ErrorUtils.LogParameters("ps.CharacterDirection", ps.CharacterDirection);
							break;
					}
					break;

				case "cFont": return ps.IDAppliedFont().FontFamily;

				case "cFigureStyle":
					switch (ps.OTFFigureStyle)
					{
						case idOTFFigureStyle.idTabularLining: return "Tabular Lining";
						case idOTFFigureStyle.idProportionalOldstyle: return "Proportional Oldstyle";
						case idOTFFigureStyle.idProportionalLining: return "Proportional Lining";
						case idOTFFigureStyle.idTabularOldstyle: return "Tabular Oldstyle";
						case idOTFFigureStyle.idDefaultValue: return "Default Figure Style";
						default:
							ErrorUtils.LogParameters("ps.OTFFigureStyle", ps.OTFFigureStyle);
							break;
					}
					break;

				case "cHindiDigits":
					switch (ps.DigitsType)
					{
						case idDigitsTypeOptions.idDefaultDigits: return "Default";
						case idDigitsTypeOptions.idArabicDigits: return "Arabic";
						case idDigitsTypeOptions.idHindiDigits: return "Hindi";
						case idDigitsTypeOptions.idFarsiDigits: return "Farsi";
						default:
							ErrorUtils.LogParameters("ps.DigitsType", ps.DigitsType);
							break;
					}
					break;

				case "cHorizontalScale":
					// The document value is divided by 100, so a scale of 100 becomes "1.000000"
					// and 85 becomes "0.850000".
					return (ps.HorizontalScale / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "cKashida":
					// Every value other than the default kashida setting is reported as "Off".
					return ps.Kashidas == idKashidas.idDefaultKashidas ? "Default" : "Off";

				case "cKerning":
					// Always "0", without reading the style.
					return "0";

				case "cLanguage": return ps.IDAppliedLanguage().Name;

				case "cLeading":
					return ps.IDAutoLeading().ToString("F6", CultureInfo.InvariantCulture);

				case "cLigatures":
					return ps.Ligatures ? "1" : "0";

				case "cMojiRuby":
					return "*default*";

				case "cMojikumi":
					// Outside the CJK region this tag is always "*default*", and the Mojikumi
					// property is not read at all.
					if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
						return "*default*";

					// The raw Mojikumi value is cast to the table-defaults enum. A value matching
					// none of these named members, such as a custom table, is logged and falls to
					// the end.
					switch ((idMojikumiTableDefaults)ps.Mojikumi)
					{
						case idMojikumiTableDefaults.idMojikumiDefaultName1: return "kMojikumiDefaultName1";
						case idMojikumiTableDefaults.idMojikumiDefaultName2: return "kMojikumiDefaultName2";
						case idMojikumiTableDefaults.idMojikumiDefaultName3: return "kMojikumiDefaultName3";
						case idMojikumiTableDefaults.idMojikumiDefaultName4: return "kMojikumiDefaultName4";
						case idMojikumiTableDefaults.idMojikumiDefaultName5: return "kMojikumiDefaultName5";
						case idMojikumiTableDefaults.idMojikumiDefaultName6: return "kMojikumiDefaultName6";
						case idMojikumiTableDefaults.idMojikumiDefaultName7: return "kMojikumiDefaultName7";
						case idMojikumiTableDefaults.idMojikumiDefaultName8: return "kMojikumiDefaultName8";
						case idMojikumiTableDefaults.idMojikumiDefaultName9: return "kMojikumiDefaultName9";
						case idMojikumiTableDefaults.idMojikumiDefaultName10: return "kMojikumiDefaultName10";
						case idMojikumiTableDefaults.idMojikumiDefaultName11: return "kMojikumiDefaultName11";
						case idMojikumiTableDefaults.idMojikumiDefaultName12: return "kMojikumiDefaultName12";
						case idMojikumiTableDefaults.idMojikumiDefaultName13: return "kMojikumiDefaultName13";
						case idMojikumiTableDefaults.idMojikumiDefaultName14: return "kMojikumiDefaultName14";
						case idMojikumiTableDefaults.idMojikumiDefaultName15: return "kMojikumiDefaultName15";
						case idMojikumiTableDefaults.idMojikumiDefaultName16: return "kMojikumiDefaultName16";
						// "No table" is written as "0", unlike the named defaults.
						case idMojikumiTableDefaults.idMojikumiTableNone: return "0";
						default:
							ErrorUtils.LogParameters("ps.Mojikumi", ps.Mojikumi);
							break;
					}
					break;

				case "cNoBreak":
					return ps.NoBreak ? "1" : "0";

				case "cOTFContAlt":
					return ps.OTFContextualAlternate ? "1" : "0";

				case "cOTFDiscLig":
					return ps.OTFDiscretionaryLigature ? "1" : "0";

				case "cOTFFractions":
					return ps.OTFFraction ? "1" : "0";

				case "cOTFOrdinal":
					return ps.OTFOrdinal ? "1" : "0";

				case "cOTFSlashZero":
					return ps.OTFSlashedZero ? "1" : "0";

				case "cOTFStylisticSets":
					return ps.OTFStylisticSets.ToString();

				case "cOTFSwaAlt":
					return ps.OTFSwash ? "1" : "0";

				case "cOTFTitlAlt":
					return ps.OTFTitling ? "1" : "0";

				case "cPosition":
					switch (ps.Position)
					{
						case idPosition.idNormal: return "Normal";
						case idPosition.idSuperscript: return "Superscript";
						case idPosition.idSubscript: return "Subscript";
						case idPosition.idOTSuperscript: return "Superior";
						case idPosition.idOTSubscript: return "Inferior";
						case idPosition.idOTNumerator: return "Numerator";
						case idPosition.idOTDenominator: return "Denominator";
						default:
							ErrorUtils.LogParameters("ps.Position", ps.Position);
							break;
					}
					break;

				case "cRubyAdjustParent":
					switch (ps.RubyParentSpacing)
					{
						case idRubyParentSpacing.idNoneSpacing: return "None";
						case idRubyParentSpacing.idBothSidesSpacing: return "BothSide";
						case idRubyParentSpacing.idCenterOnlySpacing: return "Mojikumi";
						case idRubyParentSpacing.idEquallySpacing: return "Equal";
						case idRubyParentSpacing.idJustifySpacing: return "Justify";
						default:
							ErrorUtils.LogParameters("ps.RubyParentSpacing", ps.RubyParentSpacing);
							break;
					}
					break;

				case "cRubyAlignment":
					switch (ps.RubyAlignment)
					{
						case idRubyAlignments.idAlignLeftOrTop: return "AlignLeft";
						case idRubyAlignments.idAlignCenter: return "AlignCenter";
						case idRubyAlignments.idAlignRightOrBottom: return "AlignRight";
						case idRubyAlignments.idJustifyAlignment: return "AlignJustify";
						case idRubyAlignments.idJISRuleJustify: return "AlignJISRule";
						case idRubyAlignments.idEqualSpaceJustify: return "AlignEqualSpace";
						case idRubyAlignments.idEdgeAlignmentOneRuby: return "AlignEdgeOneRuby";
						default:
							ErrorUtils.LogParameters("ps.RubyAlignment", ps.RubyAlignment);
							break;
					}
					break;

				// An unset ruby font style reads as "*default*"; otherwise its ToString text is
				// used.
				case "cRubyFontStyle": return IDO.IsIDNothing(ps.RubyFontStyle) ? "*default*" : ps.RubyFontStyle.ToString();

				case "cRubyOverhang": // Recommended to not override this; should just remain auto, but we still want a file that can fully describe the look.
					switch (ps.RubyParentOverhangAmount)
					{
						case idRubyOverhang.idOneRuby: return "OneRuby";
						case idRubyOverhang.idHalfRuby: return "HalfRuby";
						case idRubyOverhang.idOneChar: return "OneChar";
						case idRubyOverhang.idHalfChar: return "HalfChar";
						case idRubyOverhang.idNoLimit: return "NoLimit";
						case idRubyOverhang.idNone: return "None";
						default:
							ErrorUtils.LogParameters("ps.RubyParentOverhangAmount", ps.RubyParentOverhangAmount);
							break;
					}
					break;

				case "cSize":
					return ps.IDPointSize().ToString("F6", CultureInfo.InvariantCulture);

				case "cSkew":
					return ps.Skew.ToString("F6", CultureInfo.InvariantCulture);

				case "cStrikethru":
					return ps.StrikeThru ? "1" : "0";

				case "cStrokeColor":
					return ps.IDStrokeColorName();

				case "cStrokeWeight":
					// Cast to double before formatting so F6 applies, e.g. a weight of 1 gives
					// "1.000000".
					return ((double)ps.StrokeWeight).ToString("F6", CultureInfo.InvariantCulture);

				case "cTracking":
					return ps.Tracking.ToString("F6", CultureInfo.InvariantCulture);

				case "cTsumeTable":
					return "kDefaultTsumeName";

				case "cTypeface": return ps.FontStyle;

				case "cUnderline":
					return ps.Underline ? "1" : "0";

				case "cVerticalScale":
					return (ps.VerticalScale / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				// Numbering and Lists features
				case "numAlignment":
					switch (ps.NumberingAlignment)
					{
						case idListAlignment.idLeftAlign: return "Left";
						case idListAlignment.idCenterAlign: return "Center";
						case idListAlignment.idRightAlign: return "Right";
						default:
							ErrorUtils.LogParameters("ps.NumberingAlignment", ps.NumberingAlignment);
							break;
					}
					break;

				case "numCFPrevious":
					return ps.NumberingContinue ? "1" : "0";

				case "numCharStyle":
					var nIdCs = ps.IDNumCharStyle();
					// A null character style and the one at index 1 are both reported as
					// "*default*"; any other style is reported by name.
					if (nIdCs == null || nIdCs.Index == 1)
						return "*default*";
					return nIdCs.Name;

				case "numNumber":
					return ps.NumberingExpression;

				// Paragraph Setting features
				case "pAbsorbIdeoSpace":
					return ps.TreatIdeographicSpaceAsSpace ? "1" : "0";

				case "pBalanceLines":
					// Each balancing style maps to a digit from "0" to "3" rather than a word;
					// other values are logged.
					switch ((idBalanceLinesStyle)ps.BalanceRaggedLines)
					{
						case idBalanceLinesStyle.idNoBalancing: return "0";
						case idBalanceLinesStyle.idVeeShape: return "1";
						case idBalanceLinesStyle.idFullyBalanced: return "2";
						case idBalanceLinesStyle.idPyramidShape: return "3";
						default:
							ErrorUtils.LogParameters("ps.BalanceRaggedLines", ps.BalanceRaggedLines);
							break;
					}
					break;

				case "pBorderBottomOrigin":
					switch (ps.ParagraphBorderBottomOrigin)
					{
						case idParagraphBorderBottomOriginEnum.idBaseline: return "Baseline";
						case idParagraphBorderBottomOriginEnum.idDescent: return "Descent";
						default:
							ErrorUtils.LogParameters("ps.ParagraphBorderBottomOrigin", ps.ParagraphBorderBottomOrigin);
							break;
					}
					break;

				case "pBorderBottomWeight":
					return ps.IDParagraphBorderBottomLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderColor":
					return ps.IDParagraphBorderColorName();

				case "pBorderCornerBLRadius":
					return ps.IDParagraphBorderBottomLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderCornerBRRadius":
					return ps.IDParagraphBorderBottomRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderCornerTLRadius":
					return ps.IDParagraphBorderTopLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderCornerTRRadius":
					return ps.IDParagraphBorderTopRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderDisplayOnFlow":
					return ps.ParagraphBorderDisplayIfSplits ? "1" : "0";

				case "pBorderGapColor":
					return ps.IDParagraphBorderGapColorName();

				case "pBorderLeftWeight":
					return ps.IDParagraphBorderLeftLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderOffsetBottom":
					return ps.IDParagraphBorderBottomOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderOffsetLeft":
					return ps.IDParagraphBorderLeftOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderOffsetTop":
					return ps.IDParagraphBorderTopOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderOffsetRight":
					return ps.IDParagraphBorderRightOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderOn":
					return ps.ParagraphBorderOn ? "1" : "0";

				case "pBorderRightWeight":
					return ps.IDParagraphBorderRightLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderShadingBottomOrigin":
					switch (ps.ParagraphShadingBottomOrigin)
					{
						case idParagraphShadingBottomOriginEnum.idBaseline: return "Baseline";
						case idParagraphShadingBottomOriginEnum.idDescent: return "Descent";
						case idParagraphShadingBottomOriginEnum.idEmBoxCenter: return "em-box center";
						case idParagraphShadingBottomOriginEnum.idEmBoxNoLead: return "em-box";
						default:
							ErrorUtils.LogParameters("ps.ParagraphShadingBottomOrigin", ps.ParagraphShadingBottomOrigin);
							break;
					}
					break;

				case "pBorderShadingClipToFrame":
					return ps.ParagraphShadingClipToFrame ? "1" : "0";

				case "pBorderShadingOffsetBottom":
					return ps.IDParagraphShadingBottomOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderShadingOffsetLeft":
					return ps.IDParagraphShadingLeftOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderShadingOffsetRight":
					return ps.IDParagraphShadingRightOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderShadingOffsetTop":
					return ps.IDParagraphShadingTopOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderShadingTopOrigin":
					switch (ps.ParagraphShadingTopOrigin)
					{
						case idParagraphShadingTopOriginEnum.idAscent: return "Ascent";
						case idParagraphShadingTopOriginEnum.idBaseline: return "Baseline";
						case idParagraphShadingTopOriginEnum.idLeading: return "Leading";
						case idParagraphShadingTopOriginEnum.idEmBoxCenterTop: return "em-box center";
						case idParagraphShadingTopOriginEnum.idEmBoxTop: return "em-box";
						default:
							ErrorUtils.LogParameters("ps.ParagraphShadingTopOrigin", ps.ParagraphShadingTopOrigin);
							break;
					}
					break;

				case "pBorderShadingWidth":
					switch (ps.ParagraphShadingWidth)
					{
						case idParagraphShadingWidthEnum.idColumnWidth: return "Column";
						case idParagraphShadingWidthEnum.idTextWidth: return "Text";
						default:
							ErrorUtils.LogParameters("ps.ParagraphShadingWidth", ps.ParagraphShadingWidth);
							break;
					}
					break;

				case "pBorderTopOrigin":
					switch (ps.ParagraphBorderTopOrigin)
					{
						case idParagraphBorderTopOriginEnum.idAscent: return "Ascent";
						case idParagraphBorderTopOriginEnum.idBaseline: return "Baseline";
						case idParagraphBorderTopOriginEnum.idLeading: return "Leading";
						default:
							ErrorUtils.LogParameters("ps.ParagraphBorderTopOrigin", ps.ParagraphBorderTopOrigin);
							break;
					}
					break;

				case "pBorderTopWeight":
					return ps.IDParagraphBorderTopLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pBorderWidth":
					switch (ps.ParagraphBorderWidth)
					{
						case idParagraphBorderEnum.idColumnWidth: return "Column";
						case idParagraphBorderEnum.idTextWidth: return "Text";
						default:
							ErrorUtils.LogParameters("ps.ParagraphBorderWidth", ps.ParagraphBorderWidth);
							break;
					}
					break;

				case "pBreakBefore":
					switch (ps.StartParagraph)
					{
						case idStartParagraph.idAnywhere: return "None";
						case idStartParagraph.idNextColumn: return "Column";
						case idStartParagraph.idNextFrame: return "Box";
						case idStartParagraph.idNextPage: return "Page";
						case idStartParagraph.idNextOddPage: return "OddPage";
						case idStartParagraph.idNextEvenPage: return "EvenPage";
						default:
							ErrorUtils.LogParameters("ps.StartParagraph", ps.StartParagraph);
							break;
					}
					break;

				case "pDesiredGlyphScale":
					// Glyph scaling and word spacing are divided by 100 like the character scales,
					// while letter spacing is written unscaled.
					return (ps.DesiredGlyphScaling / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pDesiredLetterspace":
					return ps.DesiredLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);

				case "pDesiredWordSpace":
					return (ps.DesiredWordSpacing / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pDropCapCharacters":
					return ps.DropCapCharacters.ToString();

				case "pDropCapDetail":
					switch (ps.DropcapDetail)
					{
						// Both 0 and 1 map to the empty string, 2 and 3 map to the listed options,
						// and anything else is logged.
						case 0: return "";
						case 1: return ""; // Assumed: this is the value in book.idml when it's blank after validate.
						case 2: return "Descenders";
						case 3: return "LeftGlyphEdge,Descenders";
						default:
							ErrorUtils.LogParameters("ps.DropcapDetail", ps.DropcapDetail);
							break;
					}
					break;

				case "pDropCapLines":
					return ps.DropCapLines.ToString();

				case "pFirstLineIndent":
					return ps.IDFirstLineIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pGridAlign":
					// Both paths end in "*default*": directly outside CJK, and inside CJK through
					// the logged value and the end-of-method trace.
					if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
						return "*default*";
					// This option only exists in CJK/GridAlignment version of InDesign, and it's required to be present, or all
					// the settings in the CJK Grid part of Paragraph Settings View won't import correctly. However, the validate
					// flag really only wants to see this when it's different from the defaults.

					ErrorUtils.LogParameters("ps.GridAlignment", ps.GridAlignment);
					break;

				case "pGridFirstLine":
					return ps.GridAlignFirstLineOnly ? "1" : "0";

				case "pHyphenateCapitals":
					return ps.HyphenateCapitalizedWords ? "1" : "0";

				case "pHyphenateCrossFrame":
					return ps.HyphenateAcrossColumns ? "1" : "0";

				case "pHyphenateLastWord":
					return ps.HyphenateLastWord ? "1" : "0";

				case "pHyphenation": // This actually Use Hyphenation in validation
					return ps.Hyphenation ? "1" : "0";

				case "pHyphenationLadderLimit":
					return ps.HyphenateLadderLimit.ToString();

				case "pHyphenationZone":
					return ps.HyphenationZone.ToString();

				case "pHyphenationWeight":
					return ps.HyphenWeight.ToString();

				case "pIgnoreEdgeAlign":
					return ps.IgnoreEdgeAlignment ? "1" : "0";

				case "pJustifMethod":
					switch (ps.ParagraphJustification)
					{
						case idParagraphJustificationOptions.idDefaultJustification: return "Default";
						case idParagraphJustificationOptions.idArabicJustification: return "Arabic";
						case idParagraphJustificationOptions.idNaskhJustification: return "Naskh";
						case idParagraphJustificationOptions.idNaskhKashidaJustification: return "NaskhKashida";
						case idParagraphJustificationOptions.idNaskhKashidaJustificationFrac: return "NaskhKashidaFrac";
						case idParagraphJustificationOptions.idNaskhTatweelJustification: return "NaskhTatweel";
						case idParagraphJustificationOptions.idNaskhTatweelJustificationFrac: return "NaskhTatweelFrac";
						default:
							ErrorUtils.LogParameters("ps.ParagraphJustification", ps.ParagraphJustification);
							break;
					}
					break;

				case "pKeepFirstNLines":
					return ps.KeepFirstLines.ToString();

				case "pKeepLastNLines":
					return ps.KeepLastLines.ToString();

				case "pKeepLines":
					return ps.KeepLinesTogether ? "1" : "0";

				case "pKeepParaTogether":
					return ps.KeepAllLinesTogether ? "1" : "0";

				case "pKeepWithNext":
					return ps.KeepWithNext.ToString();

				case "pKeepWithPrev":
					return ps.KeepWithPrevious.ToString();

				case "pKinsokuTable":
					if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
						return "*default*";
					// Only the hard kinsoku set has a name; every other set is logged and ends as
					// "*default*".
					switch ((idKinsokuSet)ps.KinsokuSet)
					{
						case idKinsokuSet.idHardKinsoku: return "Hard";
						default:
							ErrorUtils.LogParameters("ps.KinsokuSet", ps.KinsokuSet);
							break;
					}
					break; // Typically only exists as a result of changed default version of Japanese InDesign.

				case "pLastRightIndent":
					return ps.IDLastLineIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pLeftIndent":
					return ps.IDLeftIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pMaxGlyphScale":
					return (ps.MaximumGlyphScaling / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pMaxLetterspace":
					return ps.MaximumLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);

				case "pMaxWordSpace":
					return (ps.MaximumWordSpacing / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pMergeConsecutiveBorders":
					return ps.MergeConsecutiveParaBorders ? "1" : "0";

				case "pMinCharAfterHyphen":
					return ps.HyphenateAfterFirst.ToString();

				case "pMinCharBeforeHyphen":
					return ps.HyphenateBeforeLast.ToString();

				case "pMinGlyphScale":
					return (ps.MinimumGlyphScaling / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pMinLetterspace":
					return ps.MinimumLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);

				case "pMinWordSpace":
					return (ps.MinimumWordSpacing / 100.0).ToString("F6", CultureInfo.InvariantCulture);

				case "pParaDir":
					// Any direction other than right-to-left, default included, is written as
					// "PLTR".
					return ps.ParagraphDirection != idParagraphDirectionOptions.idRightToLeftDirection ? "PLTR" : "PRTL";

				case "pRightIndent":
					return ps.IDRightIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleAboveColor":
					return ps.IDRuleAboveColorName();

				case "pRuleAboveKeepInFrame":
					return ps.KeepRuleAboveInFrame ? "1" : "0";

				case "pRuleAboveLeftIndent":
					return ps.IDRuleAboveLeftIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleAboveOffset":
					return ps.IDRuleAboveOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleAboveOn":
					return ps.RuleAbove ? "1" : "0";

				case "pRuleAboveRightIndent":
					return ps.IDRuleAboveRightIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleAboveStroke":
					return ps.IDRuleAboveLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleAboveStrokeType":
					// The stored rule type is cast to a StrokeStyle and reported by its Name.
					return ((StrokeStyle)ps.RuleAboveType).Name;

				case "pRuleAboveTint":
					return ps.RuleAboveTint < 0 ? "*default*" : ps.RuleAboveTint.ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleBelowColor":
					return ps.IDRuleBelowColorName();

				case "pRuleBelowLeftIndent":
					return ps.IDRuleBelowLeftIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleBelowOffset":
					return ps.IDRuleBelowOffset().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleBelowOn":
					return ps.RuleBelow ? "1" : "0";

				case "pRuleBelowRightIndent":
					return ps.IDRuleBelowRightIndent().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleBelowStroke":
					return ps.IDRuleBelowLineWeight().ToString("F6", CultureInfo.InvariantCulture);

				case "pRuleBelowStrokeType":
					return ((StrokeStyle)ps.RuleBelowType).Name;

				case "pRuleBelowTint":
					return ps.RuleBelowTint < 0 ? "*default*" : ps.RuleBelowTint.ToString("F6", CultureInfo.InvariantCulture);

				case "pRunInGrepStyles":
					// No nested GREP styles gives "none" here, not "*default*".
					if (ps.NestedGrepStyles.Count == 0)
						return "none";
					ErrorUtils.FirstTimeTraceFail("Check untested Code.");
					var grepStyles = "";
					// Each nested GREP style adds "characterStyleName,expression;", so two entries
					// give "A,x;B,y;" with a trailing semicolon kept.
					foreach (NestedGrepStyle grepStyle in ps.NestedGrepStyles.IDToList())
						grepStyles += grepStyle.IDAppliedCharacterStyle().Name + "," + grepStyle.GrepExpression + ";";
					return grepStyles;

				case "pRunInStyles":
					// Only an empty nested-style list has a value; any run-in styles fall to the
					// end-of-method trace.
					if (ps.NestedStyles.Count == 0)
						return "*default*";
					break;

				case "pSameParaSpacing":
					// The one fixed code noted alongside becomes "-1.000000"; any other spacing is
					// formatted as a number, e.g. 6 becomes "6.000000".
					return ps.SameParaStyleSpacing.Equals(1768386162) // 'ignr'
						? "-1.000000"
						: ((double)ps.SameParaStyleSpacing).ToString("F6", CultureInfo.InvariantCulture);

				case "pSingleWordAlignment":
					switch (ps.SingleWordJustification)
					{
						case idSingleWordJustification.idLeftAlign: return "Left";
						case idSingleWordJustification.idCenterAlign: return "Center";
						case idSingleWordJustification.idRightAlign: return "Right";
						case idSingleWordJustification.idFullyJustified: return "JustifyFull";
						default:
							ErrorUtils.LogParameters("ps.SingleWordJustification", ps.SingleWordJustification);
							break;
					}
					break;

				case "pSpancolumnType":
					switch (ps.SpanColumnType)
					{
						case idSpanColumnTypeOptions.idSingleColumn: return "0";
						case idSpanColumnTypeOptions.idSpanColumns: return "1";
						case idSpanColumnTypeOptions.idSplitColumns: return "2";
						default:
							ErrorUtils.LogParameters("ps.SpanColumnType", ps.SpanColumnType);
							break;
					}
					break;

				case "pShadeCornerBLRadius":
					return ps.IDParagraphShadingBottomLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pShadeCornerBLType":
					// theValue is declared in this case but scoped to the whole switch block,
					// which is why the later corner cases assign it without declaring it again. A
					// null result from CornerTypeValue falls to the end.
					var theValue = CornerTypeValue(ps.ParagraphShadingBottomLeftCornerOption, "ps.ParagraphShadingBottomLeftCornerOption");
					if (!String.IsNullOrEmpty(theValue))
						return theValue;
					break;

				case "pShadeCornerBRRadius":
					return ps.IDParagraphShadingBottomRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pShadeCornerBRType":
					theValue = CornerTypeValue(ps.ParagraphShadingBottomRightCornerOption, "ps.ParagraphShadingBottomRightCornerOption");
					if (!String.IsNullOrEmpty(theValue))
						return theValue;
					break;

				case "pShadeCornerTLRadius":
					return ps.IDParagraphShadingTopLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pShadeCornerTLType":
					theValue = CornerTypeValue(ps.ParagraphShadingTopLeftCornerOption, "ps.ParagraphShadingTopLeftCornerOption");
					if (!String.IsNullOrEmpty(theValue))
						return theValue;
					break;

				case "pShadeCornerTRRadius":
					return ps.IDParagraphShadingTopRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);

				case "pShadeCornerTRType":
					theValue = CornerTypeValue(ps.ParagraphShadingTopRightCornerOption, "ps.ParagraphShadingTopRightCornerOption");
					if (!String.IsNullOrEmpty(theValue))
						return theValue;
					break;

				case "pShadingColor":
					return ps.IDParagraphShadingColorName();

				case "pShadingOn":
					return ps.ParagraphShadingOn ? "1" : "0";

				case "pShadingTint":
					return ps.ParagraphShadingTint.ToString("F6", CultureInfo.InvariantCulture);

				case "pShortestWordHyphenated":
					return ps.HyphenateWordsLongerThan.ToString();

				case "pSpaceAfter":
					return ps.IDSpaceAfter().ToString("F6", CultureInfo.InvariantCulture);

				case "pSpaceBefore":
					return ps.IDSpaceBefore().ToString("F6", CultureInfo.InvariantCulture);

				case "pTabRuler":
					// A style with no tab stops gives the empty string; any stops are logged by
					// count and end as "*default*".
					if (ps.TabStops.Count == 0)
						return "";
					ErrorUtils.LogParameters("ps.TabStops.Count", ps.TabStops.Count);
					break;

				case "pTextAlignment":
					switch (ps.Justification)
					{
						case idJustification.idLeftAlign: return "Left";
						case idJustification.idRightAlign: return "Right";
						case idJustification.idCenterAlign: return "Center";
						case idJustification.idLeftJustified: return "JustifyLeft";
						case idJustification.idRightJustified: return "JustifyRight";
						case idJustification.idCenterJustified: return "JustifyCenter";
						case idJustification.idFullyJustified: return "JustifyFull";
						case idJustification.idToBindingSide: return "ToSpine";
						case idJustification.idAwayFromBindingSide: return "AwayFromSpine";
						default:
							ErrorUtils.LogParameters("ps.Justification", ps.Justification);
							break;
					}
					break;

				case "pTextComposer":
					// The composer value is turned into text through IDFindKeyString on the
					// application object.
					return PAGlobal.IDApp.IDFindKeyString(ps.Composer);

				case "rUseOTProGlyph":
					return ps.RubyOpenTypePro ? "1" : "0";
			}

			// This point is reached for an unrecognised tag name and for every case that breaks.
			// For example, tag "pFoo" on style "Body" traces "Missing tag (pFoo) for style
			// (Body)." and returns "*default*".
			ErrorUtils.FirstTimeTraceFail("Couldn't find tag.");
			Trace.WriteLine("Missing tag (" + tagName + ") for style (" + ps.Name + ").");
			return "*default*";
		}

		private static string CornerTypeValue(idCornerOptions option, string fieldName)
		{
			// Maps each known corner option to its tag text. For any other option it logs
			// fieldName with the value and returns null, so callers test with IsNullOrEmpty and
			// fall back to the end-of-method path.
			switch (option)
			{
				case idCornerOptions.idNone: return "NoCorner"; // This was carefully determined to be "NoCorner" from sample book after Save-Save-Close w/ validate, second save = "-Save".
				case idCornerOptions.idRoundedCorner: return "RoundedCorner";
				case idCornerOptions.idInsetCorner: return "InsetCorner";
				case idCornerOptions.idInverseRoundedCorner: return "InverseRoundedCorner";
				case idCornerOptions.idBevelCorner: return "BevelCorner";
				case idCornerOptions.idFancyCorner: return "FancyCorner";
				default:
					ErrorUtils.LogParameters(fieldName, option);
					return null;
			}
		}
	}
}
