// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFExportPreference : ModelObject
	{
		public object AcrobatCompatibility => Get<object>();
		public object AppliedFlattenerPreset => Get<object>();
		public object BleedBottom => Get<object>();
		public object BleedInside => Get<object>();
		public object BleedMarks => Get<object>();
		public object BleedOutside => Get<object>();
		public object BleedTop => Get<object>();
		public object ColorBars => Get<object>();
		public object ColorBitmapCompression => Get<object>();
		public object ColorBitmapQuality => Get<object>();
		public object ColorBitmapSampling => Get<object>();
		public object ColorBitmapSamplingDPI => Get<object>();
		public object ColorTileSize => Get<object>();
		public object CompressionType => Get<object>();
		public object CropImagesToFrames => Get<object>();
		public object CropMarks => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object ExportGuidesAndGrids => Get<object>();
		public object ExportLayers => Get<object>();
		public object ExportWhichLayers => Get<object>();
		public object OptimizePDF => Get<object>();
		public object PDFColorSpace => Get<object>();
		public object PageMarksOffset => Get<object>();
		public object PageRange => Get<object>();
		public object StandardsCompliance => Get<object>();
		public object SubsetFontsBelow => Get<object>();
		public object UseDocumentBleedWithPDF => Get<object>();
		public object UseSecurity => Get<object>();
		public object ViewPDF => Get<object>();
	}
}
