// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Swatches : ObjectCollection<Swatch>
	{
		public new Swatch this[object index] => (Swatch)base[index];
		public new Swatch ItemByName(string name) => (Swatch)base.ItemByName(name);
		public new Swatch FirstItem() => (Swatch)base.FirstItem();
		public new Swatch LastItem() => (Swatch)base.LastItem();
		public new Swatch AnyItem() => (Swatch)base.AnyItem();
		public new Swatch NextItem(object obj) => (Swatch)base.NextItem(obj);
		public new Swatch PreviousItem(object obj) => (Swatch)base.PreviousItem(obj);
	}
}
