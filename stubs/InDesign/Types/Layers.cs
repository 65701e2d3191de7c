// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Layers : ObjectCollection<Layer>
	{
		public new Layer this[object index] => (Layer)base[index];
		public new Layer ItemByName(string name) => (Layer)base.ItemByName(name);
		public new Layer FirstItem() => (Layer)base.FirstItem();
		public new Layer LastItem() => (Layer)base.LastItem();
		public new Layer AnyItem() => (Layer)base.AnyItem();
		public new Layer NextItem(object obj) => (Layer)base.NextItem(obj);
		public new Layer PreviousItem(object obj) => (Layer)base.PreviousItem(obj);
		public Layer Add(object WithProperties = null) => AddNew(new Layer());
	}
}
