// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MasterSpread : ModelObject
	{
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public dynamic AppliedMaster => Get<object>();
		public dynamic BaseName => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public Groups Groups => Get<Groups>();
		public dynamic Guides => Get<object>();
		public string Name => Get<string>();
		public dynamic NamePrefix => Get<object>();
		public PageItems PageItems => Get<PageItems>();
		public Pages Pages => Get<Pages>();
		public Preferences Preferences => Get<Preferences>();
		public dynamic PrimaryTextFrame => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
