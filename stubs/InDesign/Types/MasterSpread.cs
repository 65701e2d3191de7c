// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MasterSpread : ModelObject
	{
		public dynamic AppliedMaster { get => Get<object>(); set => Set((object)value); }
		public dynamic BaseName { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public Groups Groups => Get<Groups>();
		public dynamic Guides { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Stored apart from NamePrefix and BaseName, unlike the host, where this name is read-only
		/// and built from those two.
		/// </summary>
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic NamePrefix { get => Get<object>(); set => Set((object)value); }
		public PageItems PageItems => Get<PageItems>();
		public Pages Pages => Get<Pages>();
		public Preferences Preferences => Get<Preferences>();
		public dynamic PrimaryTextFrame { get => Get<object>(); set => Set((object)value); }
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
