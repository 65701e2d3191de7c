// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GraphicLine : PageItem
	{
		public object AbsoluteRotationAngle => Get<object>();
		public object AppliedObjectStyle => Get<object>();
		public object FillColor => Get<object>();
		public object FillTint => Get<object>();
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Graphics Graphics => Get<Graphics>();
		public object ItemLayer => Get<object>();
		public string Name => Get<string>();
		public Page ParentPage => Get<Page>();
		public void SendToBack() => Record(nameof(SendToBack));
		public object StrokeWeight { get => Get<object>(); set => Set(value); }
		public object Visible => Get<object>();
	}
}
