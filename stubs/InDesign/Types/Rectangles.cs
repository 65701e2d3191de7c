// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rectangles : PageItemCollection<Rectangle>
	{
		/// <summary>
		/// Add ignores At, Reference and WithProperties, which the host uses for placement and
		/// initial properties.
		/// </summary>
		public new Rectangle this[object index] => (Rectangle)base[index];
		public new Rectangle ItemByName(string name) => (Rectangle)base.ItemByName(name);
		public new Rectangle FirstItem() => (Rectangle)base.FirstItem();
		public new Rectangle LastItem() => (Rectangle)base.LastItem();
		public new Rectangle AnyItem() => (Rectangle)base.AnyItem();
		public new Rectangle NextItem(object obj) => (Rectangle)base.NextItem(obj);
		public new Rectangle PreviousItem(object obj) => (Rectangle)base.PreviousItem(obj);
		public Rectangle Add(object Layer = null, idLocationOptions At = idLocationOptions.idUnknown, object Reference = null, object WithProperties = null) =>
			Added(new Rectangle(), Layer);
	}
}
