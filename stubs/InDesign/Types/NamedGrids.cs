// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NamedGrids : ObjectCollection<NamedGrid>
	{
		public new NamedGrid this[object index] => (NamedGrid)base[index];
		public new NamedGrid ItemByName(string name) => (NamedGrid)base.ItemByName(name);
		public new NamedGrid FirstItem() => (NamedGrid)base.FirstItem();
		public new NamedGrid LastItem() => (NamedGrid)base.LastItem();
		public new NamedGrid AnyItem() => (NamedGrid)base.AnyItem();
		public new NamedGrid NextItem(object obj) => (NamedGrid)base.NextItem(obj);
		public new NamedGrid PreviousItem(object obj) => (NamedGrid)base.PreviousItem(obj);
		public NamedGrid Add(object WithProperties = null) => AddNew(new NamedGrid());
	}
}
