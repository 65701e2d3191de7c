// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Library : ModelObject
	{
		public Assets Assets => Get<Assets>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
	}
}
