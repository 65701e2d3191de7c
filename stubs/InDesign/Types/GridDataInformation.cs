// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridDataInformation : ModelObject
	{
		public dynamic AppliedFont => Get<object>();
		public dynamic CharacterAki => Get<object>();
		public dynamic CharacterAlignment => Get<object>();
		public dynamic CharacterCountLocation => Get<object>();
		public dynamic CharacterCountSize => Get<object>();
		public dynamic FontStyle => Get<object>();
		public dynamic GridAlignment => Get<object>();
		public dynamic GridView => Get<object>();
		public dynamic HorizontalScale => Get<object>();
		public dynamic LineAki => Get<object>();
		public dynamic LineAlignment => Get<object>();
		public dynamic PointSize => Get<object>();
		public dynamic VerticalScale => Get<object>();
	}
}
