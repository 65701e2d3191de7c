// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Layer : ModelObject
	{
		public Objects AllGraphics => Get<Objects>();
		public Objects AllPageItems => Get<Objects>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic GraphicLines => Get<object>();
		public Groups Groups => Get<Groups>();
		public dynamic IgnoreWrap => Get<object>();
		public dynamic Locked => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems => Get<PageItems>();
		public Polygons Polygons => Get<Polygons>();
		public dynamic Printable => Get<object>();
		public Rectangles Rectangles => Get<Rectangles>();
		public dynamic SplineItems => Get<object>();
		public TextFrames TextFrames => Get<TextFrames>();
		public dynamic Visible => Get<object>();
	}
}
