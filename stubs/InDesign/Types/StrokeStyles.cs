// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class StrokeStyles : ObjectCollection<StrokeStyle>
	{
		public new StrokeStyle this[object index] => (StrokeStyle)base[index];
		public new StrokeStyle ItemByName(string name) => (StrokeStyle)base.ItemByName(name);
		public new StrokeStyle FirstItem() => (StrokeStyle)base.FirstItem();
		public new StrokeStyle LastItem() => (StrokeStyle)base.LastItem();
		public new StrokeStyle AnyItem() => (StrokeStyle)base.AnyItem();
		public new StrokeStyle NextItem(object obj) => (StrokeStyle)base.NextItem(obj);
		public new StrokeStyle PreviousItem(object obj) => (StrokeStyle)base.PreviousItem(obj);
	}
}
