// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Events : ObjectCollection<Event>
	{
		public new Event this[object index] => (Event)base[index];
		public new Event ItemByName(string name) => (Event)base.ItemByName(name);
		public new Event FirstItem() => (Event)base.FirstItem();
		public new Event LastItem() => (Event)base.LastItem();
		public new Event AnyItem() => (Event)base.AnyItem();
		public new Event NextItem(object obj) => (Event)base.NextItem(obj);
		public new Event PreviousItem(object obj) => (Event)base.PreviousItem(obj);
	}
}
