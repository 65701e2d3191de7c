// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rectangle : PageItem
	{
		public dynamic AbsoluteRotationAngle => Get<object>();
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public dynamic AppliedObjectStyle => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FillTint => Get<object>();
		public void FlipItem(idFlip arg1) => Record(nameof(FlipItem));
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public dynamic ItemLayer => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Page ParentPage => Get<Page>();
		public object Place(string arg1, bool arg2) => Call<object>(nameof(Place));
		public dynamic Visible => Get<object>();
	}
}
