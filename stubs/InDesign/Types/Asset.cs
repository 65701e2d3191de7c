// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Asset : ModelObject
	{
		public dynamic AssetType { get => Get<object>(); set => Set((object)value); }
		public dynamic Date { get => Get<object>(); set => Set((object)value); }
		public string Description { get => Get<string>(); set => Set(value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string Name { get => Get<string>(); set => Set(value); }
	}
}
