// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ViewPreference : ModelObject
	{
		public object CursorKeyIncrement { get => Get<object>(); set => Set(value); }
		public object GuideSnaptoZone { get => Get<object>(); set => Set(value); }
		public object HorizontalCustomPoints { get => Get<object>(); set => Set(value); }
		public idMeasurementUnits HorizontalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public object PointsPerInch { get => Get<object>(); set => Set(value); }
		public object PrintDialogMeasurementUnits { get => Get<object>(); set => Set(value); }
		public object RulerOrigin { get => Get<object>(); set => Set(value); }
		public object ShowFrameEdges { get => Get<object>(); set => Set(value); }
		public object ShowNotes { get => Get<object>(); set => Set(value); }
		public object ShowRulers { get => Get<object>(); set => Set(value); }
		public idMeasurementUnits StrokeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TextSizeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TypographicMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public object VerticalCustomPoints { get => Get<object>(); set => Set(value); }
		public idMeasurementUnits VerticalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
	}
}
