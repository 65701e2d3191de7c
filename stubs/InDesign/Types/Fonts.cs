// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Fonts : ObjectCollection<Font>
	{
		public new Font this[object index] => (Font)base[index];
		public new Font ItemByName(string name) => (Font)base.ItemByName(name);
		public new Font FirstItem() => (Font)base.FirstItem();
		public new Font LastItem() => (Font)base.LastItem();
		public new Font AnyItem() => (Font)base.AnyItem();
		public new Font NextItem(object obj) => (Font)base.NextItem(obj);
		public new Font PreviousItem(object obj) => (Font)base.PreviousItem(obj);
	}
}
