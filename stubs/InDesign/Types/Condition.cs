// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Condition : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic IndicatorColor { get => Get<object>(); set => Set((object)value); }
		public dynamic IndicatorMethod { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic UnderlineIndicatorAppearance { get => Get<object>(); set => Set((object)value); }
	}
}
