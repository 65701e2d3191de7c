// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class JPEGExportPreference : ModelObject
	{
		public object AntiAlias => Get<object>();
		public object EmbedColorProfile => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object ExportResolution => Get<object>();
		public object ExportingSpread => Get<object>();
		public object JPEGExportRange => Get<object>();
		public object JPEGQuality => Get<object>();
		public object JPEGRenderingStyle => Get<object>();
		public object JpegColorSpace => Get<object>();
		public object PageString => Get<object>();
		public object SimulateOverprint => Get<object>();
		public object UseDocumentBleeds => Get<object>();
	}
}
