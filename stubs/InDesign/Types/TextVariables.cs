// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextVariables : ObjectCollection<TextVariable>
	{
		public new TextVariable this[object index] => (TextVariable)base[index];
		public new TextVariable ItemByName(string name) => (TextVariable)base.ItemByName(name);
		public new TextVariable FirstItem() => (TextVariable)base.FirstItem();
		public new TextVariable LastItem() => (TextVariable)base.LastItem();
		public new TextVariable AnyItem() => (TextVariable)base.AnyItem();
		public new TextVariable NextItem(object obj) => (TextVariable)base.NextItem(obj);
		public new TextVariable PreviousItem(object obj) => (TextVariable)base.PreviousItem(obj);
		/// <summary>
		/// Takes no properties object, unlike InDesign's add, which accepts one.
		/// </summary>
		public TextVariable Add() => AddNew(new TextVariable());
	}
}
