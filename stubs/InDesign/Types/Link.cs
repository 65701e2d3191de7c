// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Link : ModelObject
	{
		public object AssetID => Get<object>();
		public object AssetURL => Get<object>();
		public object Edited => Get<object>();
		public object EditingState => Get<object>();
		public object FilePath => Get<object>();
		public object LinkType => Get<object>();
		public Links Links => Get<Links>();
		public string Name => Get<string>();
		public object Needed => Get<object>();
		public Preferences Preferences => Get<Preferences>();
		public string Size => Get<string>();
		public idLinkStatus Status => Get<idLinkStatus>();
		public void Update() => Record(nameof(Update));
		public object VersionState => Get<object>();
	}
}
