// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Group : PageItem
	{
		public dynamic AbsoluteRotationAngle => Get<object>();
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public ObjectStyle AppliedObjectStyle => Get<ObjectStyle>();
		public dynamic ArticleChildren => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FillTint => Get<object>();
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public dynamic ItemLayer => Get<object>();
		public object Move(double[] arg1, object arg2 = null) => Call<object>(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public Page ParentPage => Get<Page>();
		public void SetFrameBottomToClosestBaselineGrid(Page arg1, bool arg2, bool arg3, bool arg4, object arg5) => Record(nameof(SetFrameBottomToClosestBaselineGrid));
		public bool Visible { get => Get<bool>(); set => Set(value); }
	}
}
