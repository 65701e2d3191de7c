// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Books : ObjectCollection<Book>
	{
		public new Book this[object index] => (Book)base[index];
		public new Book ItemByName(string name) => (Book)base.ItemByName(name);
		public new Book FirstItem() => (Book)base.FirstItem();
		public new Book LastItem() => (Book)base.LastItem();
		public new Book AnyItem() => (Book)base.AnyItem();
		public new Book NextItem(object obj) => (Book)base.NextItem(obj);
		public new Book PreviousItem(object obj) => (Book)base.PreviousItem(obj);
	}
}
