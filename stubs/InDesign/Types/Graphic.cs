// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Graphic : PageItem
	{
		public dynamic AbsoluteRotationAngle => Get<object>();
		public dynamic AppliedObjectStyle => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FillTint => Get<object>();
		public dynamic GeometricBounds => Get<object>();
		public dynamic ImageTypeName => Get<object>();
		public dynamic ItemLayer => Get<object>();
		public dynamic ItemLink => Get<object>();
		public string Name => Get<string>();
		public Page ParentPage => Get<Page>();
		public dynamic Visible => Get<object>();
	}
}
