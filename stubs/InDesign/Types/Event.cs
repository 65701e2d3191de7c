// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Event : ModelObject
	{
		/// <summary>
		/// All of these are settable in this stub, while the host's event properties are read-only.
		/// </summary>
		public dynamic Bubbles { get => Get<object>(); set => Set((object)value); }
		public dynamic Cancelable { get => Get<object>(); set => Set((object)value); }
		public dynamic CurrentTarget { get => Get<object>(); set => Set((object)value); }
		public dynamic DefaultPrevented { get => Get<object>(); set => Set((object)value); }
		public dynamic EventPhase { get => Get<object>(); set => Set((object)value); }
		public dynamic EventType { get => Get<object>(); set => Set((object)value); }
		public dynamic PropagationStopped { get => Get<object>(); set => Set((object)value); }
		public dynamic Target { get => Get<object>(); set => Set((object)value); }
		public dynamic TimeStamp { get => Get<object>(); set => Set((object)value); }
	}
}
