// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GraphicLine : PageItem
	{
		public dynamic AbsoluteRotationAngle => Get<object>();
		public dynamic AppliedObjectStyle => Get<object>();
		public dynamic FillColor => Get<object>();
		public dynamic FillTint => Get<object>();
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Graphics Graphics => Get<Graphics>();
		public dynamic ItemLayer => Get<object>();
		public string Name => Get<string>();
		public Page ParentPage => Get<Page>();
		public void SendToBack() => Record(nameof(SendToBack));
		public dynamic StrokeWeight { get => Get<object>(); set => Set((object)value); }
		public dynamic Visible => Get<object>();
	}
}
