// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrame : PageItem
	{
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public Objects AllPageItems => Get<Objects>();
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public dynamic BaselineFrameGridOptions => Get<object>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public dynamic GridData => Get<object>();
		public Layer ItemLayer => Get<Layer>();
		public void Move(object arg1, object arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public object Override(Page arg1) => Call<object>(nameof(Override));
		public void SendToBack(object arg1) => Record(nameof(SendToBack));
		public idStrokeAlignment StrokeAlignment => Get<idStrokeAlignment>();
		public Color StrokeColor => Get<Color>();
		public dynamic StrokeWeight { get => Get<object>(); set => Set((object)value); }
		public bool Visible { get => Get<bool>(); set => Set(value); }
	}
}
