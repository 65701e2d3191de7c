// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BookContents : ObjectCollection<BookContent>
	{
		public new BookContent this[object index] => (BookContent)base[index];
		public new BookContent ItemByName(string name) => (BookContent)base.ItemByName(name);
		public new BookContent FirstItem() => (BookContent)base.FirstItem();
		public new BookContent LastItem() => (BookContent)base.LastItem();
		public new BookContent AnyItem() => (BookContent)base.AnyItem();
		public new BookContent NextItem(object obj) => (BookContent)base.NextItem(obj);
		public new BookContent PreviousItem(object obj) => (BookContent)base.PreviousItem(obj);
	}
}
