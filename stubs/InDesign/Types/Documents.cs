// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Documents : ObjectCollection<Document>
	{
		public new Document this[object index] => (Document)base[index];
		public new Document ItemByName(string name) => (Document)base.ItemByName(name);
		public new Document FirstItem() => (Document)base.FirstItem();
		public new Document LastItem() => (Document)base.LastItem();
		public new Document AnyItem() => (Document)base.AnyItem();
		public new Document NextItem(object obj) => (Document)base.NextItem(obj);
		public new Document PreviousItem(object obj) => (Document)base.PreviousItem(obj);
	}
}
