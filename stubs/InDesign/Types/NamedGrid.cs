// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NamedGrid : ModelObject
	{
		public object GridData { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
	}
}
