// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Condition : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic IndicatorColor => Get<object>();
		public dynamic IndicatorMethod => Get<object>();
		public string Name => Get<string>();
		public dynamic UnderlineIndicatorAppearance => Get<object>();
		public bool Visible { get => Get<bool>(); set => Set(value); }
	}
}
