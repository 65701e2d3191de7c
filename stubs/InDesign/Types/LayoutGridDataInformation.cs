// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutGridDataInformation : ModelObject
	{
		public dynamic AppliedFont => Get<object>();
		public dynamic CharacterAki => Get<object>();
		public dynamic FontStyle => Get<object>();
		public dynamic HorizontalScale => Get<object>();
		public dynamic LineAki => Get<object>();
		public dynamic PointSize => Get<object>();
		public dynamic VerticalScale => Get<object>();
	}
}
