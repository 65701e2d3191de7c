// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Rectangles : PageItemCollection<Rectangle>
	{
		public Rectangle Add(object Layer = null, idLocationOptions At = idLocationOptions.idUnknown, object Reference = null, object WithProperties = null) =>
			Added(new Rectangle(), Layer);
	}
}
