// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rectangle : PageItem
	{
		public object AbsoluteRotationAngle => Get<object>();
		public Graphics AllGraphics => Get<Graphics>();
		public object AllPageItems => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public void FlipItem(idFlip arg1) => Record(nameof(FlipItem));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public object ItemLayer => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Page ParentPage => Get<Page>();
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public object Visible => Get<object>();
	}
}
