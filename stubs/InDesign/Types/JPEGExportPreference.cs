// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class JPEGExportPreference : ModelObject
	{
		public object AntiAlias { get => Get<object>(); set => Set(value); }
		public object EmbedColorProfile { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object ExportResolution { get => Get<object>(); set => Set(value); }
		public object ExportingSpread { get => Get<object>(); set => Set(value); }
		public object JPEGExportRange { get => Get<object>(); set => Set(value); }
		public object JPEGQuality { get => Get<object>(); set => Set(value); }
		public object JPEGRenderingStyle { get => Get<object>(); set => Set(value); }
		public object JpegColorSpace { get => Get<object>(); set => Set(value); }
		public object PageString { get => Get<object>(); set => Set(value); }
		public object SimulateOverprint { get => Get<object>(); set => Set(value); }
		public object UseDocumentBleeds { get => Get<object>(); set => Set(value); }
	}
}
