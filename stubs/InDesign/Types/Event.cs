// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Event : ModelObject
	{
		public object Bubbles { get => Get<object>(); set => Set(value); }
		public object Cancelable { get => Get<object>(); set => Set(value); }
		public object CurrentTarget { get => Get<object>(); set => Set(value); }
		public object DefaultPrevented { get => Get<object>(); set => Set(value); }
		public object EventPhase { get => Get<object>(); set => Set(value); }
		public object EventType { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object PropagationStopped { get => Get<object>(); set => Set(value); }
		public object Target { get => Get<object>(); set => Set(value); }
		public object TimeStamp { get => Get<object>(); set => Set(value); }
	}
}
