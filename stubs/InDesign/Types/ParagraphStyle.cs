// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ParagraphStyle : ModelObject
	{
		public bool AlignToBaseline => Get<bool>();
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage => Get<object>();
		public double AutoLeading => Get<double>();
		public object AutoTcy => Get<object>();
		public object AutoTcyIncludeRoman => Get<object>();
		public object BalanceRaggedLines => Get<object>();
		public ParagraphStyle BasedOn { get => Get<ParagraphStyle>(); set => Set(value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public Bullet BulletChar => Get<Bullet>();
		public object BulletsAlignment => Get<object>();
		public idListType BulletsAndNumberingListType => Get<idListType>();
		public string BulletsTextAfter => Get<string>();
		public object BunriKinshi => Get<object>();
		public object Capitalization => Get<object>();
		public object CharacterDirection => Get<object>();
		public string Composer { get => Get<string>(); set => Set(value); }
		public double DesiredGlyphScaling => Get<double>();
		public object DesiredLetterSpacing => Get<object>();
		public double DesiredWordSpacing => Get<double>();
		public object DigitsType => Get<object>();
		public object DropCapCharacters => Get<object>();
		public object DropCapLines => Get<object>();
		public object DropCapStyle => Get<object>();
		public object DropcapDetail => Get<object>();
		public ParagraphStyle Duplicate() => Duplicated<ParagraphStyle>();
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FillTint => Get<object>();
		public object FirstLineIndent => Get<object>();
		public string FontStyle { get => Get<string>(); set => Set(value); }
		public bool GridAlignFirstLineOnly => Get<bool>();
		public object GridAlignment => Get<object>();
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public object HyphenWeight => Get<object>();
		public bool HyphenateAcrossColumns => Get<bool>();
		public object HyphenateAfterFirst => Get<object>();
		public object HyphenateBeforeLast => Get<object>();
		public bool HyphenateCapitalizedWords => Get<bool>();
		public object HyphenateLadderLimit => Get<object>();
		public bool HyphenateLastWord => Get<bool>();
		public object HyphenateWordsLongerThan => Get<object>();
		public bool Hyphenation => Get<bool>();
		public object HyphenationZone => Get<object>();
		public bool IgnoreEdgeAlignment => Get<bool>();
		public object Imported => Get<object>();
		public object Justification { get => Get<object>(); set => Set(value); }
		public idKashidas Kashidas => Get<idKashidas>();
		public bool KeepAllLinesTogether => Get<bool>();
		public object KeepFirstLines => Get<object>();
		public object KeepLastLines => Get<object>();
		public bool KeepLinesTogether => Get<bool>();
		public bool KeepRuleAboveInFrame => Get<bool>();
		public int KeepWithNext { get => Get<int>(); set => Set(value); }
		public object KeepWithPrevious => Get<object>();
		public string KerningMethod => Get<string>();
		public object KinsokuHangType => Get<object>();
		public object KinsokuSet => Get<object>();
		public object KinsokuType => Get<object>();
		public object LastLineIndent => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public object LeftIndent => Get<object>();
		public bool Ligatures => Get<bool>();
		public double MaximumGlyphScaling => Get<double>();
		public object MaximumLetterSpacing => Get<object>();
		public double MaximumWordSpacing => Get<double>();
		public bool MergeConsecutiveParaBorders => Get<bool>();
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public object MinimumLetterSpacing { get => Get<object>(); set => Set(value); }
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public object Mojikumi => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public NestedGrepStyles NestedGrepStyles => Get<NestedGrepStyles>();
		public object NestedStyles => Get<object>();
		public ParagraphStyle NextStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public bool NoBreak => Get<bool>();
		public object NumberingAlignment => Get<object>();
		public object NumberingCharacterStyle => Get<object>();
		public bool NumberingContinue => Get<bool>();
		public string NumberingExpression => Get<string>();
		public object NumberingFormat => Get<object>();
		public object NumberingStartAt => Get<object>();
		public bool OTFContextualAlternate => Get<bool>();
		public bool OTFDiscretionaryLigature => Get<bool>();
		public object OTFFigureStyle => Get<object>();
		public bool OTFFraction => Get<bool>();
		public bool OTFOrdinal => Get<bool>();
		public bool OTFSlashedZero => Get<bool>();
		public object OTFStylisticSets => Get<object>();
		public bool OTFSwash => Get<bool>();
		public bool OTFTitling => Get<bool>();
		public object ParagraphBorderBottomLeftCornerRadius => Get<object>();
		public object ParagraphBorderBottomLineWeight => Get<object>();
		public object ParagraphBorderBottomOffset => Get<object>();
		public object ParagraphBorderBottomOrigin => Get<object>();
		public object ParagraphBorderBottomRightCornerRadius => Get<object>();
		public object ParagraphBorderColor => Get<object>();
		public bool ParagraphBorderDisplayIfSplits => Get<bool>();
		public object ParagraphBorderGapColor => Get<object>();
		public object ParagraphBorderLeftLineWeight => Get<object>();
		public object ParagraphBorderLeftOffset => Get<object>();
		public bool ParagraphBorderOn => Get<bool>();
		public object ParagraphBorderRightLineWeight => Get<object>();
		public object ParagraphBorderRightOffset => Get<object>();
		public object ParagraphBorderTopLeftCornerRadius => Get<object>();
		public object ParagraphBorderTopLineWeight => Get<object>();
		public object ParagraphBorderTopOffset => Get<object>();
		public object ParagraphBorderTopOrigin => Get<object>();
		public object ParagraphBorderTopRightCornerRadius => Get<object>();
		public object ParagraphBorderWidth => Get<object>();
		public idParagraphDirectionOptions ParagraphDirection => Get<idParagraphDirectionOptions>();
		public object ParagraphJustification => Get<object>();
		public idCornerOptions ParagraphShadingBottomLeftCornerOption => Get<idCornerOptions>();
		public object ParagraphShadingBottomLeftCornerRadius => Get<object>();
		public object ParagraphShadingBottomOffset => Get<object>();
		public object ParagraphShadingBottomOrigin => Get<object>();
		public idCornerOptions ParagraphShadingBottomRightCornerOption => Get<idCornerOptions>();
		public object ParagraphShadingBottomRightCornerRadius => Get<object>();
		public bool ParagraphShadingClipToFrame => Get<bool>();
		public object ParagraphShadingColor => Get<object>();
		public object ParagraphShadingLeftOffset => Get<object>();
		public bool ParagraphShadingOn => Get<bool>();
		public object ParagraphShadingRightOffset => Get<object>();
		public object ParagraphShadingTint => Get<object>();
		public idCornerOptions ParagraphShadingTopLeftCornerOption => Get<idCornerOptions>();
		public object ParagraphShadingTopLeftCornerRadius => Get<object>();
		public object ParagraphShadingTopOffset => Get<object>();
		public object ParagraphShadingTopOrigin => Get<object>();
		public idCornerOptions ParagraphShadingTopRightCornerOption => Get<idCornerOptions>();
		public object ParagraphShadingTopRightCornerRadius => Get<object>();
		public object ParagraphShadingWidth => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position => Get<object>();
		public object RightIndent => Get<object>();
		public object RubyAlignment => Get<object>();
		public object RubyFontStyle => Get<object>();
		public bool RubyOpenTypePro => Get<bool>();
		public object RubyParentOverhangAmount => Get<object>();
		public object RubyParentSpacing => Get<object>();
		public bool RuleAbove { get => Get<bool>(); set => Set(value); }
		public object RuleAboveColor => Get<object>();
		public object RuleAboveLeftIndent => Get<object>();
		public double RuleAboveLineWeight { get => Get<double>(); set => Set(value); }
		public object RuleAboveOffset => Get<object>();
		public object RuleAboveRightIndent => Get<object>();
		public object RuleAboveTint => Get<object>();
		public object RuleAboveType { get => Get<object>(); set => Set(value); }
		public idRuleWidth RuleAboveWidth { get => Get<idRuleWidth>(); set => Set(value); }
		public bool RuleBelow { get => Get<bool>(); set => Set(value); }
		public object RuleBelowColor => Get<object>();
		public object RuleBelowLeftIndent => Get<object>();
		public object RuleBelowLineWeight => Get<object>();
		public object RuleBelowOffset => Get<object>();
		public object RuleBelowRightIndent => Get<object>();
		public object RuleBelowTint => Get<object>();
		public object RuleBelowType => Get<object>();
		public object RuleBelowWidth => Get<object>();
		public object SameParaStyleSpacing => Get<object>();
		public object SingleWordJustification => Get<object>();
		public object Skew => Get<object>();
		public int SpaceAfter { get => Get<int>(); set => Set(value); }
		public int SpaceBefore { get => Get<int>(); set => Set(value); }
		public object SpanColumnType => Get<object>();
		public object StartParagraph => Get<object>();
		public bool StrikeThru => Get<bool>();
		public object StrokeColor => Get<object>();
		public object StrokeWeight => Get<object>();
		public TabStops TabStops => Get<TabStops>();
		public double Tracking => Get<double>();
		public bool TreatIdeographicSpaceAsSpace => Get<bool>();
		public bool Underline => Get<bool>();
		public int VerticalScale { get => Get<int>(); set => Set(value); }
		public object YOffsetDiacritic => Get<object>();
	}
}
