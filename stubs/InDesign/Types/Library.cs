// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Library : ModelObject
	{
		public Assets Assets => Get<Assets>();
		public void Close() => Record(nameof(Close));
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string FilePath { get => Get<string>(); set => Set(value); }
		public string FullName { get => Get<string>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public Asset Store(object arg1) => Call<Asset>(nameof(Store));
	}
}
