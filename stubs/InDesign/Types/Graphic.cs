// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Graphic : PageItem
	{
		public object AbsoluteRotationAngle => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public object GeometricBounds => Get<object>();
		public object ImageTypeName => Get<object>();
		public object ItemLayer => Get<object>();
		public object ItemLink => Get<object>();
		public string Name => Get<string>();
		public Page ParentPage => Get<Page>();
		public object Visible => Get<object>();
	}
}
