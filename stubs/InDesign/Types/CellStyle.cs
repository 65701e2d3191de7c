// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CellStyle : ModelObject
	{
		public object AppliedParagraphStyle => Get<object>();
		public object BasedOn => Get<object>();
		public object BottomInset => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public object FirstBaselineOffset => Get<object>();
		public object LeftInset => Get<object>();
		public object MinimumFirstBaselineOffset => Get<object>();
		public string Name => Get<string>();
		public object OverprintFill => Get<object>();
		public object ParagraphSpacingLimit => Get<object>();
		public object RightInset => Get<object>();
		public object RotationAngle => Get<object>();
		public object TextBottomInset => Get<object>();
		public object TextLeftInset => Get<object>();
		public object TextRightInset => Get<object>();
		public object TextTopInset => Get<object>();
		public object VerticalJustification => Get<object>();
	}
}
