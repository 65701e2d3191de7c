// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Conditions : ObjectCollection<Condition>
	{
		public new Condition this[object index] => (Condition)base[index];
		public new Condition ItemByName(string name) => (Condition)base.ItemByName(name);
		public new Condition FirstItem() => (Condition)base.FirstItem();
		public new Condition LastItem() => (Condition)base.LastItem();
		public new Condition AnyItem() => (Condition)base.AnyItem();
		public new Condition NextItem(object obj) => (Condition)base.NextItem(obj);
		public new Condition PreviousItem(object obj) => (Condition)base.PreviousItem(obj);
		public Condition Add(object WithProperties = null) => AddNew(new Condition());
	}
}
