// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class FindChangeObjectOption : ModelObject
	{
		public bool IncludeFootnotes { get => Get<bool>(); set => Set(value); }
		public bool IncludeHiddenLayers { get => Get<bool>(); set => Set(value); }
		public bool IncludeLockedLayersForFind { get => Get<bool>(); set => Set(value); }
		public bool IncludeLockedStoriesForFind { get => Get<bool>(); set => Set(value); }
		public bool IncludeMasterPages { get => Get<bool>(); set => Set(value); }
	}
}
