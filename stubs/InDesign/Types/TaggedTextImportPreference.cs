// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TaggedTextImportPreference : ModelObject
	{
		public bool RemoveTextFormatting { get => Get<bool>(); set => Set(value); }
		public idStyleConflict StyleConflict { get => Get<idStyleConflict>(); set => Set(value); }
		public bool UseTypographersQuotes { get => Get<bool>(); set => Set(value); }
	}
}
