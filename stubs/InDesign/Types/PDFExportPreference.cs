// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFExportPreference : ModelObject
	{
		public dynamic AcrobatCompatibility => Get<object>();
		public dynamic AppliedFlattenerPreset => Get<object>();
		public dynamic BleedBottom => Get<object>();
		public dynamic BleedInside => Get<object>();
		public dynamic BleedMarks => Get<object>();
		public dynamic BleedOutside => Get<object>();
		public dynamic BleedTop => Get<object>();
		public dynamic ColorBars => Get<object>();
		public dynamic ColorBitmapCompression => Get<object>();
		public dynamic ColorBitmapQuality => Get<object>();
		public dynamic ColorBitmapSampling => Get<object>();
		public dynamic ColorBitmapSamplingDPI => Get<object>();
		public dynamic ColorTileSize => Get<object>();
		public dynamic CompressionType => Get<object>();
		public dynamic CropImagesToFrames => Get<object>();
		public dynamic CropMarks => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic ExportGuidesAndGrids => Get<object>();
		public dynamic ExportLayers => Get<object>();
		public dynamic ExportWhichLayers => Get<object>();
		public dynamic OptimizePDF => Get<object>();
		public dynamic PDFColorSpace => Get<object>();
		public dynamic PageMarksOffset => Get<object>();
		public dynamic PageRange => Get<object>();
		public dynamic StandardsCompliance => Get<object>();
		public dynamic SubsetFontsBelow => Get<object>();
		public dynamic UseDocumentBleedWithPDF => Get<object>();
		public dynamic UseSecurity => Get<object>();
		public dynamic ViewPDF => Get<object>();
	}
}
