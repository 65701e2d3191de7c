// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextPaths : ObjectCollection<TextPath>
	{
		public new TextPath this[object index] => (TextPath)base[index];
		public new TextPath ItemByName(string name) => (TextPath)base.ItemByName(name);
		public new TextPath FirstItem() => (TextPath)base.FirstItem();
		public new TextPath LastItem() => (TextPath)base.LastItem();
		public new TextPath AnyItem() => (TextPath)base.AnyItem();
		public new TextPath NextItem(object obj) => (TextPath)base.NextItem(obj);
		public new TextPath PreviousItem(object obj) => (TextPath)base.PreviousItem(obj);
	}
}
