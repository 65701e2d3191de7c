// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextStyleRanges : TextCollection<TextStyleRange>
	{
		public new TextStyleRange this[object index] => (TextStyleRange)base[index];
		public new TextStyleRange ItemByName(string name) => (TextStyleRange)base.ItemByName(name);
		public new TextStyleRange FirstItem() => (TextStyleRange)base.FirstItem();
		public new TextStyleRange LastItem() => (TextStyleRange)base.LastItem();
		public new TextStyleRange AnyItem() => (TextStyleRange)base.AnyItem();
		public new TextStyleRange NextItem(object obj) => (TextStyleRange)base.NextItem(obj);
		public new TextStyleRange PreviousItem(object obj) => (TextStyleRange)base.PreviousItem(obj);
	}
}
