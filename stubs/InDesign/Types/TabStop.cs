// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TabStop : ModelObject
	{
		public idTabStopAlignment Alignment { get => Get<idTabStopAlignment>(); set => Set(value); }
		public object AlignmentCharacter { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object Leader { get => Get<object>(); set => Set(value); }
		public object Position { get => Get<object>(); set => Set(value); }
	}
}
