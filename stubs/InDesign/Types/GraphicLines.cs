// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GraphicLines : ObjectCollection<GraphicLine>
	{
		public GraphicLine Add(object arg1, idLocationOptions arg2, object arg3) => AddNew(new GraphicLine());
	}
}
