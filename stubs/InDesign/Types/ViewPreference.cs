// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ViewPreference : ModelObject
	{
		public object CursorKeyIncrement => Get<object>();
		public object GuideSnaptoZone => Get<object>();
		public object HorizontalCustomPoints => Get<object>();
		public idMeasurementUnits HorizontalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public object PointsPerInch => Get<object>();
		public object PrintDialogMeasurementUnits => Get<object>();
		public object RulerOrigin { get => Get<object>(); set => Set(value); }
		public object ShowFrameEdges => Get<object>();
		public object ShowNotes => Get<object>();
		public object ShowRulers => Get<object>();
		public idMeasurementUnits StrokeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TextSizeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TypographicMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public object VerticalCustomPoints => Get<object>();
		public idMeasurementUnits VerticalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
	}
}
