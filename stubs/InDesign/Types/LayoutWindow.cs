// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutWindow : ModelObject
	{
		public object ActiveLayer { get => Get<object>(); set => Set(value); }
		public Page ActivePage { get => Get<Page>(); set => Set(value); }
		public object ActiveSpread { get => Get<object>(); set => Set(value); }
		public object Bounds { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object OverprintPreview { get => Get<object>(); set => Set(value); }
		public object PreserveColorNumbers { get => Get<object>(); set => Set(value); }
		public object ProofingProfile { get => Get<object>(); set => Set(value); }
		public object ProofingType { get => Get<object>(); set => Set(value); }
		public object ScreenMode { get => Get<object>(); set => Set(value); }
		public object Selection { get => Get<object>(); set => Set(value); }
		public object SelectionKeyObject { get => Get<object>(); set => Set(value); }
		public object SimulateInkBlack { get => Get<object>(); set => Set(value); }
		public object SimulatePaperWhite { get => Get<object>(); set => Set(value); }
		public object TransformReferencePoint { get => Get<object>(); set => Set(value); }
		public object ViewDisplaySetting { get => Get<object>(); set => Set(value); }
		public void Zoom(idZoomOptions arg1) => Record(nameof(Zoom));
		public object ZoomPercentage { get => Get<object>(); set => Set(value); }
	}
}
