// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TaggedTextImportPreference : ModelObject
	{
		public object RemoveTextFormatting { get => Get<object>(); set => Set(value); }
		public object StyleConflict { get => Get<object>(); set => Set(value); }
		public object UseTypographersQuotes { get => Get<object>(); set => Set(value); }
	}
}
