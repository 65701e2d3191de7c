// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ParagraphStyles : ObjectCollection<ParagraphStyle>
	{
		/// <summary>
		/// Add takes no properties argument here, unlike the host's Add, which accepts optional
		/// initial properties.
		/// </summary>
		public new ParagraphStyle this[object index] => (ParagraphStyle)base[index];
		public new ParagraphStyle ItemByName(string name) => (ParagraphStyle)base.ItemByName(name);
		public new ParagraphStyle FirstItem() => (ParagraphStyle)base.FirstItem();
		public new ParagraphStyle LastItem() => (ParagraphStyle)base.LastItem();
		public new ParagraphStyle AnyItem() => (ParagraphStyle)base.AnyItem();
		public new ParagraphStyle NextItem(object obj) => (ParagraphStyle)base.NextItem(obj);
		public new ParagraphStyle PreviousItem(object obj) => (ParagraphStyle)base.PreviousItem(obj);
		public ParagraphStyle Add() => AddNew(new ParagraphStyle());
	}
}
