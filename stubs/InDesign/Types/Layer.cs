// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Layer : ModelObject
	{
		public object AllGraphics => Get<object>();
		public object AllPageItems => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object GraphicLines => Get<object>();
		public Groups Groups => Get<Groups>();
		public object IgnoreWrap => Get<object>();
		public object Locked => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Polygons Polygons => Get<Polygons>();
		public object Printable => Get<object>();
		public Rectangles Rectangles => Get<Rectangles>();
		public object SplineItems => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
		public object Visible => Get<object>();
	}
}
