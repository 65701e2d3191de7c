// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFExportPreference : ModelObject
	{
		public object AcrobatCompatibility { get => Get<object>(); set => Set(value); }
		public object AppliedFlattenerPreset { get => Get<object>(); set => Set(value); }
		public object BleedBottom { get => Get<object>(); set => Set(value); }
		public object BleedInside { get => Get<object>(); set => Set(value); }
		public object BleedMarks { get => Get<object>(); set => Set(value); }
		public object BleedOutside { get => Get<object>(); set => Set(value); }
		public object BleedTop { get => Get<object>(); set => Set(value); }
		public object ColorBars { get => Get<object>(); set => Set(value); }
		public object ColorBitmapCompression { get => Get<object>(); set => Set(value); }
		public object ColorBitmapQuality { get => Get<object>(); set => Set(value); }
		public object ColorBitmapSampling { get => Get<object>(); set => Set(value); }
		public object ColorBitmapSamplingDPI { get => Get<object>(); set => Set(value); }
		public object ColorTileSize { get => Get<object>(); set => Set(value); }
		public object CompressionType { get => Get<object>(); set => Set(value); }
		public object CropImagesToFrames { get => Get<object>(); set => Set(value); }
		public object CropMarks { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object ExportGuidesAndGrids { get => Get<object>(); set => Set(value); }
		public object ExportLayers { get => Get<object>(); set => Set(value); }
		public object ExportWhichLayers { get => Get<object>(); set => Set(value); }
		public object OptimizePDF { get => Get<object>(); set => Set(value); }
		public object PDFColorSpace { get => Get<object>(); set => Set(value); }
		public object PageMarksOffset { get => Get<object>(); set => Set(value); }
		public object PageRange { get => Get<object>(); set => Set(value); }
		public object StandardsCompliance { get => Get<object>(); set => Set(value); }
		public object SubsetFontsBelow { get => Get<object>(); set => Set(value); }
		public object UseDocumentBleedWithPDF { get => Get<object>(); set => Set(value); }
		public object UseSecurity { get => Get<object>(); set => Set(value); }
		public object ViewPDF { get => Get<object>(); set => Set(value); }
	}
}
