// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Links : ObjectCollection<Link>
	{
		public Link Item(object index) => (Link)base[index];
		public new Link ItemByName(string name) => (Link)base.ItemByName(name);
		public new Link FirstItem() => (Link)base.FirstItem();
		public new Link LastItem() => (Link)base.LastItem();
		public new Link AnyItem() => (Link)base.AnyItem();
		public new Link NextItem(object obj) => (Link)base.NextItem(obj);
		public new Link PreviousItem(object obj) => (Link)base.PreviousItem(obj);
	}
}
