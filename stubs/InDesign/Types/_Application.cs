// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class _Application : ModelObject
	{
		public void Activate() => Record(nameof(Activate));
		public Document ActiveDocument { get => Get<Document>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public ScriptPreference ScriptPreferences { get => Get<ScriptPreference>(); set => Set(value); }
		public string Version { get => Get<string>(); set => Set(value); }
	}
}
