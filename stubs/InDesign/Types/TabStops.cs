// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TabStops : ObjectCollection<TabStop>
	{
		public new TabStop this[object index] => (TabStop)base[index];
		public new TabStop ItemByName(string name) => (TabStop)base.ItemByName(name);
		public new TabStop FirstItem() => (TabStop)base.FirstItem();
		public new TabStop LastItem() => (TabStop)base.LastItem();
		public new TabStop AnyItem() => (TabStop)base.AnyItem();
		public new TabStop NextItem(object obj) => (TabStop)base.NextItem(obj);
		public new TabStop PreviousItem(object obj) => (TabStop)base.PreviousItem(obj);
		public TabStop Add() => AddNew(new TabStop());
	}
}
