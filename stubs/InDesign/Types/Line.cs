// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Line : TextRange
	{
		public object AlignToBaseline => Get<object>();
		public object AppliedCharacterStyle => Get<object>();
		public object AppliedParagraphStyle => Get<object>();
		public double AutoLeading => Get<double>();
		public object DesiredGlyphScaling => Get<object>();
		public object DesiredWordSpacing => Get<object>();
		public object Leading => Get<object>();
		public int Length => Get<int>();
		public object MaximumGlyphScaling => Get<object>();
		public object MaximumWordSpacing => Get<object>();
		public object MinimumGlyphScaling => Get<object>();
		public object MinimumWordSpacing => Get<object>();
		public object NoBreak => Get<object>();
		public object PointSize => Get<object>();
		public object Position => Get<object>();
		public object Tracking => Get<object>();
	}
}
