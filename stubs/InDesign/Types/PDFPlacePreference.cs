// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PDFPlacePreference : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public idPDFCrop PDFCrop { get => Get<idPDFCrop>(); set => Set(value); }
		public dynamic PageNumber { get => Get<object>(); set => Set((object)value); }
		public dynamic TransparentBackground { get => Get<object>(); set => Set((object)value); }
	}
}
