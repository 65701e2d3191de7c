// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Link : ModelObject
	{
		public dynamic AssetID => Get<object>();
		public dynamic AssetURL => Get<object>();
		public dynamic Edited => Get<object>();
		public dynamic EditingState => Get<object>();
		public dynamic FilePath => Get<object>();
		public dynamic LinkType => Get<object>();
		public Links Links => Get<Links>();
		public string Name => Get<string>();
		public dynamic Needed => Get<object>();
		public Preferences Preferences => Get<Preferences>();
		public string Size => Get<string>();
		public idLinkStatus Status => Get<idLinkStatus>();
		public void Update() => Record(nameof(Update));
		public dynamic VersionState => Get<object>();
	}
}
