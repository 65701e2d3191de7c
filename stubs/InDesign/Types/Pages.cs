// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Pages : ObjectCollection<Page>
	{
		public new Page this[object index] => (Page)base[index];
		public new Page ItemByName(string name) => (Page)base.ItemByName(name);
		public new Page FirstItem() => (Page)base.FirstItem();
		public new Page LastItem() => (Page)base.LastItem();
		public new Page AnyItem() => (Page)base.AnyItem();
		public new Page NextItem(object obj) => (Page)base.NextItem(obj);
		public new Page PreviousItem(object obj) => (Page)base.PreviousItem(obj);
	}
}
