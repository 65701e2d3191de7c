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
		public string FilePath => Get<string>();
		public string FullName => Get<string>();
		public string Name => Get<string>();
		public Asset Store(object arg1) => Call<Asset>(nameof(Store));
	}
}
