// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Page : ModelObject
	{
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public MasterSpread AppliedMaster { get => Get<MasterSpread>(); set => Set(value); }
		public dynamic AppliedSection => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Groups Groups => Get<Groups>();
		public MarginPreference MarginPreferences => Get<MarginPreference>();
		public dynamic MasterPageItems => Get<object>();
		public string Name => Get<string>();
		public PageItems PageItems => Get<PageItems>();
		public object Place(string arg1, double[] arg2, object arg3, bool arg4, bool arg5) => Call<object>(nameof(Place));
		public Preferences Preferences => Get<Preferences>();
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public idPageSideOptions Side => Get<idPageSideOptions>();
		public string SloppyPageIndex() => Call<string>(nameof(SloppyPageIndex));
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
