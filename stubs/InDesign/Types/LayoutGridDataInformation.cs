// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LayoutGridDataInformation : ModelObject
	{
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterAki { get => Get<object>(); set => Set((object)value); }
		public dynamic FontStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic HorizontalScale { get => Get<object>(); set => Set((object)value); }
		public dynamic LineAki { get => Get<object>(); set => Set((object)value); }
		public dynamic PointSize { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalScale { get => Get<object>(); set => Set((object)value); }
	}
}
