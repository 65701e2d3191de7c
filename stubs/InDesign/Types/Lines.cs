// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Lines : TextCollection<Line>
	{
		public new Line this[object index] => (Line)base[index];
		public new Line ItemByName(string name) => (Line)base.ItemByName(name);
		public new Line FirstItem() => (Line)base.FirstItem();
		public new Line LastItem() => (Line)base.LastItem();
		public new Line AnyItem() => (Line)base.AnyItem();
		public new Line NextItem(object obj) => (Line)base.NextItem(obj);
		public new Line PreviousItem(object obj) => (Line)base.PreviousItem(obj);
	}
}
