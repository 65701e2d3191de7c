// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiTable : ModelObject
	{
		public object BasedOnMojikumiSet { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object OverrideMojikumiAkiList { get => Get<object>(); set => Set(value); }
	}
}
