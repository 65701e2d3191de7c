// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CellStyle : ModelObject
	{
		/// <summary>
		/// Holds a cell style's settings, each read and written through inherited Get and Set.
		/// </summary>
		public dynamic AppliedParagraphStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic BasedOn { get => Get<object>(); set => Set((object)value); }
		public dynamic BottomInset { get => Get<object>(); set => Set((object)value); }
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FillTint { get => Get<object>(); set => Set((object)value); }
		public dynamic FirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic LeftInset { get => Get<object>(); set => Set((object)value); }
		public dynamic MinimumFirstBaselineOffset { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic OverprintFill { get => Get<object>(); set => Set((object)value); }
		public dynamic ParagraphSpacingLimit { get => Get<object>(); set => Set((object)value); }
		public dynamic RightInset { get => Get<object>(); set => Set((object)value); }
		public dynamic RotationAngle { get => Get<object>(); set => Set((object)value); }
		public dynamic TextBottomInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextLeftInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextRightInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextTopInset { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalJustification { get => Get<object>(); set => Set((object)value); }
	}
}
