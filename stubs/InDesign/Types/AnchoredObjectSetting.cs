// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class AnchoredObjectSetting : ModelObject
	{
		/// <summary>
		/// Exposes an anchored object's placement settings, each read and written through the
		/// inherited Get and Set.
		/// </summary>
		public idAnchorPoint AnchorPoint { get => Get<idAnchorPoint>(); set => Set(value); }
		public dynamic AnchorXoffset { get => Get<object>(); set => Set((object)value); }
		public dynamic AnchorYoffset { get => Get<object>(); set => Set((object)value); }
		public idAnchorPosition AnchoredPosition { get => Get<idAnchorPosition>(); set => Set(value); }
		public idHorizontalAlignment HorizontalAlignment { get => Get<idHorizontalAlignment>(); set => Set(value); }
		public idAnchoredRelativeTo HorizontalReferencePoint { get => Get<idAnchoredRelativeTo>(); set => Set(value); }
		public idVerticalAlignment VerticalAlignment { get => Get<idVerticalAlignment>(); set => Set(value); }
		public idVerticallyRelativeTo VerticalReferencePoint { get => Get<idVerticallyRelativeTo>(); set => Set(value); }
	}
}
