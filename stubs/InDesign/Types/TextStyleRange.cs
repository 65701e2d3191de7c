// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextStyleRange : TextRange
	{
		public dynamic AlignToBaseline => Get<object>();
		public CharacterStyle AppliedCharacterStyle { get => Get<CharacterStyle>(); set => Set(value); }
		public dynamic AppliedParagraphStyle => Get<object>();
		public dynamic AutoLeading => Get<object>();
		public dynamic DesiredGlyphScaling => Get<object>();
		public dynamic DesiredWordSpacing => Get<object>();
		public dynamic Leading => Get<object>();
		public int Length => Get<int>();
		public dynamic MaximumGlyphScaling => Get<object>();
		public dynamic MaximumWordSpacing => Get<object>();
		public dynamic MinimumGlyphScaling => Get<object>();
		public dynamic MinimumWordSpacing => Get<object>();
		public bool NoBreak { get => Get<bool>(); set => Set(value); }
		public dynamic PointSize => Get<object>();
		public idPosition Position => Get<idPosition>();
		public double Tracking { get => Get<double>(); set => Set(value); }
	}
}
