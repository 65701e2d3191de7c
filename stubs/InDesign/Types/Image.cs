// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Image : Graphic
	{
		public dynamic Profile { get => Get<object>(); set => Set((object)value); }
		public dynamic Space { get => Get<object>(); set => Set((object)value); }
	}
}
