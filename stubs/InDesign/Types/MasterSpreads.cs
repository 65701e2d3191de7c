// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MasterSpreads : ObjectCollection<MasterSpread>
	{
		public new MasterSpread this[object index] => (MasterSpread)base[index];
		public new MasterSpread ItemByName(string name) => (MasterSpread)base.ItemByName(name);
		public new MasterSpread FirstItem() => (MasterSpread)base.FirstItem();
		public new MasterSpread LastItem() => (MasterSpread)base.LastItem();
		public new MasterSpread AnyItem() => (MasterSpread)base.AnyItem();
		public new MasterSpread NextItem(object obj) => (MasterSpread)base.NextItem(obj);
		public new MasterSpread PreviousItem(object obj) => (MasterSpread)base.PreviousItem(obj);
	}
}
