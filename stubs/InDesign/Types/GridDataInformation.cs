// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class GridDataInformation : ModelObject
	{
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object CharacterAki { get => Get<object>(); set => Set(value); }
		public object CharacterAlignment { get => Get<object>(); set => Set(value); }
		public object CharacterCountLocation { get => Get<object>(); set => Set(value); }
		public object CharacterCountSize { get => Get<object>(); set => Set(value); }
		public object FontStyle { get => Get<object>(); set => Set(value); }
		public object GridAlignment { get => Get<object>(); set => Set(value); }
		public object GridView { get => Get<object>(); set => Set(value); }
		public object HorizontalScale { get => Get<object>(); set => Set(value); }
		public object LineAki { get => Get<object>(); set => Set(value); }
		public object LineAlignment { get => Get<object>(); set => Set(value); }
		public object PointSize { get => Get<object>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
	}
}
