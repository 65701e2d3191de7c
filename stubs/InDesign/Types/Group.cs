// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Group : PageItem
	{
		public dynamic ArticleChildren { get => Get<object>(); set => Set((object)value); }
		public void SetFrameBottomToClosestBaselineGrid(Page arg1, bool arg2, bool arg3, bool arg4, object arg5) => Record(nameof(SetFrameBottomToClosestBaselineGrid));
	}
}
