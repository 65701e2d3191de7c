// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrame : PageItem
	{
		public dynamic BaselineFrameGridOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic GridData { get => Get<object>(); set => Set((object)value); }
		public idStrokeAlignment StrokeAlignment { get => Get<idStrokeAlignment>(); set => Set(value); }
	}
}
