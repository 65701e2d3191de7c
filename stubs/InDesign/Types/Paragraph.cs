// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Paragraph : TextRange
	{
		public bool AlignToBaseline { get => Get<bool>(); set => Set(value); }
		public dynamic AppliedCharacterStyle => Get<object>();
		public ParagraphStyle AppliedParagraphStyle { get => Get<ParagraphStyle>(); set => Set(value); }
		public double AutoLeading => Get<double>();
		public idListType BulletsAndNumberingListType => Get<idListType>();
		public double DesiredGlyphScaling { get => Get<double>(); set => Set(value); }
		public double DesiredWordSpacing { get => Get<double>(); set => Set(value); }
		public bool KeepAllLinesTogether => Get<bool>();
		public dynamic KeepFirstLines => Get<object>();
		public int KeepLastLines => Get<int>();
		public bool KeepLinesTogether { get => Get<bool>(); set => Set(value); }
		public dynamic KerningMethod => Get<object>();
		public dynamic LastLineIndent => Get<object>();
		public double Leading { get => Get<double>(); set => Set(value); }
		public int Length => Get<int>();
		public double MaximumGlyphScaling { get => Get<double>(); set => Set(value); }
		public double MaximumWordSpacing { get => Get<double>(); set => Set(value); }
		public double MinimumGlyphScaling { get => Get<double>(); set => Set(value); }
		public double MinimumWordSpacing { get => Get<double>(); set => Set(value); }
		public dynamic NoBreak => Get<object>();
		public dynamic ParagraphShadingColor => Get<object>();
		public dynamic ParagraphShadingTint => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position => Get<object>();
		public dynamic RuleAbove => Get<object>();
		public dynamic RuleBelow => Get<object>();
		public idStartParagraph StartParagraph => Get<idStartParagraph>();
		public double Tracking { get => Get<double>(); set => Set(value); }
	}
}
