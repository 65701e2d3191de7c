// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutWindow : ModelObject
	{
		public dynamic ActiveLayer => Get<object>();
		public Page ActivePage { get => Get<Page>(); set => Set(value); }
		public dynamic ActiveSpread => Get<object>();
		public dynamic Bounds => Get<object>();
		public string Name => Get<string>();
		public dynamic OverprintPreview => Get<object>();
		public dynamic PreserveColorNumbers => Get<object>();
		public dynamic ProofingProfile => Get<object>();
		public dynamic ProofingType => Get<object>();
		public dynamic ScreenMode => Get<object>();
		public dynamic Selection => Get<object>();
		public dynamic SelectionKeyObject => Get<object>();
		public dynamic SimulateInkBlack => Get<object>();
		public dynamic SimulatePaperWhite => Get<object>();
		public dynamic TransformReferencePoint { get => Get<object>(); set => Set((object)value); }
		public dynamic ViewDisplaySetting => Get<object>();
		public void Zoom(idZoomOptions arg1) => Record(nameof(Zoom));
		public dynamic ZoomPercentage => Get<object>();
	}
}
