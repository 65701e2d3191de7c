// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Layer : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public GraphicLines GraphicLines => Get<GraphicLines>();
		public Groups Groups => Get<Groups>();
		public dynamic IgnoreWrap { get => Get<object>(); set => Set((object)value); }
		public dynamic Locked { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Polygons Polygons => Get<Polygons>();
		public dynamic Printable { get => Get<object>(); set => Set((object)value); }
		public Rectangles Rectangles => Get<Rectangles>();
		public dynamic SplineItems { get => Get<object>(); set => Set((object)value); }
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic Visible { get => Get<object>(); set => Set((object)value); }
	}
}
