// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFPlacePreference : ModelObject
	{
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public idPDFCrop PDFCrop { get => Get<idPDFCrop>(); set => Set(value); }
		public object PageNumber { get => Get<object>(); set => Set(value); }
		public object TransparentBackground { get => Get<object>(); set => Set(value); }
	}
}
