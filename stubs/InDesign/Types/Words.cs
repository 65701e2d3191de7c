// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Words : TextCollection<Word>
	{
		public new Word this[object index] => (Word)base[index];
		public new Word ItemByName(string name) => (Word)base.ItemByName(name);
		public new Word FirstItem() => (Word)base.FirstItem();
		public new Word LastItem() => (Word)base.LastItem();
		public new Word AnyItem() => (Word)base.AnyItem();
		public new Word NextItem(object obj) => (Word)base.NextItem(obj);
		public new Word PreviousItem(object obj) => (Word)base.PreviousItem(obj);
	}
}
