// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Panel : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic Visible { get => Get<object>(); set => Set((object)value); }
	}
}
