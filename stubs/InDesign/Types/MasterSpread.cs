// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MasterSpread : ModelObject
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public object AppliedMaster { get => Get<object>(); set => Set(value); }
		public object BaseName { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object Guides { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object NamePrefix { get => Get<object>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Pages Pages { get => Get<Pages>(); set => Set(value); }
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
		public object PrimaryTextFrame { get => Get<object>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
	}
}
