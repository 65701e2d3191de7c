// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Polygons : PageItemCollection<Polygon>
	{
		public new Polygon this[object index] => (Polygon)base[index];
		public new Polygon ItemByName(string name) => (Polygon)base.ItemByName(name);
		public new Polygon FirstItem() => (Polygon)base.FirstItem();
		public new Polygon LastItem() => (Polygon)base.LastItem();
		public new Polygon AnyItem() => (Polygon)base.AnyItem();
		public new Polygon NextItem(object obj) => (Polygon)base.NextItem(obj);
		public new Polygon PreviousItem(object obj) => (Polygon)base.PreviousItem(obj);
	}
}
