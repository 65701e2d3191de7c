// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFExportPreference : ModelObject
	{
		public dynamic AcrobatCompatibility { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedFlattenerPreset { get => Get<object>(); set => Set((object)value); }
		public dynamic BleedBottom { get => Get<object>(); set => Set((object)value); }
		public dynamic BleedInside { get => Get<object>(); set => Set((object)value); }
		public dynamic BleedMarks { get => Get<object>(); set => Set((object)value); }
		public dynamic BleedOutside { get => Get<object>(); set => Set((object)value); }
		public dynamic BleedTop { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorBars { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorBitmapCompression { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorBitmapQuality { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorBitmapSampling { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorBitmapSamplingDPI { get => Get<object>(); set => Set((object)value); }
		public dynamic ColorTileSize { get => Get<object>(); set => Set((object)value); }
		public dynamic CompressionType { get => Get<object>(); set => Set((object)value); }
		public dynamic CropImagesToFrames { get => Get<object>(); set => Set((object)value); }
		public dynamic CropMarks { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic ExportGuidesAndGrids { get => Get<object>(); set => Set((object)value); }
		public dynamic ExportLayers { get => Get<object>(); set => Set((object)value); }
		public dynamic ExportWhichLayers { get => Get<object>(); set => Set((object)value); }
		public dynamic OptimizePDF { get => Get<object>(); set => Set((object)value); }
		public dynamic PDFColorSpace { get => Get<object>(); set => Set((object)value); }
		public dynamic PageMarksOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic PageRange { get => Get<object>(); set => Set((object)value); }
		public dynamic StandardsCompliance { get => Get<object>(); set => Set((object)value); }
		public dynamic SubsetFontsBelow { get => Get<object>(); set => Set((object)value); }
		public dynamic UseDocumentBleedWithPDF { get => Get<object>(); set => Set((object)value); }
		public dynamic UseSecurity { get => Get<object>(); set => Set((object)value); }
		public dynamic ViewPDF { get => Get<object>(); set => Set((object)value); }
	}
}
