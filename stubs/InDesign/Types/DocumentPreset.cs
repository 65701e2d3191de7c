// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreset : ModelObject
	{
		public dynamic Bottom { get => Get<object>(); set => Set((object)value); }
		public dynamic ColumnCount { get => Get<object>(); set => Set((object)value); }
		public dynamic ColumnGutter { get => Get<object>(); set => Set((object)value); }
		public bool CreatePrimaryTextFrame { get => Get<bool>(); set => Set(value); }
		public dynamic DocumentBleedBottomOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentBleedInsideOrLeftOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentBleedOutsideOrRightOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentBleedTopOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentBleedUniformSize { get => Get<object>(); set => Set((object)value); }
		public dynamic DocumentSlugUniformSize { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public bool FacingPages { get => Get<bool>(); set => Set(value); }
		public dynamic Intent { get => Get<object>(); set => Set((object)value); }
		public dynamic Left { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic PageHeight { get => Get<object>(); set => Set((object)value); }
		public dynamic PageOrientation { get => Get<object>(); set => Set((object)value); }
		public dynamic PageSize { get => Get<object>(); set => Set((object)value); }
		public dynamic PageWidth { get => Get<object>(); set => Set((object)value); }
		public dynamic PagesPerDocument { get => Get<object>(); set => Set((object)value); }
		public dynamic Right { get => Get<object>(); set => Set((object)value); }
		public dynamic SlugBottomOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic SlugInsideOrLeftOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic SlugRightOrOutsideOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic SlugTopOffset { get => Get<object>(); set => Set((object)value); }
		public dynamic StartPageNumber { get => Get<object>(); set => Set((object)value); }
		public dynamic Top { get => Get<object>(); set => Set((object)value); }
	}
}
