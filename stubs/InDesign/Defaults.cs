// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// The host's text settings before anything is set: what text, paragraph styles and text
	/// defaults read when neither they nor their styles set a value. Text without a style has the
	/// document's basic paragraph style and no character style nor drop cap style ([None]), and is
	/// filled Black.
	/// </summary>
	internal static class HostDefaults
	{
		private static readonly Dictionary<string, object> Text = new Dictionary<string, object>
		{
			["PointSize"] = 12.0, ["Leading"] = idLeading.idAuto, ["AutoLeading"] = 120.0,
			["Tracking"] = 0.0, ["BaselineShift"] = 0.0, ["Skew"] = 0.0, ["YOffsetDiacritic"] = 0.0,
			["HorizontalScale"] = 100.0, ["VerticalScale"] = 100.0,
			["FirstLineIndent"] = 0.0, ["LastLineIndent"] = 0.0, ["LeftIndent"] = 0.0, ["RightIndent"] = 0.0,
			["SpaceBefore"] = 0.0, ["SpaceAfter"] = 0.0, ["SameParaStyleSpacing"] = 0.0,
			["DesiredWordSpacing"] = 100.0, ["MinimumWordSpacing"] = 80.0, ["MaximumWordSpacing"] = 133.0,
			["DesiredLetterSpacing"] = 0.0, ["MinimumLetterSpacing"] = 0.0, ["MaximumLetterSpacing"] = 0.0,
			["DesiredGlyphScaling"] = 100.0, ["MinimumGlyphScaling"] = 100.0, ["MaximumGlyphScaling"] = 100.0,
			["FillTint"] = -1.0, ["StrokeTint"] = -1.0, ["StrokeWeight"] = 1.0,
			["RuleAbove"] = false, ["RuleAboveLineWeight"] = 1.0, ["RuleAboveTint"] = -1.0, ["RuleAboveOffset"] = 0.0,
			["RuleAboveLeftIndent"] = 0.0, ["RuleAboveRightIndent"] = 0.0,
			["RuleBelow"] = false, ["RuleBelowLineWeight"] = 1.0, ["RuleBelowTint"] = -1.0, ["RuleBelowOffset"] = 0.0,
			["RuleBelowLeftIndent"] = 0.0, ["RuleBelowRightIndent"] = 0.0,
			["ParagraphShadingOn"] = false, ["ParagraphShadingTint"] = 20.0, ["ParagraphBorderOn"] = false,
			["KeepFirstLines"] = 2, ["KeepLastLines"] = 2, ["KeepWithNext"] = 0, ["KeepWithPrevious"] = false,
			["KeepLinesTogether"] = false, ["KeepAllLinesTogether"] = false,
			["DropCapCharacters"] = 0, ["DropCapLines"] = 0,
			["Hyphenation"] = true, ["HyphenateCapitalizedWords"] = true, ["HyphenateLastWord"] = true,
			["HyphenateAcrossColumns"] = true, ["HyphenateAfterFirst"] = 2, ["HyphenateBeforeLast"] = 2,
			["HyphenateLadderLimit"] = 3, ["HyphenateWordsLongerThan"] = 5, ["HyphenationZone"] = 36.0, ["HyphenWeight"] = 5,
			["NoBreak"] = false, ["AlignToBaseline"] = false, ["StrikeThru"] = false, ["Underline"] = false,
			["IgnoreEdgeAlignment"] = false, ["GridAlignFirstLineOnly"] = false,
			["Justification"] = idJustification.idLeftAlign, ["SingleWordJustification"] = idSingleWordJustification.idLeftAlign,
			["ParagraphDirection"] = idParagraphDirectionOptions.idLeftToRightDirection,
			["ParagraphJustification"] = idParagraphJustificationOptions.idDefaultJustification,
			["CharacterDirection"] = idCharacterDirectionOptions.idDefaultDirection,
			["Capitalization"] = idCapitalization.idNormal, ["Position"] = idPosition.idNormal,
			["DigitsType"] = idDigitsTypeOptions.idDefaultDigits, ["Kashidas"] = idKashidasOptions.idDefaultKashidas,
			["OTFFigureStyle"] = idOTFFigureStyle.idDefaultValue, ["SpanColumnType"] = idSpanColumnTypeOptions.idSingleColumn,
			["StartParagraph"] = idStartParagraph.idAnywhere, ["BulletsAndNumberingListType"] = idListType.idNoList,
			["AppliedConditions"] = new object[0],
			["Composer"] = "Adobe Paragraph Composer", ["FontStyle"] = "Regular", ["KerningMethod"] = "Metrics",
		};

		internal static bool TryGet(string name, out object value) => Text.TryGetValue(name, out value);

		/// <summary>A default for text: its styles when it has none, else the host's setting.</summary>
		internal static bool TryGetForText(Document document, string name, out object value)
		{
			value = null;
			if (name == nameof(Paragraph.AppliedParagraphStyle))
				value = document?.ParagraphStyles.Items.FirstOrDefault(s => s.Name == "[Basic Paragraph]");
			else if (name == nameof(Paragraph.AppliedCharacterStyle) || name == nameof(Paragraph.DropCapStyle))
				value = document?.CharacterStyles.Items.FirstOrDefault(s => s.Name == "[None]");
			else if (name == nameof(Paragraph.FillColor))
				value = document?.Swatches.Items.FirstOrDefault(s => s.Name == "Black");
			else
				return TryGet(name, out value);
			return value != null;
		}
	}

	public partial class ParagraphStyle
	{
		/// <summary>A style's unset setting is that of the style it is based on, else the host's.</summary>
		protected internal override bool TryInherited(string name, out object value) =>
			Story.StyleValue(StyleBase.Get(this, null) as ModelObject, name, out value) || HostDefaults.TryGet(name, out value);
	}

	public partial class TextDefault
	{
		protected internal override bool TryInherited(string name, out object value) => HostDefaults.TryGet(name, out value);
	}
}

