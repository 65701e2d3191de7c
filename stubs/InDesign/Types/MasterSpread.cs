// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MasterSpread : ModelObject
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public object AppliedMaster => Get<object>();
		public object BaseName => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public Groups Groups => Get<Groups>();
		public object Guides => Get<object>();
		public string Name => Get<string>();
		public object NamePrefix => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Pages Pages => Get<Pages>();
		public Preferences Preferences => Get<Preferences>();
		public object PrimaryTextFrame => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
