// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TableStyle : ModelObject
	{
		public object BasedOn => Get<object>();
		public object ColumnFillsPriority => Get<object>();
		public object FooterRegionSameAsBodyRegion => Get<object>();
		public object HeaderRegionSameAsBodyRegion => Get<object>();
		public string Name => Get<string>();
		public object SpaceAfter => Get<object>();
		public object SpaceBefore => Get<object>();
		public object TextBottomInset => Get<object>();
		public object TextLeftInset => Get<object>();
		public object TextRightInset => Get<object>();
		public object TextTopInset => Get<object>();
	}
}
