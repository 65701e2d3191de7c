// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TableStyle : ModelObject
	{
		public dynamic BasedOn { get => Get<object>(); set => Set((object)value); }
		public dynamic ColumnFillsPriority { get => Get<object>(); set => Set((object)value); }
		public dynamic FooterRegionSameAsBodyRegion { get => Get<object>(); set => Set((object)value); }
		public dynamic HeaderRegionSameAsBodyRegion { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic SpaceAfter { get => Get<object>(); set => Set((object)value); }
		public dynamic SpaceBefore { get => Get<object>(); set => Set((object)value); }
		public dynamic TextBottomInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextLeftInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextRightInset { get => Get<object>(); set => Set((object)value); }
		public dynamic TextTopInset { get => Get<object>(); set => Set((object)value); }
	}
}
