// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Paragraphs : TextCollection<Paragraph>
	{
		public new Paragraph this[object index] => (Paragraph)base[index];
		public new Paragraph ItemByName(string name) => (Paragraph)base.ItemByName(name);
		public new Paragraph FirstItem() => (Paragraph)base.FirstItem();
		public new Paragraph LastItem() => (Paragraph)base.LastItem();
		public new Paragraph AnyItem() => (Paragraph)base.AnyItem();
		public new Paragraph NextItem(object obj) => (Paragraph)base.NextItem(obj);
		public new Paragraph PreviousItem(object obj) => (Paragraph)base.PreviousItem(obj);
	}
}
