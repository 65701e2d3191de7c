// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Link : ModelObject
	{
		public object AssetID { get => Get<object>(); set => Set(value); }
		public object AssetURL { get => Get<object>(); set => Set(value); }
		public object Edited { get => Get<object>(); set => Set(value); }
		public object EditingState { get => Get<object>(); set => Set(value); }
		public object FilePath { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object LinkType { get => Get<object>(); set => Set(value); }
		public Links Links { get => Get<Links>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object Needed { get => Get<object>(); set => Set(value); }
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
		public string Size { get => Get<string>(); set => Set(value); }
		public idLinkStatus Status { get => Get<idLinkStatus>(); set => Set(value); }
		public void Update() => Record(nameof(Update));
		public object VersionState { get => Get<object>(); set => Set(value); }
	}
}
