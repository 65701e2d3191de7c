// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TableStyle : ModelObject
	{
		public dynamic BasedOn => Get<object>();
		public dynamic ColumnFillsPriority => Get<object>();
		public dynamic FooterRegionSameAsBodyRegion => Get<object>();
		public dynamic HeaderRegionSameAsBodyRegion => Get<object>();
		public string Name => Get<string>();
		public dynamic SpaceAfter => Get<object>();
		public dynamic SpaceBefore => Get<object>();
		public dynamic TextBottomInset => Get<object>();
		public dynamic TextLeftInset => Get<object>();
		public dynamic TextRightInset => Get<object>();
		public dynamic TextTopInset => Get<object>();
	}
}
