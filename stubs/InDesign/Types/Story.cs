// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Story : TextRange
	{
		public Changes Changes => Get<Changes>();
		public string Name { get => Get<string>(); set => Set(value); }
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public bool TrackChanges { get => Get<bool>(); set => Set(value); }
	}
}
