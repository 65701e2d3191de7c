// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Texts : TextCollection<Text>
	{
		public new Text this[object index] => (Text)base[index];
		public new Text ItemByName(string name) => (Text)base.ItemByName(name);
		public new Text FirstItem() => (Text)base.FirstItem();
		public new Text LastItem() => (Text)base.LastItem();
		public new Text AnyItem() => (Text)base.AnyItem();
		public new Text NextItem(object obj) => (Text)base.NextItem(obj);
		public new Text PreviousItem(object obj) => (Text)base.PreviousItem(obj);
	}
}
