// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class EventListener : ModelObject
	{
		public dynamic EventType { get => Get<object>(); set => Set((object)value); }
		public dynamic Handler { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
	}
}