namespace InDesign
{
	public partial class TextFramePreference
	{
		/// <summary>
		/// A frame has one column (12 pt gutters), no inset and no auto-sizing until set; its columns'
		/// fixed width is what its width inside the insets and gutters leaves each. Its first baseline
		/// is its object style's (where the style sets baseline options), else the ascent's; it ignores
		/// text wrap and justifies its text vertically as its object style does (where the style sets
		/// general options), else not.
		/// </summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			if (name.Contains(nameof(FirstBaselineOffset)) && Owner is TextFrame styled && styled.AppliedObjectStyle is ObjectStyle style
				&& style.EnableTextFrameBaselineOptions && style.TextFramePreferences.TryGetValue(name, out value))
				return true;
			if ((name == nameof(IgnoreWrap) || name == nameof(VerticalJustification)) && Owner is TextFrame general && general.AppliedObjectStyle is ObjectStyle generalStyle
				&& generalStyle.EnableTextFrameGeneralOptions && generalStyle.TextFramePreferences.TryGetValue(name, out value))
				return true;
			value = name == nameof(TextColumnCount) ? 1 : name == nameof(TextColumnGutter) ? 12.0 : name == nameof(InsetSpacing) ? 0.0
				: name == nameof(AutoSizingType) ? (object)idAutoSizingTypeEnum.idOff
				: name == nameof(TextColumnFixedWidth) && Owner is TextFrame frame ? (object)ColumnWidth(frame) : null;
			return value != null;
		}

		/// <summary>
		/// How far below the top of a column its first line's baseline is: the line's leading or a
		/// fixed offset where the frame sets one, else its ascent; never less than the frame's minimum.
		/// </summary>
		internal double FirstBaseline(TextRange line) =>
			Math.Max(FirstBaselineOffset == idFirstBaseline.idLeadingOffset ? line.LineDepth()
				: FirstBaselineOffset == idFirstBaseline.idFixedHeight ? 0 : System.Convert.ToDouble((object)line.Ascent), MinimumFirstBaselineOffset);

		internal double ColumnWidth(TextFrame frame)
		{
			var inset = Composition.Insets(Get<object>(nameof(InsetSpacing)));
			int columns = Math.Max(1, TextColumnCount);
			return (frame.Bounds[3] - frame.Bounds[1] - inset[1] - inset[3] - (columns - 1) * TextColumnGutter) / columns;
		}

		/// <summary>The four insets are kept as numbers, whether they were given as numbers or as text.</summary>
		protected internal override void Set(object value, [System.Runtime.CompilerServices.CallerMemberName] string name = null) =>
			base.Set(name == nameof(InsetSpacing) && value is System.Array ? Composition.Insets(value).Cast<object>().ToArray() : value, name);
	}

	public partial class StoryPreference
	{
		/// <summary>Optical margin alignment is off, sized 12 pt, until set.</summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			value = name == nameof(OpticalMarginSize) ? (object)12.0 : null;
			return value != null;
		}
	}

	public partial class ViewPreference
	{
		/// <summary>Every ruler, type and stroke unit is points until set.</summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			value = name.EndsWith("MeasurementUnits", System.StringComparison.Ordinal) ? (object)idMeasurementUnits.idPoints : null;
			return value != null;
		}
	}

	public partial class MarginPreference
	{
		/// <summary>
		/// Margins are half an inch, with one column (12 pt gutters), until set; a page's columns
		/// share the width between its margins (their edges measured from the left margin).
		/// </summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			value = name == nameof(ColumnCount) ? 1 : name == nameof(ColumnGutter) ? 12.0
				: name == nameof(Top) || name == nameof(Bottom) || name == nameof(Left) || name == nameof(Right) ? (object)36.0
				: name == nameof(ColumnsPositions) && Owner is Page page ? Columns(page.PageBounds[3] - Left - Right) : null;
			return value != null;
		}

		private double[] Columns(double width)
		{
			double column = (width - (ColumnCount - 1) * ColumnGutter) / ColumnCount;
			return Enumerable.Range(0, 2 * ColumnCount).Select(edge => edge / 2 * (column + ColumnGutter) + edge % 2 * column).ToArray();
		}
	}

	public partial class TextWrapPreference
	{
		/// <summary>
		/// An item wraps text as its object style does (where the style sets text wrap), else no text,
		/// with no offsets (top, left, bottom, right), until set.
		/// </summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			if (Owner is PageItem item && item.AppliedObjectStyle is ObjectStyle style && style.EnableTextWrapAndOthers
				&& style.TextWrapPreferences.TryGetValue(name, out value))
				return true;
			value = name == nameof(TextWrapMode) ? idTextWrapModes.idNone
				: name == nameof(TextWrapOffset) ? (object)new object[] { 0.0, 0.0, 0.0, 0.0 } : null;
			return value != null;
		}

		/// <summary>The four offsets are kept as numbers (points), whether they were given as numbers or as text.</summary>
		protected internal override void Set(object value, [System.Runtime.CompilerServices.CallerMemberName] string name = null) =>
			base.Set(name == nameof(TextWrapOffset) && value is System.Array ? Composition.Insets(value).Cast<object>().ToArray() : value, name);
	}
}
