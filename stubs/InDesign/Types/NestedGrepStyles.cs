// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NestedGrepStyles : ObjectCollection<NestedGrepStyle>
	{
		public new NestedGrepStyle this[object index] => (NestedGrepStyle)base[index];
		public new NestedGrepStyle ItemByName(string name) => (NestedGrepStyle)base.ItemByName(name);
		public new NestedGrepStyle FirstItem() => (NestedGrepStyle)base.FirstItem();
		public new NestedGrepStyle LastItem() => (NestedGrepStyle)base.LastItem();
		public new NestedGrepStyle AnyItem() => (NestedGrepStyle)base.AnyItem();
		public new NestedGrepStyle NextItem(object obj) => (NestedGrepStyle)base.NextItem(obj);
		public new NestedGrepStyle PreviousItem(object obj) => (NestedGrepStyle)base.PreviousItem(obj);
	}
}
