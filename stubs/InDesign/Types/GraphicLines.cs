// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GraphicLines : PageItemCollection<GraphicLine>
	{
		public new GraphicLine this[object index] => (GraphicLine)base[index];
		public new GraphicLine ItemByName(string name) => (GraphicLine)base.ItemByName(name);
		public new GraphicLine FirstItem() => (GraphicLine)base.FirstItem();
		public new GraphicLine LastItem() => (GraphicLine)base.LastItem();
		public new GraphicLine AnyItem() => (GraphicLine)base.AnyItem();
		public new GraphicLine NextItem(object obj) => (GraphicLine)base.NextItem(obj);
		public new GraphicLine PreviousItem(object obj) => (GraphicLine)base.PreviousItem(obj);
		/// <summary>
		/// Drops At, Reference and WithProperties, which the host uses for placement and initial
		/// properties.
		/// </summary>
		public GraphicLine Add(object Layer = null, idLocationOptions At = idLocationOptions.idUnknown, object Reference = null, object WithProperties = null) =>
			Added(new GraphicLine(), Layer);
	}
}
