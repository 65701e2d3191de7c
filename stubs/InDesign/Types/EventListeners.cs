// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EventListeners : ObjectCollection<EventListener>
	{
		public new EventListener this[object index] => (EventListener)base[index];
		public new EventListener ItemByName(string name) => (EventListener)base.ItemByName(name);
		public new EventListener FirstItem() => (EventListener)base.FirstItem();
		public new EventListener LastItem() => (EventListener)base.LastItem();
		public new EventListener AnyItem() => (EventListener)base.AnyItem();
		public new EventListener NextItem(object obj) => (EventListener)base.NextItem(obj);
		public new EventListener PreviousItem(object obj) => (EventListener)base.PreviousItem(obj);
	}
}
