// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class InsertionPoints : TextCollection<InsertionPoint>
	{
		public new InsertionPoint this[object index] => (InsertionPoint)base[index];
		public new InsertionPoint ItemByName(string name) => (InsertionPoint)base.ItemByName(name);
		public new InsertionPoint FirstItem() => (InsertionPoint)base.FirstItem();
		public new InsertionPoint LastItem() => (InsertionPoint)base.LastItem();
		public new InsertionPoint AnyItem() => (InsertionPoint)base.AnyItem();
		public new InsertionPoint NextItem(object obj) => (InsertionPoint)base.NextItem(obj);
		public new InsertionPoint PreviousItem(object obj) => (InsertionPoint)base.PreviousItem(obj);
	}
}
