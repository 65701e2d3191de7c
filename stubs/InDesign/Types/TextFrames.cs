// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrames : PageItemCollection<TextFrame>
	{
		public new TextFrame this[object index] => (TextFrame)base[index];
		public new TextFrame ItemByName(string name) => (TextFrame)base.ItemByName(name);
		public new TextFrame FirstItem() => (TextFrame)base.FirstItem();
		public new TextFrame LastItem() => (TextFrame)base.LastItem();
		public new TextFrame AnyItem() => (TextFrame)base.AnyItem();
		public new TextFrame NextItem(object obj) => (TextFrame)base.NextItem(obj);
		public new TextFrame PreviousItem(object obj) => (TextFrame)base.PreviousItem(obj);
	}
}
