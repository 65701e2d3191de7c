// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreset : ModelObject
	{
		public dynamic Bottom => Get<object>();
		public dynamic ColumnCount => Get<object>();
		public dynamic ColumnGutter => Get<object>();
		public bool CreatePrimaryTextFrame { get => Get<bool>(); set => Set(value); }
		public dynamic DocumentBleedBottomOffset => Get<object>();
		public dynamic DocumentBleedInsideOrLeftOffset => Get<object>();
		public dynamic DocumentBleedOutsideOrRightOffset => Get<object>();
		public dynamic DocumentBleedTopOffset => Get<object>();
		public dynamic DocumentBleedUniformSize => Get<object>();
		public dynamic DocumentSlugUniformSize => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public bool FacingPages { get => Get<bool>(); set => Set(value); }
		public dynamic Intent => Get<object>();
		public dynamic Left => Get<object>();
		public string Name => Get<string>();
		public dynamic PageHeight => Get<object>();
		public dynamic PageOrientation => Get<object>();
		public dynamic PageSize => Get<object>();
		public dynamic PageWidth => Get<object>();
		public dynamic PagesPerDocument => Get<object>();
		public dynamic Right => Get<object>();
		public dynamic SlugBottomOffset => Get<object>();
		public dynamic SlugInsideOrLeftOffset => Get<object>();
		public dynamic SlugRightOrOutsideOffset => Get<object>();
		public dynamic SlugTopOffset => Get<object>();
		public dynamic StartPageNumber => Get<object>();
		public dynamic Top => Get<object>();
	}
}
