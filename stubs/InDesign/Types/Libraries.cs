// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Libraries : ObjectCollection<Library>
	{
		public new Library this[object index] => (Library)base[index];
		public new Library ItemByName(string name) => (Library)base.ItemByName(name);
		public new Library FirstItem() => (Library)base.FirstItem();
		public new Library LastItem() => (Library)base.LastItem();
		public new Library AnyItem() => (Library)base.AnyItem();
		public new Library NextItem(object obj) => (Library)base.NextItem(obj);
		public new Library PreviousItem(object obj) => (Library)base.PreviousItem(obj);
	}
}
