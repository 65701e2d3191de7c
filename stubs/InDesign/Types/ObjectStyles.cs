// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class ObjectStyles : ObjectCollection<ObjectStyle>
	{
		public new ObjectStyle this[object index] => (ObjectStyle)base[index];
		public new ObjectStyle ItemByName(string name) => (ObjectStyle)base.ItemByName(name);
		public new ObjectStyle FirstItem() => (ObjectStyle)base.FirstItem();
		public new ObjectStyle LastItem() => (ObjectStyle)base.LastItem();
		public new ObjectStyle AnyItem() => (ObjectStyle)base.AnyItem();
		public new ObjectStyle NextItem(object obj) => (ObjectStyle)base.NextItem(obj);
		public new ObjectStyle PreviousItem(object obj) => (ObjectStyle)base.PreviousItem(obj);
		public ObjectStyle Add() => AddNew(new ObjectStyle());
	}
}
