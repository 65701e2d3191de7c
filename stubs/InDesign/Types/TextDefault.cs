// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextDefault : ModelObject
	{
		public dynamic AlignToBaseline => Get<object>();
		public dynamic AppliedCharacterStyle => Get<object>();
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage => Get<object>();
		public dynamic AppliedParagraphStyle => Get<object>();
		public dynamic AutoLeading => Get<object>();
		public dynamic BaselineShift => Get<object>();
		public dynamic Capitalization => Get<object>();
		public dynamic CharacterAlignment => Get<object>();
		public dynamic CharacterDirection => Get<object>();
		public dynamic CharacterRotation => Get<object>();
		public string Composer { get => Get<string>(); set => Set(value); }
		public dynamic DesiredGlyphScaling => Get<object>();
		public dynamic DesiredLetterSpacing => Get<object>();
		public dynamic DesiredWordSpacing => Get<object>();
		public dynamic DropCapCharacters => Get<object>();
		public dynamic DropCapLines => Get<object>();
		public dynamic DropCapStyle => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FirstLineIndent => Get<object>();
		public dynamic FontStyle => Get<object>();
		public dynamic GridAlignFirstLineOnly => Get<object>();
		public dynamic HorizontalScale => Get<object>();
		public dynamic HyphenWeight => Get<object>();
		public dynamic HyphenateAcrossColumns => Get<object>();
		public dynamic HyphenateAfterFirst => Get<object>();
		public dynamic HyphenateBeforeLast => Get<object>();
		public dynamic HyphenateCapitalizedWords => Get<object>();
		public dynamic HyphenateLadderLimit => Get<object>();
		public dynamic HyphenateLastWord => Get<object>();
		public dynamic HyphenateWordsLongerThan => Get<object>();
		public dynamic Hyphenation => Get<object>();
		public dynamic HyphenationZone => Get<object>();
		public dynamic IgnoreEdgeAlignment => Get<object>();
		public dynamic Justification => Get<object>();
		public dynamic KeepAllLinesTogether => Get<object>();
		public dynamic KeepWithNext => Get<object>();
		public dynamic KerningMethod => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public dynamic LeftIndent => Get<object>();
		public dynamic MaximumGlyphScaling => Get<object>();
		public dynamic MaximumLetterSpacing => Get<object>();
		public dynamic MaximumWordSpacing => Get<object>();
		public dynamic MinimumGlyphScaling => Get<object>();
		public dynamic MinimumLetterSpacing => Get<object>();
		public dynamic MinimumWordSpacing => Get<object>();
		public dynamic NoBreak => Get<object>();
		public dynamic ParagraphDirection => Get<object>();
		public dynamic ParagraphShadingColor => Get<object>();
		public dynamic ParagraphShadingTint => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position => Get<object>();
		public dynamic RightIndent => Get<object>();
		public dynamic RuleAbove => Get<object>();
		public dynamic RuleAboveLeftIndent => Get<object>();
		public dynamic RuleAboveLineWeight => Get<object>();
		public dynamic RuleAboveOffset => Get<object>();
		public dynamic RuleAboveRightIndent => Get<object>();
		public dynamic RuleAboveWidth => Get<object>();
		public dynamic RuleBelow => Get<object>();
		public dynamic RuleBelowLeftIndent => Get<object>();
		public dynamic RuleBelowLineWeight => Get<object>();
		public dynamic RuleBelowOffset => Get<object>();
		public dynamic RuleBelowRightIndent => Get<object>();
		public dynamic RuleBelowWidth => Get<object>();
		public dynamic SpaceAfter => Get<object>();
		public dynamic SpaceBefore => Get<object>();
		public dynamic StrikeThru => Get<object>();
		public TabStops TabStops => Get<TabStops>();
		public dynamic Tracking => Get<object>();
		public dynamic Underline => Get<object>();
		public dynamic VerticalScale => Get<object>();
	}
}
