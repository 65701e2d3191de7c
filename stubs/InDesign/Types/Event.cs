// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Event : ModelObject
	{
		public object Bubbles => Get<object>();
		public object Cancelable => Get<object>();
		public object CurrentTarget => Get<object>();
		public object DefaultPrevented => Get<object>();
		public object EventPhase => Get<object>();
		public object EventType => Get<object>();
		public object PropagationStopped => Get<object>();
		public object Target => Get<object>();
		public object TimeStamp => Get<object>();
	}
}
