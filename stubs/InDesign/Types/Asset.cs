// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Asset : ModelObject
	{
		public object AssetType { get => Get<object>(); set => Set(value); }
		public object Date { get => Get<object>(); set => Set(value); }
		public void Delete() => Record(nameof(Delete));
		public string Description { get => Get<string>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object PlaceAsset(Document arg1) => Call<object>(nameof(PlaceAsset));
		public void Select(idSelectionOptions arg1) => Record(nameof(Select));
	}
}
