// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Panel : ModelObject
	{
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object Selection { get => Get<object>(); set => Set(value); }
		public object Visible { get => Get<object>(); set => Set(value); }
	}
}
