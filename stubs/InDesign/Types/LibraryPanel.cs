// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LibraryPanel : ModelObject
	{
		public dynamic AssociatedLibrary { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic SortOrder { get => Get<object>(); set => Set((object)value); }
		public dynamic View { get => Get<object>(); set => Set((object)value); }
		public dynamic Visible { get => Get<object>(); set => Set((object)value); }
	}
}
