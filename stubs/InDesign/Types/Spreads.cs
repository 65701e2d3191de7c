// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Spreads : ObjectCollection<Spread>
	{
		public new Spread this[object index] => (Spread)base[index];
		public new Spread ItemByName(string name) => (Spread)base.ItemByName(name);
		public new Spread FirstItem() => (Spread)base.FirstItem();
		public new Spread LastItem() => (Spread)base.LastItem();
		public new Spread AnyItem() => (Spread)base.AnyItem();
		public new Spread NextItem(object obj) => (Spread)base.NextItem(obj);
		public new Spread PreviousItem(object obj) => (Spread)base.PreviousItem(obj);
	}
}
