// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextDefault : ModelObject
	{
		public dynamic AlignToBaseline { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedCharacterStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedParagraphStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic AutoLeading { get => Get<object>(); set => Set((object)value); }
		public dynamic BaselineShift { get => Get<object>(); set => Set((object)value); }
		public dynamic Capitalization { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterDirection { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterRotation { get => Get<object>(); set => Set((object)value); }
		public string Composer { get => Get<string>(); set => Set(value); }
		public dynamic DesiredGlyphScaling { get => Get<object>(); set => Set((object)value); }
		public dynamic DesiredLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic DesiredWordSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic DropCapCharacters { get => Get<object>(); set => Set((object)value); }
		public dynamic DropCapLines { get => Get<object>(); set => Set((object)value); }
		public dynamic DropCapStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FirstLineIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic FontStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic GridAlignFirstLineOnly { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalScale { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenWeight { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateAcrossColumns { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateAfterFirst { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateBeforeLast { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateCapitalizedWords { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateLadderLimit { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateLastWord { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenateWordsLongerThan { get => Get<object>(); set => Set((object)value); }
		public dynamic Hyphenation { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenationZone { get => Get<object>(); set => Set((object)value); }
		public dynamic IgnoreEdgeAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic Justification { get => Get<object>(); set => Set((object)value); }
		public dynamic KeepAllLinesTogether { get => Get<object>(); set => Set((object)value); }
		public dynamic KeepWithNext { get => Get<object>(); set => Set((object)value); }
		public dynamic KerningMethod { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Typed as double in this stub, so it cannot hold the automatic-leading value that
		/// InDesign also accepts here besides a number.
		/// </summary>
		public double Leading { get => Get<double>(); set => Set(value); }
		public dynamic LeftIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic MaximumGlyphScaling { get => Get<object>(); set => Set((object)value); }
		public dynamic MaximumLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic MaximumWordSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumGlyphScaling { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumWordSpacing { get => Get<object>(); set => Set((object)value); }
		public dynamic NoBreak { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphDirection { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphShadingColor { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphShadingTint { get => Get<object>(); set => Set((object)value); }
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position { get => Get<object>(); set => Set((object)value); }
		public dynamic RightIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAbove { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAboveLeftIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAboveLineWeight { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAboveOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAboveRightIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAboveWidth { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelow { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelowLeftIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelowLineWeight { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelowOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelowRightIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelowWidth { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceAfter { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceBefore { get => Get<object>(); set => Set((object)value); }
		public dynamic StrikeThru { get => Get<object>(); set => Set((object)value); }
		public TabStops TabStops => Get<TabStops>();
		public dynamic Tracking { get => Get<object>(); set => Set((object)value); }
		public dynamic Underline { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalScale { get => Get<object>(); set => Set((object)value); }
	}
}
