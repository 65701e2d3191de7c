// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Spread : ModelObject
	{
		/// <summary>
		/// Guides can be set in this stub, though the host exposes guides as a read-only
		/// collection.
		/// </summary>
		public dynamic AllowPageShuffle { get => Get<object>(); set => Set((object)value); }
		public MasterSpread AppliedMaster { get => Get<MasterSpread>(); set => Set(value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Groups Groups => Get<Groups>();
		public dynamic Guides { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Pages Pages => Get<Pages>();
		public Polygons Polygons => Get<Polygons>();
		public Preferences Preferences => Get<Preferences>();
		public Rectangles Rectangles => Get<Rectangles>();
		public TextFrames TextFrames => Get<TextFrames>();
	}
}
