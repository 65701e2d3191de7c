// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Panels : ObjectCollection<Panel>
	{
		public new Panel this[object index] => (Panel)base[index];
		public new Panel ItemByName(string name) => (Panel)base.ItemByName(name);
		public new Panel FirstItem() => (Panel)base.FirstItem();
		public new Panel LastItem() => (Panel)base.LastItem();
		public new Panel AnyItem() => (Panel)base.AnyItem();
		public new Panel NextItem(object obj) => (Panel)base.NextItem(obj);
		public new Panel PreviousItem(object obj) => (Panel)base.PreviousItem(obj);
	}
}
