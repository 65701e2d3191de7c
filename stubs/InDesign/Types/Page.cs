// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Page : ModelObject
	{
		public MasterSpread AppliedMaster { get => Get<MasterSpread>(); set => Set(value); }
		public dynamic AppliedSection { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Groups Groups => Get<Groups>();
		public MarginPreference MarginPreferences => Get<MarginPreference>();
		/// <summary>
		/// The host exposes this list read-only, but this stub lets it be set.
		/// </summary>
		public dynamic MasterPageItems { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Preferences Preferences => Get<Preferences>();
		/// <summary>
		/// The host exposes this collection read-only, but this stub also accepts a setter.
		/// </summary>
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public idPageSideOptions Side { get => Get<idPageSideOptions>(); set => Set(value); }
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
