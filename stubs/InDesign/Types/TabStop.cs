// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TabStop : ModelObject
	{
		public idTabStopAlignment Alignment { get => Get<idTabStopAlignment>(); set => Set(value); }
		public dynamic AlignmentCharacter { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic Leader { get => Get<object>(); set => Set((object)value); }
		public object Position { get => Get<object>(); set => Set(value); }
	}
}
