// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextDefault : ModelObject
	{
		public object AlignToBaseline => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage => Get<object>();
		public object AppliedParagraphStyle => Get<object>();
		public object AutoLeading => Get<object>();
		public object BaselineShift => Get<object>();
		public object Capitalization => Get<object>();
		public object CharacterAlignment => Get<object>();
		public object CharacterDirection => Get<object>();
		public object CharacterRotation => Get<object>();
		public string Composer { get => Get<string>(); set => Set(value); }
		public object DesiredGlyphScaling => Get<object>();
		public object DesiredLetterSpacing => Get<object>();
		public object DesiredWordSpacing => Get<object>();
		public object DropCapCharacters => Get<object>();
		public object DropCapLines => Get<object>();
		public object DropCapStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FirstLineIndent => Get<object>();
		public object FontStyle => Get<object>();
		public object GridAlignFirstLineOnly => Get<object>();
		public object HorizontalScale => Get<object>();
		public object HyphenWeight => Get<object>();
		public object HyphenateAcrossColumns => Get<object>();
		public object HyphenateAfterFirst => Get<object>();
		public object HyphenateBeforeLast => Get<object>();
		public object HyphenateCapitalizedWords => Get<object>();
		public object HyphenateLadderLimit => Get<object>();
		public object HyphenateLastWord => Get<object>();
		public object HyphenateWordsLongerThan => Get<object>();
		public object Hyphenation => Get<object>();
		public object HyphenationZone => Get<object>();
		public object IgnoreEdgeAlignment => Get<object>();
		public object Justification => Get<object>();
		public object KeepAllLinesTogether => Get<object>();
		public object KeepWithNext => Get<object>();
		public object KerningMethod => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public object LeftIndent => Get<object>();
		public object MaximumGlyphScaling => Get<object>();
		public object MaximumLetterSpacing => Get<object>();
		public object MaximumWordSpacing => Get<object>();
		public object MinimumGlyphScaling => Get<object>();
		public object MinimumLetterSpacing => Get<object>();
		public object MinimumWordSpacing => Get<object>();
		public object NoBreak => Get<object>();
		public object ParagraphDirection => Get<object>();
		public object ParagraphShadingColor => Get<object>();
		public object ParagraphShadingTint => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position => Get<object>();
		public object RightIndent => Get<object>();
		public object RuleAbove => Get<object>();
		public object RuleAboveLeftIndent => Get<object>();
		public object RuleAboveLineWeight => Get<object>();
		public object RuleAboveOffset => Get<object>();
		public object RuleAboveRightIndent => Get<object>();
		public object RuleAboveWidth => Get<object>();
		public object RuleBelow => Get<object>();
		public object RuleBelowLeftIndent => Get<object>();
		public object RuleBelowLineWeight => Get<object>();
		public object RuleBelowOffset => Get<object>();
		public object RuleBelowRightIndent => Get<object>();
		public object RuleBelowWidth => Get<object>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public object StrikeThru => Get<object>();
		public TabStops TabStops => Get<TabStops>();
		public object Tracking => Get<object>();
		public object Underline => Get<object>();
		public object VerticalScale => Get<object>();
	}
}
