// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LibraryPanel : Panel
	{
		public dynamic AssociatedLibrary { get => Get<object>(); set => Set((object)value); }
		public dynamic SortOrder { get => Get<object>(); set => Set((object)value); }
		public dynamic View { get => Get<object>(); set => Set((object)value); }
	}
}
