// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Page : ModelObject
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public PageItems AllPageItems { get => Get<PageItems>(); set => Set(value); }
		public MasterSpread AppliedMaster { get => Get<MasterSpread>(); set => Set(value); }
		public object AppliedSection { get => Get<object>(); set => Set(value); }
		public object Bounds { get => Get<object>(); set => Set(value); }
		public void Delete() => Record(nameof(Delete));
		public int DocumentOffset { get => Get<int>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public GraphicLines GraphicLines { get => Get<GraphicLines>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public MarginPreference MarginPreferences { get => Get<MarginPreference>(); set => Set(value); }
		public object MasterPageItems { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public object Place(string arg1, double[] arg2, object arg3, bool arg4, bool arg5) => Call<object>(nameof(Place));
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
		public idPageSideOptions Side { get => Get<idPageSideOptions>(); set => Set(value); }
		public string SloppyPageIndex() => Call<string>(nameof(SloppyPageIndex));
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
	}
}
