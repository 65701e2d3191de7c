// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextDefault : ModelObject
	{
		public object AlignToBaseline { get => Get<object>(); set => Set(value); }
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage { get => Get<object>(); set => Set(value); }
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object AutoLeading { get => Get<object>(); set => Set(value); }
		public object BaselineShift { get => Get<object>(); set => Set(value); }
		public object Capitalization { get => Get<object>(); set => Set(value); }
		public object CharacterAlignment { get => Get<object>(); set => Set(value); }
		public object CharacterDirection { get => Get<object>(); set => Set(value); }
		public object CharacterRotation { get => Get<object>(); set => Set(value); }
		public string Composer { get => Get<string>(); set => Set(value); }
		public object DesiredGlyphScaling { get => Get<object>(); set => Set(value); }
		public object DesiredLetterSpacing { get => Get<object>(); set => Set(value); }
		public object DesiredWordSpacing { get => Get<object>(); set => Set(value); }
		public object DropCapCharacters { get => Get<object>(); set => Set(value); }
		public object DropCapLines { get => Get<object>(); set => Set(value); }
		public object DropCapStyle { get => Get<object>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FirstLineIndent { get => Get<object>(); set => Set(value); }
		public object FontStyle { get => Get<object>(); set => Set(value); }
		public object GridAlignFirstLineOnly { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public object HyphenWeight { get => Get<object>(); set => Set(value); }
		public object HyphenateAcrossColumns { get => Get<object>(); set => Set(value); }
		public object HyphenateAfterFirst { get => Get<object>(); set => Set(value); }
		public object HyphenateBeforeLast { get => Get<object>(); set => Set(value); }
		public object HyphenateCapitalizedWords { get => Get<object>(); set => Set(value); }
		public object HyphenateLadderLimit { get => Get<object>(); set => Set(value); }
		public object HyphenateLastWord { get => Get<object>(); set => Set(value); }
		public object HyphenateWordsLongerThan { get => Get<object>(); set => Set(value); }
		public object Hyphenation { get => Get<object>(); set => Set(value); }
		public object HyphenationZone { get => Get<object>(); set => Set(value); }
		public object IgnoreEdgeAlignment { get => Get<object>(); set => Set(value); }
		public object Justification { get => Get<object>(); set => Set(value); }
		public object KeepAllLinesTogether { get => Get<object>(); set => Set(value); }
		public object KeepWithNext { get => Get<object>(); set => Set(value); }
		public object KerningMethod { get => Get<object>(); set => Set(value); }
		public double Leading { get => Get<double>(); set => Set(value); }
		public object LeftIndent { get => Get<object>(); set => Set(value); }
		public object MaximumGlyphScaling { get => Get<object>(); set => Set(value); }
		public object MaximumLetterSpacing { get => Get<object>(); set => Set(value); }
		public object MaximumWordSpacing { get => Get<object>(); set => Set(value); }
		public object MinimumGlyphScaling { get => Get<object>(); set => Set(value); }
		public object MinimumLetterSpacing { get => Get<object>(); set => Set(value); }
		public object MinimumWordSpacing { get => Get<object>(); set => Set(value); }
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public object ParagraphDirection { get => Get<object>(); set => Set(value); }
		public object ParagraphShadingColor { get => Get<object>(); set => Set(value); }
		public object ParagraphShadingTint { get => Get<object>(); set => Set(value); }
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position { get => Get<object>(); set => Set(value); }
		public object RightIndent { get => Get<object>(); set => Set(value); }
		public object RuleAbove { get => Get<object>(); set => Set(value); }
		public object RuleAboveLeftIndent { get => Get<object>(); set => Set(value); }
		public object RuleAboveLineWeight { get => Get<object>(); set => Set(value); }
		public object RuleAboveOffset { get => Get<object>(); set => Set(value); }
		public object RuleAboveRightIndent { get => Get<object>(); set => Set(value); }
		public object RuleAboveWidth { get => Get<object>(); set => Set(value); }
		public object RuleBelow { get => Get<object>(); set => Set(value); }
		public object RuleBelowLeftIndent { get => Get<object>(); set => Set(value); }
		public object RuleBelowLineWeight { get => Get<object>(); set => Set(value); }
		public object RuleBelowOffset { get => Get<object>(); set => Set(value); }
		public object RuleBelowRightIndent { get => Get<object>(); set => Set(value); }
		public object RuleBelowWidth { get => Get<object>(); set => Set(value); }
		public object SpaceAfter { get => Get<object>(); set => Set(value); }
		public object SpaceBefore { get => Get<object>(); set => Set(value); }
		public object StrikeThru { get => Get<object>(); set => Set(value); }
		public TabStops TabStops { get => Get<TabStops>(); set => Set(value); }
		public object Tracking { get => Get<object>(); set => Set(value); }
		public object Underline { get => Get<object>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
	}
}
