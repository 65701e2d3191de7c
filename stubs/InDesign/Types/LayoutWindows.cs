// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutWindows : ObjectCollection<LayoutWindow>
	{
		public new LayoutWindow this[object index] => (LayoutWindow)base[index];
		public new LayoutWindow ItemByName(string name) => (LayoutWindow)base.ItemByName(name);
		public new LayoutWindow FirstItem() => (LayoutWindow)base.FirstItem();
		public new LayoutWindow LastItem() => (LayoutWindow)base.LastItem();
		public new LayoutWindow AnyItem() => (LayoutWindow)base.AnyItem();
		public new LayoutWindow NextItem(object obj) => (LayoutWindow)base.NextItem(obj);
		public new LayoutWindow PreviousItem(object obj) => (LayoutWindow)base.PreviousItem(obj);
	}
}
