// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Link : ModelObject
	{
		public dynamic AssetID { get => Get<object>(); set => Set((object)value); }
		public dynamic AssetURL { get => Get<object>(); set => Set((object)value); }
		public dynamic Edited { get => Get<object>(); set => Set((object)value); }
		public dynamic EditingState { get => Get<object>(); set => Set((object)value); }
		public dynamic FilePath { get => Get<object>(); set => Set((object)value); }
		public dynamic LinkType { get => Get<object>(); set => Set((object)value); }
		public Links Links => Get<Links>();
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic Needed { get => Get<object>(); set => Set((object)value); }
		public Preferences Preferences => Get<Preferences>();
		public string Size { get => Get<string>(); set => Set(value); }
		public idLinkStatus Status { get => Get<idLinkStatus>(); set => Set(value); }
		/// <summary>
		/// Only the call is recorded and Status keeps its stored value, unlike the host, where
		/// updating refreshes the link and its status.
		/// </summary>
		public void Update() => Record(nameof(Update));
		public dynamic VersionState { get => Get<object>(); set => Set((object)value); }
	}
}
