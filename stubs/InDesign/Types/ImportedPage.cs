// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ImportedPage : Graphic
	{
		public dynamic ImportedPageCrop { get => Get<object>(); set => Set((object)value); }
		public dynamic PageNumber { get => Get<object>(); set => Set((object)value); }
	}
}
