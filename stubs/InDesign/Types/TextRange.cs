// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	public abstract partial class TextRange
	{
		public dynamic AlignToBaseline { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedCharacterStyle { get => Get<object>(); set => Set((object)value); }
		public object AppliedConditions { get => Get<object>(); set => Set(value); }
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedNestedStyles { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedParagraphStyle { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// When no ascent is stored, this stub works it out from the stored point size, or 12 when
		/// there is none, so 12 gives 9 and 20 gives 15; InDesign instead reads ascent from the
		/// font's own metrics and treats it as read-only.
		/// </summary>
		public dynamic Ascent { get => Get<object>() ?? System.Convert.ToDouble(Get<object>(nameof(PointSize)) ?? 12.0) * 3 / 4; set => Set((object)value); } // the plain font's: three quarters of its size
		public dynamic AutoLeading { get => Get<object>(); set => Set((object)value); }
		public dynamic BaselineShift { get => Get<object>(); set => Set((object)value); }
		public dynamic Capitalization { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterDirection { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterRotation { get => Get<object>(); set => Set((object)value); }
		public dynamic Composer { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// With nothing stored, the descent is likewise the stored point size or 12 divided by
		/// four, so 12 gives 3; in InDesign it comes from the font's metrics and cannot be set.
		/// </summary>
		public dynamic Descent { get => Get<object>() ?? System.Convert.ToDouble(Get<object>(nameof(PointSize)) ?? 12.0) / 4; set => Set((object)value); } // the plain font's: a quarter of its size
		public double DesiredGlyphScaling { get => Get<double>(); set => Set(value); }
		public dynamic DesiredLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public double DesiredWordSpacing { get => Get<double>(); set => Set(value); }
		public dynamic DropCapCharacters { get => Get<object>(); set => Set((object)value); }
		public dynamic DropCapLines { get => Get<object>(); set => Set((object)value); }
		public dynamic DropCapStyle { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FirstLineIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic FontStyle { get => Get<object>(); set => Set((object)value); }
		public Groups Groups => Get<Groups>();
		public HiddenTexts HiddenTexts => Get<HiddenTexts>();
		public dynamic HorizontalScale { get => Get<object>(); set => Set((object)value); }
		public dynamic Hyphenation { get => Get<object>(); set => Set((object)value); }
		public dynamic IgnoreEdgeAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic Justification { get => Get<object>(); set => Set((object)value); }
		public dynamic KeepFirstLines { get => Get<object>(); set => Set((object)value); }
		public int KeepWithNext { get => Get<int>(); set => Set(value); }
		public dynamic KeepWithPrevious { get => Get<object>(); set => Set((object)value); }
		public dynamic KerningMethod { get => Get<object>(); set => Set((object)value); }
		public dynamic LastLineIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic Leading { get => Get<object>(); set => Set((object)value); }
		public dynamic LeftIndent { get => Get<object>(); set => Set((object)value); }
		public double MaximumGlyphScaling { get => Get<double>(); set => Set(value); }
		public dynamic MaximumLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public double MaximumWordSpacing { get => Get<double>(); set => Set(value); }
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public dynamic MinimumLetterSpacing { get => Get<object>(); set => Set((object)value); }
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public dynamic NoBreak { get => Get<object>(); set => Set((object)value); }
		public PageItems PageItems => Get<PageItems>();
		public dynamic ParagraphShadingColor { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphShadingTint { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphDirection { get => Get<object>(); set => Set((object)value); }
		public dynamic PointSize { get => Get<object>(); set => Set((object)value); }
		public dynamic Position { get => Get<object>(); set => Set((object)value); }
		public dynamic RightIndent { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleAbove { get => Get<object>(); set => Set((object)value); }
		public dynamic RuleBelow { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceAfter { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceBefore { get => Get<object>(); set => Set((object)value); }
		public Tables Tables => Get<Tables>();
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic Tracking { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalScale { get => Get<object>(); set => Set((object)value); }
	}
}
