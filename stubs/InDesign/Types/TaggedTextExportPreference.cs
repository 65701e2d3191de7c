// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TaggedTextExportPreference : ModelObject
	{
		public idTagTextExportCharacterSet CharacterSet { get => Get<idTagTextExportCharacterSet>(); set => Set(value); }
		public idTagTextForm TagForm { get => Get<idTagTextForm>(); set => Set(value); }
	}
}
