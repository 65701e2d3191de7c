// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiTable : ModelObject
	{
		public dynamic BasedOnMojikumiSet => Get<object>();
		public string Name => Get<string>();
		public dynamic OverrideMojikumiAkiList => Get<object>();
	}
}
