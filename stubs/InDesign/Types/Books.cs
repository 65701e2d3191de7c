// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Books : ObjectCollection<Book>
	{
		public Book Add(string arg1) => AddNew(new Book());
	}
}
