// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextColumns : TextCollection<TextColumn>
	{
		public new TextColumn this[object index] => (TextColumn)base[index];
		public new TextColumn ItemByName(string name) => (TextColumn)base.ItemByName(name);
		public new TextColumn FirstItem() => (TextColumn)base.FirstItem();
		public new TextColumn LastItem() => (TextColumn)base.LastItem();
		public new TextColumn AnyItem() => (TextColumn)base.AnyItem();
		public new TextColumn NextItem(object obj) => (TextColumn)base.NextItem(obj);
		public new TextColumn PreviousItem(object obj) => (TextColumn)base.PreviousItem(obj);
	}
}
