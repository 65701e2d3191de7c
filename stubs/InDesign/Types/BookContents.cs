// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BookContents : ObjectCollection<BookContent>
	{
		public BookContent Add(string arg1, int arg2 = default) => AddNew(new BookContent());
	}
}
