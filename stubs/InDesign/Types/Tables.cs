// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Tables : ObjectCollection<Table>
	{
		public new Table this[object index] => (Table)base[index];
		public new Table ItemByName(string name) => (Table)base.ItemByName(name);
		public new Table FirstItem() => (Table)base.FirstItem();
		public new Table LastItem() => (Table)base.LastItem();
		public new Table AnyItem() => (Table)base.AnyItem();
		public new Table NextItem(object obj) => (Table)base.NextItem(obj);
		public new Table PreviousItem(object obj) => (Table)base.PreviousItem(obj);
	}
}
