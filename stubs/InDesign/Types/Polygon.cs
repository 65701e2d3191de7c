// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Polygon : PageItem
	{
		public object AbsoluteRotationAngle => Get<object>();
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public object GeometricBounds => Get<object>();
		public object ItemLayer => Get<object>();
		public string Name => Get<string>();
		public Page ParentPage => Get<Page>();
		public Polygons Polygons => Get<Polygons>();
		public object Visible => Get<object>();
	}
}
