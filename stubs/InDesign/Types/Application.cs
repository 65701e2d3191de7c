// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Application : ModelObject
	{
		public Book ActiveBook => Get<Book>();
		public dynamic ActiveWindow => Get<object>();
		public dynamic AllCharacterStyles => Get<object>();
		public dynamic AllObjectStyles => Get<object>();
		public dynamic AllParagraphStyles => Get<object>();
		public void ApplyShortcutSet(object arg1) => Record(nameof(ApplyShortcutSet));
		public Books Books => Get<Books>();
		public idNothingEnum ChangeGlyphPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeGrepPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeObjectPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public idNothingEnum ChangeTextPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public CharacterStyles CharacterStyles => Get<CharacterStyles>();
		public Colors Colors => Get<Colors>();
		public DocumentPreference DocumentPreferences => Get<DocumentPreference>();
		public DocumentPresets DocumentPresets => Get<DocumentPresets>();
		public Documents Documents => Get<Documents>();
		public idNothingEnum FindChangeGrepOptions { get => Get<idNothingEnum>(); set => Set(value); }
		public dynamic FindChangeObjectOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic FindChangeTextOptions { get => Get<object>(); set => Set((object)value); }
		public idNothingEnum FindGlyphPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public dynamic FindGrepPreferences { get => Get<object>(); set => Set((object)value); }
		public object FindKeyStrings(string arg1) => Call<object>(nameof(FindKeyStrings));
		public idNothingEnum FindObjectPreferences { get => Get<idNothingEnum>(); set => Set(value); }
		public dynamic FindTextPreferences { get => Get<object>(); set => Set((object)value); }
		public Fonts Fonts => Get<Fonts>();
		public JPEGExportPreference JPEGExportPreferences => Get<JPEGExportPreference>();
		public Libraries Libraries => Get<Libraries>();
		public bool ModalState => Get<bool>();
		public ObjectStyles ObjectStyles => Get<ObjectStyles>();
		public PDFExportPreference PDFExportPreferences => Get<PDFExportPreference>();
		public PDFPlacePreference PDFPlacePreferences => Get<PDFPlacePreference>();
		public Panels Panels => Get<Panels>();
		public ParagraphStyles ParagraphStyles => Get<ParagraphStyles>();
		public void PublishTerminology(double arg1) => Record(nameof(PublishTerminology));
		public ScriptPreference ScriptPreferences => Get<ScriptPreference>();
		public dynamic Selection => Get<object>();
		public Swatches Swatches => Get<Swatches>();
		public TaggedTextExportPreference TaggedTextExportPreferences => Get<TaggedTextExportPreference>();
		public TaggedTextImportPreference TaggedTextImportPreferences => Get<TaggedTextImportPreference>();
		public TextDefault TextDefaults => Get<TextDefault>();
		public TextPreference TextPreferences => Get<TextPreference>();
		public TextVariables TextVariables => Get<TextVariables>();
		public Tints Tints => Get<Tints>();
		public string UserName { get => Get<string>(); set => Set(value); }
	}
}
