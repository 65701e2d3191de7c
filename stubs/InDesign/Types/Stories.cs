// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Stories : ObjectCollection<Story>
	{
		public new Story this[object index] => (Story)base[index];
		public new Story ItemByName(string name) => (Story)base.ItemByName(name);
		public new Story FirstItem() => (Story)base.FirstItem();
		public new Story LastItem() => (Story)base.LastItem();
		public new Story AnyItem() => (Story)base.AnyItem();
		public new Story NextItem(object obj) => (Story)base.NextItem(obj);
		public new Story PreviousItem(object obj) => (Story)base.PreviousItem(obj);
	}
}
