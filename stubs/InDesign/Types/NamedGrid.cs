// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NamedGrid : ModelObject
	{
		public GridDataInformation GridData => Get<GridDataInformation>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Preferences Preferences => Get<Preferences>();
	}
}
