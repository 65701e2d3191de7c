// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CellStyle : ModelObject
	{
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object BasedOn { get => Get<object>(); set => Set(value); }
		public object BottomInset { get => Get<object>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public object FillTint { get => Get<object>(); set => Set(value); }
		public object FirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object LeftInset { get => Get<object>(); set => Set(value); }
		public object MinimumFirstBaselineOffset { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object OverprintFill { get => Get<object>(); set => Set(value); }
		public object ParagraphSpacingLimit { get => Get<object>(); set => Set(value); }
		public object RightInset { get => Get<object>(); set => Set(value); }
		public object RotationAngle { get => Get<object>(); set => Set(value); }
		public object TextBottomInset { get => Get<object>(); set => Set(value); }
		public object TextLeftInset { get => Get<object>(); set => Set(value); }
		public object TextRightInset { get => Get<object>(); set => Set(value); }
		public object TextTopInset { get => Get<object>(); set => Set(value); }
		public object VerticalJustification { get => Get<object>(); set => Set(value); }
	}
}
