// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class JPEGExportPreference : ModelObject
	{
		public dynamic AntiAlias => Get<object>();
		public dynamic EmbedColorProfile => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic ExportResolution => Get<object>();
		public dynamic ExportingSpread => Get<object>();
		public dynamic JPEGExportRange => Get<object>();
		public dynamic JPEGQuality => Get<object>();
		public dynamic JPEGRenderingStyle => Get<object>();
		public dynamic JpegColorSpace => Get<object>();
		public dynamic PageString => Get<object>();
		public dynamic SimulateOverprint => Get<object>();
		public dynamic UseDocumentBleeds => Get<object>();
	}
}
