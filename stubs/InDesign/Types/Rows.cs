// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rows : ObjectCollection<Row>
	{
		public new Row this[object index] => (Row)base[index];
		public new Row ItemByName(string name) => (Row)base.ItemByName(name);
		public new Row FirstItem() => (Row)base.FirstItem();
		public new Row LastItem() => (Row)base.LastItem();
		public new Row AnyItem() => (Row)base.AnyItem();
		public new Row NextItem(object obj) => (Row)base.NextItem(obj);
		public new Row PreviousItem(object obj) => (Row)base.PreviousItem(obj);
	}
}
