// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EventListener : ModelObject
	{
		public dynamic EventType => Get<object>();
		public dynamic Handler => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
	}
}
