// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Colors : ObjectCollection<Color>
	{
		public new Color this[object index] => (Color)base[index];
		public new Color ItemByName(string name) => (Color)base.ItemByName(name);
		public new Color FirstItem() => (Color)base.FirstItem();
		public new Color LastItem() => (Color)base.LastItem();
		public new Color AnyItem() => (Color)base.AnyItem();
		public new Color NextItem(object obj) => (Color)base.NextItem(obj);
		public new Color PreviousItem(object obj) => (Color)base.PreviousItem(obj);
		public Color Add() => AddNew(new Color());
	}
}
