// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Notes : ObjectCollection<Note>
	{
		public new Note this[object index] => (Note)base[index];
		public new Note ItemByName(string name) => (Note)base.ItemByName(name);
		public new Note FirstItem() => (Note)base.FirstItem();
		public new Note LastItem() => (Note)base.LastItem();
		public new Note AnyItem() => (Note)base.AnyItem();
		public new Note NextItem(object obj) => (Note)base.NextItem(obj);
		public new Note PreviousItem(object obj) => (Note)base.PreviousItem(obj);
	}
}
