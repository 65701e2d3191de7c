// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiTables : ObjectCollection<MojikumiTable>
	{
		public new MojikumiTable this[object index] => (MojikumiTable)base[index];
		public new MojikumiTable ItemByName(string name) => (MojikumiTable)base.ItemByName(name);
		public new MojikumiTable FirstItem() => (MojikumiTable)base.FirstItem();
		public new MojikumiTable LastItem() => (MojikumiTable)base.LastItem();
		public new MojikumiTable AnyItem() => (MojikumiTable)base.AnyItem();
		public new MojikumiTable NextItem(object obj) => (MojikumiTable)base.NextItem(obj);
		public new MojikumiTable PreviousItem(object obj) => (MojikumiTable)base.PreviousItem(obj);
	}
}
