// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class KinsokuTables : ObjectCollection<KinsokuTable>
	{
		public new KinsokuTable this[object index] => (KinsokuTable)base[index];
		public new KinsokuTable ItemByName(string name) => (KinsokuTable)base.ItemByName(name);
		public new KinsokuTable FirstItem() => (KinsokuTable)base.FirstItem();
		public new KinsokuTable LastItem() => (KinsokuTable)base.LastItem();
		public new KinsokuTable AnyItem() => (KinsokuTable)base.AnyItem();
		public new KinsokuTable NextItem(object obj) => (KinsokuTable)base.NextItem(obj);
		public new KinsokuTable PreviousItem(object obj) => (KinsokuTable)base.PreviousItem(obj);
	}
}
