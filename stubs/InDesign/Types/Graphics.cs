// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Graphics : PageItemCollection<Graphic>
	{
		public new Graphic this[object index] => (Graphic)base[index];
		public new Graphic ItemByName(string name) => (Graphic)base.ItemByName(name);
		public new Graphic FirstItem() => (Graphic)base.FirstItem();
		public new Graphic LastItem() => (Graphic)base.LastItem();
		public new Graphic AnyItem() => (Graphic)base.AnyItem();
		public new Graphic NextItem(object obj) => (Graphic)base.NextItem(obj);
		public new Graphic PreviousItem(object obj) => (Graphic)base.PreviousItem(obj);
	}
}
