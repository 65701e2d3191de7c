// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Event : ModelObject
	{
		public dynamic Bubbles => Get<object>();
		public dynamic Cancelable => Get<object>();
		public dynamic CurrentTarget => Get<object>();
		public dynamic DefaultPrevented => Get<object>();
		public dynamic EventPhase => Get<object>();
		public dynamic EventType => Get<object>();
		public dynamic PropagationStopped => Get<object>();
		public dynamic Target => Get<object>();
		public dynamic TimeStamp => Get<object>();
	}
}
