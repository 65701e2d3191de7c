// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreference : ModelObject
	{
		public object ColumnDirection { get => Get<object>(); set => Set(value); }
		public object FacingPages { get => Get<object>(); set => Set(value); }
		public object Intent { get => Get<object>(); set => Set(value); }
		public object PageBinding { get => Get<object>(); set => Set(value); }
		public object PageHeight { get => Get<object>(); set => Set(value); }
		public object PageOrientation { get => Get<object>(); set => Set(value); }
		public object PageSize { get => Get<object>(); set => Set(value); }
		public object PageWidth { get => Get<object>(); set => Set(value); }
		public object StartPageNumber { get => Get<object>(); set => Set(value); }
	}
}
