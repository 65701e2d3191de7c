// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Swatch : ModelObject
	{
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic ParentColorGroup { get => Get<object>(); set => Set((object)value); }
	}
}
