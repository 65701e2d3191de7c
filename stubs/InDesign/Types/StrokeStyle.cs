// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class StrokeStyle : ModelObject
	{
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic StrokeStyleType { get => Get<object>(); set => Set((object)value); }
	}
}
