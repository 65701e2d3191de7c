// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Layer : ModelObject
	{
		public object AllGraphics { get => Get<object>(); set => Set(value); }
		public object AllPageItems { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object GraphicLines { get => Get<object>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public object IgnoreWrap { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object Locked { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Polygons Polygons { get => Get<Polygons>(); set => Set(value); }
		public object Printable { get => Get<object>(); set => Set(value); }
		public Rectangles Rectangles { get => Get<Rectangles>(); set => Set(value); }
		public object SplineItems { get => Get<object>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public object Visible { get => Get<object>(); set => Set(value); }
	}
}
