// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Changes : ObjectCollection<Change>
	{
		public new Change this[object index] => (Change)base[index];
		public new Change ItemByName(string name) => (Change)base.ItemByName(name);
		public new Change FirstItem() => (Change)base.FirstItem();
		public new Change LastItem() => (Change)base.LastItem();
		public new Change AnyItem() => (Change)base.AnyItem();
		public new Change NextItem(object obj) => (Change)base.NextItem(obj);
		public new Change PreviousItem(object obj) => (Change)base.PreviousItem(obj);
	}
}
