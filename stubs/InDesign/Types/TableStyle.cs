// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TableStyle : ModelObject
	{
		public object BasedOn { get => Get<object>(); set => Set(value); }
		public object ColumnFillsPriority { get => Get<object>(); set => Set(value); }
		public object FooterRegionSameAsBodyRegion { get => Get<object>(); set => Set(value); }
		public object HeaderRegionSameAsBodyRegion { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object SpaceAfter { get => Get<object>(); set => Set(value); }
		public object SpaceBefore { get => Get<object>(); set => Set(value); }
		public object TextBottomInset { get => Get<object>(); set => Set(value); }
		public object TextLeftInset { get => Get<object>(); set => Set(value); }
		public object TextRightInset { get => Get<object>(); set => Set(value); }
		public object TextTopInset { get => Get<object>(); set => Set(value); }
	}
}
