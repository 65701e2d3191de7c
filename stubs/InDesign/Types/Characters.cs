// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Characters : TextCollection<Character>
	{
		public new Character this[object index] => (Character)base[index];
		public new Character ItemByName(string name) => (Character)base.ItemByName(name);
		public new Character FirstItem() => (Character)base.FirstItem();
		public new Character LastItem() => (Character)base.LastItem();
		public new Character AnyItem() => (Character)base.AnyItem();
		public new Character NextItem(object obj) => (Character)base.NextItem(obj);
		public new Character PreviousItem(object obj) => (Character)base.PreviousItem(obj);
	}
}
