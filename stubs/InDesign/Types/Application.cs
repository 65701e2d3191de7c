// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Application : ModelObject
	{
		public Book ActiveBook { get => Get<Book>(); set => Set(value); }
		public object ActiveWindow { get => Get<object>(); set => Set(value); }
		public object AllCharacterStyles { get => Get<object>(); set => Set(value); }
		public object AllObjectStyles { get => Get<object>(); set => Set(value); }
		public object AllParagraphStyles { get => Get<object>(); set => Set(value); }
		public void ApplyShortcutSet(object arg1) => Record(nameof(ApplyShortcutSet));
		public Books Books { get => Get<Books>(); set => Set(value); }
		public idNothingEnum ChangeGlyphPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeGrepPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeObjectPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeTextPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public CharacterStyles CharacterStyles { get => Get<CharacterStyles>(); set => Set(value); }
		public Colors Colors { get => Get<Colors>(); set => Set(value); }
		public DocumentPreference DocumentPreferences { get => Get<DocumentPreference>(); set => Set(value); }
		public DocumentPresets DocumentPresets { get => Get<DocumentPresets>(); set => Set(value); }
		public Documents Documents { get => Get<Documents>(); set => Set(value); }
		public idNothingEnum FindChangeGrepOptions { get => Get<idNothingEnum>(); set => Set(value); }
		public object FindChangeObjectOptions { get => Get<object>(); set => Set(value); }
		public object FindChangeTextOptions { get => Get<object>(); set => Set(value); }
		public idNothingEnum FindGlyphPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public object FindGrepPreferences { get => Get<object>(); set => Set(value); }
		public object FindKeyStrings(string arg1) => Call<object>(nameof(FindKeyStrings));
		public idNothingEnum FindObjectPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public object FindTextPreferences { get => Get<object>(); set => Set(value); }
		public Fonts Fonts { get => Get<Fonts>(); set => Set(value); }
		public JPEGExportPreference JPEGExportPreferences { get => Get<JPEGExportPreference>(); set => Set(value); }
		public Libraries Libraries { get => Get<Libraries>(); set => Set(value); }
		public bool ModalState { get => Get<bool>(); set => Set(value); }
		public ObjectStyles ObjectStyles { get => Get<ObjectStyles>(); set => Set(value); }
		public PDFExportPreference PDFExportPreferences { get => Get<PDFExportPreference>(); set => Set(value); }
		public PDFPlacePreference PDFPlacePreferences { get => Get<PDFPlacePreference>(); set => Set(value); }
		public Panels Panels { get => Get<Panels>(); set => Set(value); }
		public ParagraphStyles ParagraphStyles { get => Get<ParagraphStyles>(); set => Set(value); }
		public void PublishTerminology(double arg1) => Record(nameof(PublishTerminology));
		public ScriptPreference ScriptPreferences { get => Get<ScriptPreference>(); set => Set(value); }
		public object Selection { get => Get<object>(); set => Set(value); }
		public Swatches Swatches { get => Get<Swatches>(); set => Set(value); }
		public TaggedTextExportPreference TaggedTextExportPreferences { get => Get<TaggedTextExportPreference>(); set => Set(value); }
		public TaggedTextImportPreference TaggedTextImportPreferences { get => Get<TaggedTextImportPreference>(); set => Set(value); }
		public TextDefault TextDefaults { get => Get<TextDefault>(); set => Set(value); }
		public TextPreference TextPreferences { get => Get<TextPreference>(); set => Set(value); }
		public TextVariables TextVariables { get => Get<TextVariables>(); set => Set(value); }
		public Tints Tints { get => Get<Tints>(); set => Set(value); }
		public string UserName { get => Get<string>(); set => Set(value); }
	}
}
