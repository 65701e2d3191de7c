// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Cells : ObjectCollection<Cell>
	{
		public new Cell this[object index] => (Cell)base[index];
		public new Cell ItemByName(string name) => (Cell)base.ItemByName(name);
		public new Cell FirstItem() => (Cell)base.FirstItem();
		public new Cell LastItem() => (Cell)base.LastItem();
		public new Cell AnyItem() => (Cell)base.AnyItem();
		public new Cell NextItem(object obj) => (Cell)base.NextItem(obj);
		public new Cell PreviousItem(object obj) => (Cell)base.PreviousItem(obj);
	}
}
