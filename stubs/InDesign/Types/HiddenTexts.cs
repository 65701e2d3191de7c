// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class HiddenTexts : ObjectCollection<HiddenText>
	{
		public new HiddenText this[object index] => (HiddenText)base[index];
		public new HiddenText ItemByName(string name) => (HiddenText)base.ItemByName(name);
		public new HiddenText FirstItem() => (HiddenText)base.FirstItem();
		public new HiddenText LastItem() => (HiddenText)base.LastItem();
		public new HiddenText AnyItem() => (HiddenText)base.AnyItem();
		public new HiddenText NextItem(object obj) => (HiddenText)base.NextItem(obj);
		public new HiddenText PreviousItem(object obj) => (HiddenText)base.PreviousItem(obj);
	}
}
