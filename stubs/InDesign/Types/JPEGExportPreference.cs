// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class JPEGExportPreference : ModelObject
	{
		public dynamic AntiAlias { get => Get<object>(); set => Set((object)value); }
		public dynamic EmbedColorProfile { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic ExportResolution { get => Get<object>(); set => Set((object)value); }
		public dynamic ExportingSpread { get => Get<object>(); set => Set((object)value); }
		public dynamic JPEGExportRange { get => Get<object>(); set => Set((object)value); }
		public dynamic JPEGQuality { get => Get<object>(); set => Set((object)value); }
		public dynamic JPEGRenderingStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic JpegColorSpace { get => Get<object>(); set => Set((object)value); }
		public dynamic PageString { get => Get<object>(); set => Set((object)value); }
		public dynamic SimulateOverprint { get => Get<object>(); set => Set((object)value); }
		public dynamic UseDocumentBleeds { get => Get<object>(); set => Set((object)value); }
	}
}
