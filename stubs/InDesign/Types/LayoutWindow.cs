// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutWindow : ModelObject
	{
		public object ActiveLayer => Get<object>();
		public Page ActivePage { get => Get<Page>(); set => Set(value); }
		public object ActiveSpread => Get<object>();
		public object Bounds => Get<object>();
		public string Name => Get<string>();
		public object OverprintPreview => Get<object>();
		public object PreserveColorNumbers => Get<object>();
		public object ProofingProfile => Get<object>();
		public object ProofingType => Get<object>();
		public object ScreenMode => Get<object>();
		public object Selection => Get<object>();
		public object SelectionKeyObject => Get<object>();
		public object SimulateInkBlack => Get<object>();
		public object SimulatePaperWhite => Get<object>();
		public object TransformReferencePoint { get => Get<object>(); set => Set(value); }
		public object ViewDisplaySetting => Get<object>();
		public void Zoom(idZoomOptions arg1) => Record(nameof(Zoom));
		public object ZoomPercentage => Get<object>();
	}
}
