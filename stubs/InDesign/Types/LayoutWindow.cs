// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutWindow : ModelObject
	{
		public dynamic ActiveLayer { get => Get<object>(); set => Set((object)value); }
		public dynamic Bounds { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic OverprintPreview { get => Get<object>(); set => Set((object)value); }
		public dynamic PreserveColorNumbers { get => Get<object>(); set => Set((object)value); }
		public dynamic ProofingProfile { get => Get<object>(); set => Set((object)value); }
		public dynamic ProofingType { get => Get<object>(); set => Set((object)value); }
		public dynamic ScreenMode { get => Get<object>(); set => Set((object)value); }
		public dynamic Selection { get => Get<object>(); set => Set((object)value); }
		public dynamic SelectionKeyObject { get => Get<object>(); set => Set((object)value); }
		public dynamic SimulateInkBlack { get => Get<object>(); set => Set((object)value); }
		public dynamic SimulatePaperWhite { get => Get<object>(); set => Set((object)value); }
		public dynamic TransformReferencePoint { get => Get<object>(); set => Set((object)value); }
		public dynamic ViewDisplaySetting { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Only the call's name is recorded: the option is dropped and ZoomPercentage stays
		/// unchanged, unlike the host, where zooming changes the view.
		/// </summary>
		public void Zoom(idZoomOptions arg1) => Record(nameof(Zoom));
		public dynamic ZoomPercentage { get => Get<object>(); set => Set((object)value); }
	}
}
