// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Columns : ObjectCollection<Column>
	{
		public new Column this[object index] => (Column)base[index];
		public new Column ItemByName(string name) => (Column)base.ItemByName(name);
		public new Column FirstItem() => (Column)base.FirstItem();
		public new Column LastItem() => (Column)base.LastItem();
		public new Column AnyItem() => (Column)base.AnyItem();
		public new Column NextItem(object obj) => (Column)base.NextItem(obj);
		public new Column PreviousItem(object obj) => (Column)base.PreviousItem(obj);
	}
}
