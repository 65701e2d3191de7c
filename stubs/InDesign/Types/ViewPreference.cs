// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ViewPreference : ModelObject
	{
		public dynamic CursorKeyIncrement { get => Get<object>(); set => Set((object)value); }
		public dynamic GuideSnaptoZone { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalCustomPoints { get => Get<object>(); set => Set((object)value); }
		public idMeasurementUnits HorizontalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public dynamic PointsPerInch { get => Get<object>(); set => Set((object)value); }
		public dynamic PrintDialogMeasurementUnits { get => Get<object>(); set => Set((object)value); }
		public dynamic RulerOrigin { get => Get<object>(); set => Set((object)value); }
		public dynamic ShowFrameEdges { get => Get<object>(); set => Set((object)value); }
		public dynamic ShowNotes { get => Get<object>(); set => Set((object)value); }
		public dynamic ShowRulers { get => Get<object>(); set => Set((object)value); }
		public idMeasurementUnits StrokeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TextSizeMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public idMeasurementUnits TypographicMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
		public dynamic VerticalCustomPoints { get => Get<object>(); set => Set((object)value); }
		public idMeasurementUnits VerticalMeasurementUnits { get => Get<idMeasurementUnits>(); set => Set(value); }
	}
}
