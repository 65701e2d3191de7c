// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CellStyle : ModelObject
	{
		public dynamic AppliedParagraphStyle => Get<object>();
		public dynamic BasedOn => Get<object>();
		public dynamic BottomInset => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FillTint => Get<object>();
		public dynamic FirstBaselineOffset => Get<object>();
		public dynamic LeftInset => Get<object>();
		public dynamic MinimumFirstBaselineOffset => Get<object>();
		public string Name => Get<string>();
		public dynamic OverprintFill => Get<object>();
		public dynamic ParagraphSpacingLimit => Get<object>();
		public dynamic RightInset => Get<object>();
		public dynamic RotationAngle => Get<object>();
		public dynamic TextBottomInset => Get<object>();
		public dynamic TextLeftInset => Get<object>();
		public dynamic TextRightInset => Get<object>();
		public dynamic TextTopInset => Get<object>();
		public dynamic VerticalJustification => Get<object>();
	}
}
