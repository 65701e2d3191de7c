// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Images : ObjectCollection<Image>
	{
		public new Image this[object index] => (Image)base[index];
		public new Image ItemByName(string name) => (Image)base.ItemByName(name);
		public new Image FirstItem() => (Image)base.FirstItem();
		public new Image LastItem() => (Image)base.LastItem();
		public new Image AnyItem() => (Image)base.AnyItem();
		public new Image NextItem(object obj) => (Image)base.NextItem(obj);
		public new Image PreviousItem(object obj) => (Image)base.PreviousItem(obj);
	}
}
