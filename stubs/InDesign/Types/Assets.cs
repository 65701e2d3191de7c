// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Assets : ObjectCollection<Asset>
	{
		public new Asset this[object index] => (Asset)base[index];
		public new Asset ItemByName(string name) => (Asset)base.ItemByName(name);
		public new Asset FirstItem() => (Asset)base.FirstItem();
		public new Asset LastItem() => (Asset)base.LastItem();
		public new Asset AnyItem() => (Asset)base.AnyItem();
		public new Asset NextItem(object obj) => (Asset)base.NextItem(obj);
		public new Asset PreviousItem(object obj) => (Asset)base.PreviousItem(obj);
	}
}
