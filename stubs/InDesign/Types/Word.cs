// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Word : TextRange
	{
		public dynamic AlignToBaseline => Get<object>();
		public dynamic AppliedCharacterStyle => Get<object>();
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
		public dynamic NoBreak => Get<object>();
		public dynamic PointSize => Get<object>();
		public dynamic Position => Get<object>();
		public dynamic Tracking => Get<object>();
	}
}
