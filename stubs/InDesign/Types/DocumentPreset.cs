// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreset : ModelObject
	{
		public object Bottom { get => Get<object>(); set => Set(value); }
		public object ColumnCount { get => Get<object>(); set => Set(value); }
		public object ColumnGutter { get => Get<object>(); set => Set(value); }
		public bool CreatePrimaryTextFrame { get => Get<bool>(); set => Set(value); }
		public object DocumentBleedBottomOffset { get => Get<object>(); set => Set(value); }
		public object DocumentBleedInsideOrLeftOffset { get => Get<object>(); set => Set(value); }
		public object DocumentBleedOutsideOrRightOffset { get => Get<object>(); set => Set(value); }
		public object DocumentBleedTopOffset { get => Get<object>(); set => Set(value); }
		public object DocumentBleedUniformSize { get => Get<object>(); set => Set(value); }
		public object DocumentSlugUniformSize { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public bool FacingPages { get => Get<bool>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object Intent { get => Get<object>(); set => Set(value); }
		public object Left { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object PageHeight { get => Get<object>(); set => Set(value); }
		public object PageOrientation { get => Get<object>(); set => Set(value); }
		public object PageSize { get => Get<object>(); set => Set(value); }
		public object PageWidth { get => Get<object>(); set => Set(value); }
		public object PagesPerDocument { get => Get<object>(); set => Set(value); }
		public object Right { get => Get<object>(); set => Set(value); }
		public object SlugBottomOffset { get => Get<object>(); set => Set(value); }
		public object SlugInsideOrLeftOffset { get => Get<object>(); set => Set(value); }
		public object SlugRightOrOutsideOffset { get => Get<object>(); set => Set(value); }
		public object SlugTopOffset { get => Get<object>(); set => Set(value); }
		public object StartPageNumber { get => Get<object>(); set => Set(value); }
		public object Top { get => Get<object>(); set => Set(value); }
	}
}
