// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class StrokeStyle : ModelObject
	{
		public string Name => Get<string>();
		public dynamic StrokeStyleType => Get<object>();
	}
}
