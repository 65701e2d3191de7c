// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ParagraphStyle : ModelObject
	{
		public bool AlignToBaseline => Get<bool>();
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage => Get<object>();
		public double AutoLeading => Get<double>();
		public dynamic AutoTcy => Get<object>();
		public dynamic AutoTcyIncludeRoman => Get<object>();
		public dynamic BalanceRaggedLines => Get<object>();
		public ParagraphStyle BasedOn { get => Get<ParagraphStyle>(); set => Set(value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public Bullet BulletChar => Get<Bullet>();
		public dynamic BulletsAlignment => Get<object>();
		public idListType BulletsAndNumberingListType => Get<idListType>();
		public string BulletsTextAfter => Get<string>();
		public dynamic BunriKinshi => Get<object>();
		public dynamic Capitalization => Get<object>();
		public dynamic CharacterDirection => Get<object>();
		public string Composer { get => Get<string>(); set => Set(value); }
		public double DesiredGlyphScaling => Get<double>();
		public dynamic DesiredLetterSpacing => Get<object>();
		public double DesiredWordSpacing => Get<double>();
		public dynamic DigitsType => Get<object>();
		public dynamic DropCapCharacters => Get<object>();
		public dynamic DropCapLines => Get<object>();
		public dynamic DropCapStyle => Get<object>();
		public dynamic DropcapDetail => Get<object>();
		public ParagraphStyle Duplicate() => Duplicated<ParagraphStyle>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FillTint => Get<object>();
		public dynamic FirstLineIndent => Get<object>();
		public string FontStyle { get => Get<string>(); set => Set(value); }
		public bool GridAlignFirstLineOnly => Get<bool>();
		public dynamic GridAlignment => Get<object>();
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public dynamic HyphenWeight => Get<object>();
		public bool HyphenateAcrossColumns => Get<bool>();
		public dynamic HyphenateAfterFirst => Get<object>();
		public dynamic HyphenateBeforeLast => Get<object>();
		public bool HyphenateCapitalizedWords => Get<bool>();
		public dynamic HyphenateLadderLimit => Get<object>();
		public bool HyphenateLastWord => Get<bool>();
		public dynamic HyphenateWordsLongerThan => Get<object>();
		public bool Hyphenation => Get<bool>();
		public dynamic HyphenationZone => Get<object>();
		public bool IgnoreEdgeAlignment => Get<bool>();
		public dynamic Imported => Get<object>();
		public dynamic Justification { get => Get<object>(); set => Set((object)value); }
		public idKashidas Kashidas => Get<idKashidas>();
		public bool KeepAllLinesTogether => Get<bool>();
		public dynamic KeepFirstLines => Get<object>();
		public dynamic KeepLastLines => Get<object>();
		public bool KeepLinesTogether => Get<bool>();
		public bool KeepRuleAboveInFrame => Get<bool>();
		public int KeepWithNext { get => Get<int>(); set => Set(value); }
		public dynamic KeepWithPrevious => Get<object>();
		public string KerningMethod => Get<string>();
		public dynamic KinsokuHangType => Get<object>();
		public dynamic KinsokuSet => Get<object>();
		public dynamic KinsokuType => Get<object>();
		public dynamic LastLineIndent => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public dynamic LeftIndent => Get<object>();
		public bool Ligatures => Get<bool>();
		public double MaximumGlyphScaling => Get<double>();
		public dynamic MaximumLetterSpacing => Get<object>();
		public double MaximumWordSpacing => Get<double>();
		public bool MergeConsecutiveParaBorders => Get<bool>();
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public dynamic MinimumLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public dynamic Mojikumi => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public NestedGrepStyles NestedGrepStyles => Get<NestedGrepStyles>();
		public dynamic NestedStyles => Get<object>();
		public ParagraphStyle NextStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public bool NoBreak => Get<bool>();
		public dynamic NumberingAlignment => Get<object>();
		public dynamic NumberingCharacterStyle => Get<object>();
		public bool NumberingContinue => Get<bool>();
		public string NumberingExpression => Get<string>();
		public dynamic NumberingFormat => Get<object>();
		public dynamic NumberingStartAt => Get<object>();
		public bool OTFContextualAlternate => Get<bool>();
		public bool OTFDiscretionaryLigature => Get<bool>();
		public dynamic OTFFigureStyle => Get<object>();
		public bool OTFFraction => Get<bool>();
		public bool OTFOrdinal => Get<bool>();
		public bool OTFSlashedZero => Get<bool>();
		public dynamic OTFStylisticSets => Get<object>();
		public bool OTFSwash => Get<bool>();
		public bool OTFTitling => Get<bool>();
		public dynamic ParagraphBorderBottomLeftCornerRadius => Get<object>();
		public dynamic ParagraphBorderBottomLineWeight => Get<object>();
		public dynamic ParagraphBorderBottomOffset => Get<object>();
		public dynamic ParagraphBorderBottomOrigin => Get<object>();
		public dynamic ParagraphBorderBottomRightCornerRadius => Get<object>();
		public dynamic ParagraphBorderColor => Get<object>();
		public bool ParagraphBorderDisplayIfSplits => Get<bool>();
		public dynamic ParagraphBorderGapColor => Get<object>();
		public dynamic ParagraphBorderLeftLineWeight => Get<object>();
		public dynamic ParagraphBorderLeftOffset => Get<object>();
		public bool ParagraphBorderOn => Get<bool>();
		public dynamic ParagraphBorderRightLineWeight => Get<object>();
		public dynamic ParagraphBorderRightOffset => Get<object>();
		public dynamic ParagraphBorderTopLeftCornerRadius => Get<object>();
		public dynamic ParagraphBorderTopLineWeight => Get<object>();
		public dynamic ParagraphBorderTopOffset => Get<object>();
		public dynamic ParagraphBorderTopOrigin => Get<object>();
		public dynamic ParagraphBorderTopRightCornerRadius => Get<object>();
		public dynamic ParagraphBorderWidth => Get<object>();
		public idParagraphDirectionOptions ParagraphDirection => Get<idParagraphDirectionOptions>();
		public dynamic ParagraphJustification => Get<object>();
		public idCornerOptions ParagraphShadingBottomLeftCornerOption => Get<idCornerOptions>();
		public dynamic ParagraphShadingBottomLeftCornerRadius => Get<object>();
		public dynamic ParagraphShadingBottomOffset => Get<object>();
		public dynamic ParagraphShadingBottomOrigin => Get<object>();
		public idCornerOptions ParagraphShadingBottomRightCornerOption => Get<idCornerOptions>();
		public dynamic ParagraphShadingBottomRightCornerRadius => Get<object>();
		public bool ParagraphShadingClipToFrame => Get<bool>();
		public dynamic ParagraphShadingColor => Get<object>();
		public dynamic ParagraphShadingLeftOffset => Get<object>();
		public bool ParagraphShadingOn => Get<bool>();
		public dynamic ParagraphShadingRightOffset => Get<object>();
		public dynamic ParagraphShadingTint => Get<object>();
		public idCornerOptions ParagraphShadingTopLeftCornerOption => Get<idCornerOptions>();
		public dynamic ParagraphShadingTopLeftCornerRadius => Get<object>();
		public dynamic ParagraphShadingTopOffset => Get<object>();
		public dynamic ParagraphShadingTopOrigin => Get<object>();
		public idCornerOptions ParagraphShadingTopRightCornerOption => Get<idCornerOptions>();
		public dynamic ParagraphShadingTopRightCornerRadius => Get<object>();
		public dynamic ParagraphShadingWidth => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position => Get<object>();
		public dynamic RightIndent => Get<object>();
		public dynamic RubyAlignment => Get<object>();
		public dynamic RubyFontStyle => Get<object>();
		public bool RubyOpenTypePro => Get<bool>();
		public dynamic RubyParentOverhangAmount => Get<object>();
		public dynamic RubyParentSpacing => Get<object>();
		public bool RuleAbove { get => Get<bool>(); set => Set(value); }
		public dynamic RuleAboveColor => Get<object>();
		public dynamic RuleAboveLeftIndent => Get<object>();
		public double RuleAboveLineWeight { get => Get<double>(); set => Set(value); }
		public dynamic RuleAboveOffset => Get<object>();
		public dynamic RuleAboveRightIndent => Get<object>();
		public dynamic RuleAboveTint => Get<object>();
		public dynamic RuleAboveType { get => Get<object>(); set => Set((object)value); }
		public idRuleWidth RuleAboveWidth { get => Get<idRuleWidth>(); set => Set(value); }
		public bool RuleBelow { get => Get<bool>(); set => Set(value); }
		public dynamic RuleBelowColor => Get<object>();
		public dynamic RuleBelowLeftIndent => Get<object>();
		public dynamic RuleBelowLineWeight => Get<object>();
		public dynamic RuleBelowOffset => Get<object>();
		public dynamic RuleBelowRightIndent => Get<object>();
		public dynamic RuleBelowTint => Get<object>();
		public dynamic RuleBelowType => Get<object>();
		public dynamic RuleBelowWidth => Get<object>();
		public dynamic SameParaStyleSpacing => Get<object>();
		public dynamic SingleWordJustification => Get<object>();
		public dynamic Skew => Get<object>();
		public int SpaceAfter { get => Get<int>(); set => Set(value); }
		public int SpaceBefore { get => Get<int>(); set => Set(value); }
		public dynamic SpanColumnType => Get<object>();
		public dynamic StartParagraph => Get<object>();
		public bool StrikeThru => Get<bool>();
		public dynamic StrokeColor => Get<object>();
		public dynamic StrokeWeight => Get<object>();
		public TabStops TabStops => Get<TabStops>();
		public double Tracking => Get<double>();
		public bool TreatIdeographicSpaceAsSpace => Get<bool>();
		public bool Underline => Get<bool>();
		public int VerticalScale { get => Get<int>(); set => Set(value); }
		public dynamic YOffsetDiacritic => Get<object>();
	}
}
