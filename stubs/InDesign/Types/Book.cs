// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Book : ModelObject
	{
		public BookContents BookContents => Get<BookContents>();
		public dynamic StyleSourceDocument { get => Get<object>(); set => Set((object)value); }
	}
}
