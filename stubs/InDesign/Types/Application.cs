// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Application : ModelObject
	{
		/// <summary>
		/// Gives typed access to the host application's collections and preferences through
		/// inherited Get; unlike the host, whose AllCharacterStyles, AllObjectStyles and
		/// AllParagraphStyles also reach styles inside style groups, these three return only the
		/// top-level collections.
		/// </summary>
		public dynamic AllCharacterStyles => CharacterStyles;
		public dynamic AllObjectStyles => ObjectStyles;
		public dynamic AllParagraphStyles => ParagraphStyles;
		/// <summary>
		/// The argument is ignored and only the call name is recorded, so no shortcuts change.
		/// </summary>
		public void ApplyShortcutSet(object arg1) => Record(nameof(ApplyShortcutSet));
		public Books Books => Get<Books>();
		public dynamic ChangeGlyphPreferences { get => Get<object>(); set => Set((object)value); }
		public dynamic ChangeGrepPreferences { get => Get<object>(); set => Set((object)value); }
		public dynamic ChangeObjectPreferences { get => Get<object>(); set => Set((object)value); }
		public dynamic ChangeTextPreferences { get => Get<object>(); set => Set((object)value); }
		public CharacterStyles CharacterStyles => Get<CharacterStyles>();
		public Colors Colors => Get<Colors>();
		public DocumentPreference DocumentPreferences => Get<DocumentPreference>();
		public DocumentPresets DocumentPresets => Get<DocumentPresets>();
		public Documents Documents => Get<Documents>();
		public dynamic FindChangeGrepOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic FindGlyphPreferences { get => Get<object>(); set => Set((object)value); }
		public dynamic FindObjectPreferences { get => Get<object>(); set => Set((object)value); }
		public Fonts Fonts => Get<Fonts>();
		public JPEGExportPreference JPEGExportPreferences => Get<JPEGExportPreference>();
		public Libraries Libraries => Get<Libraries>();
		public bool ModalState { get => Get<bool>(); set => Set(value); }
		public ObjectStyles ObjectStyles => Get<ObjectStyles>();
		public PDFExportPreference PDFExportPreferences => Get<PDFExportPreference>();
		public PDFPlacePreference PDFPlacePreferences => Get<PDFPlacePreference>();
		public Panels Panels => Get<Panels>();
		public ParagraphStyles ParagraphStyles => Get<ParagraphStyles>();
		/// <summary>
		/// The argument is ignored and only the call name is recorded, so no terminology files are
		/// written.
		/// </summary>
		public void PublishTerminology(double arg1) => Record(nameof(PublishTerminology));
		public ScriptPreference ScriptPreferences => Get<ScriptPreference>();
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
