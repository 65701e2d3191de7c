// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridDataInformation : ModelObject
	{
		public object AppliedFont => Get<object>();
		public object CharacterAki => Get<object>();
		public object CharacterAlignment => Get<object>();
		public object CharacterCountLocation => Get<object>();
		public object CharacterCountSize => Get<object>();
		public object FontStyle => Get<object>();
		public object GridAlignment => Get<object>();
		public object GridView => Get<object>();
		public object HorizontalScale => Get<object>();
		public object LineAki => Get<object>();
		public object LineAlignment => Get<object>();
		public object PointSize => Get<object>();
		public object VerticalScale => Get<object>();
	}
}
