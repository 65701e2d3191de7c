// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Swatch : ModelObject
	{
		public string Name => Get<string>();
		public dynamic ParentColorGroup => Get<object>();
	}
}
