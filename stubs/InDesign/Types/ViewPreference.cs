// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ViewPreference : ModelObject
	{
		public object CursorKeyIncrement { get => Get<object>(); set => Set(value); }
		public object GuideSnaptoZone { get => Get<object>(); set => Set(value); }
		public object HorizontalCustomPoints { get => Get<object>(); set => Set(value); }
		public object HorizontalMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object PointsPerInch { get => Get<object>(); set => Set(value); }
		public object PrintDialogMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object RulerOrigin { get => Get<object>(); set => Set(value); }
		public object ShowFrameEdges { get => Get<object>(); set => Set(value); }
		public object ShowNotes { get => Get<object>(); set => Set(value); }
		public object ShowRulers { get => Get<object>(); set => Set(value); }
		public object StrokeMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object TextSizeMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object TypographicMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object VerticalCustomPoints { get => Get<object>(); set => Set(value); }
		public object VerticalMeasurementUnits { get => Get<object>(); set => Set(value); }
	}
}
