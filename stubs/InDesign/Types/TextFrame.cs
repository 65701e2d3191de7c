// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrame : PageItem
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public object AllPageItems => Get<object>();
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public object BaselineFrameGridOptions => Get<object>();
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public object GridData => Get<object>();
		public Layer ItemLayer => Get<Layer>();
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Override(Page arg1) => Call<object>(nameof(Override));
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public idStrokeAlignment StrokeAlignment => Get<idStrokeAlignment>();
		public Color StrokeColor => Get<Color>();
		public object StrokeWeight { get => Get<object>(); set => Set(value); }
		public bool Visible { get => Get<bool>(); set => Set(value); }
	}
}
