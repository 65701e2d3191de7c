// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ViewPreference : ModelObject
	{
		public dynamic CursorKeyIncrement => Get<object>();
		public dynamic GuideSnaptoZone => Get<object>();
		public dynamic HorizontalCustomPoints => Get<object>();
		public idMeasurementUnits HorizontalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public dynamic PointsPerInch => Get<object>();
		public dynamic PrintDialogMeasurementUnits => Get<object>();
		public dynamic RulerOrigin { get => Get<object>(); set => Set((object)value); }
		public dynamic ShowFrameEdges => Get<object>();
		public dynamic ShowNotes => Get<object>();
		public dynamic ShowRulers => Get<object>();
		public idMeasurementUnits StrokeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TextSizeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TypographicMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public dynamic VerticalCustomPoints => Get<object>();
		public idMeasurementUnits VerticalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
	}
}
