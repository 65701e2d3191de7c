// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPresets : ObjectCollection<DocumentPreset>
	{
		public new DocumentPreset this[object index] => (DocumentPreset)base[index];
		public new DocumentPreset ItemByName(string name) => (DocumentPreset)base.ItemByName(name);
		public new DocumentPreset FirstItem() => (DocumentPreset)base.FirstItem();
		public new DocumentPreset LastItem() => (DocumentPreset)base.LastItem();
		public new DocumentPreset AnyItem() => (DocumentPreset)base.AnyItem();
		public new DocumentPreset NextItem(object obj) => (DocumentPreset)base.NextItem(obj);
		public new DocumentPreset PreviousItem(object obj) => (DocumentPreset)base.PreviousItem(obj);
	}
}
