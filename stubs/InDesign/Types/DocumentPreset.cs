// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreset : ModelObject
	{
		public object Bottom => Get<object>();
		public object ColumnCount => Get<object>();
		public object ColumnGutter => Get<object>();
		public bool CreatePrimaryTextFrame { get => Get<bool>(); set => Set(value); }
		public object DocumentBleedBottomOffset => Get<object>();
		public object DocumentBleedInsideOrLeftOffset => Get<object>();
		public object DocumentBleedOutsideOrRightOffset => Get<object>();
		public object DocumentBleedTopOffset => Get<object>();
		public object DocumentBleedUniformSize => Get<object>();
		public object DocumentSlugUniformSize => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public bool FacingPages { get => Get<bool>(); set => Set(value); }
		public object Intent => Get<object>();
		public object Left => Get<object>();
		public string Name => Get<string>();
		public object PageHeight => Get<object>();
		public object PageOrientation => Get<object>();
		public object PageSize => Get<object>();
		public object PageWidth => Get<object>();
		public object PagesPerDocument => Get<object>();
		public object Right => Get<object>();
		public object SlugBottomOffset => Get<object>();
		public object SlugInsideOrLeftOffset => Get<object>();
		public object SlugRightOrOutsideOffset => Get<object>();
		public object SlugTopOffset => Get<object>();
		public object StartPageNumber => Get<object>();
		public object Top => Get<object>();
	}
}
