// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LibraryPanel : ModelObject
	{
		public dynamic AssociatedLibrary => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string Name => Get<string>();
		public dynamic Selection => Get<object>();
		public dynamic SortOrder { get => Get<object>(); set => Set((object)value); }
		public dynamic View => Get<object>();
		public dynamic Visible => Get<object>();
	}
}
