// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Document : ModelObject
	{
		public object ActiveLayer { get => Get<object>(); set => Set(value); }
		public EventListener AddEventListener(string arg1, string arg2, bool arg3) => Call<EventListener>(nameof(AddEventListener));
		public Graphics AllGraphics { get => Get<Graphics>(); set => Set(value); }
		public PageItems AllPageItems { get => Get<PageItems>(); set => Set(value); }
		public ParagraphStyles AllParagraphStyles { get => Get<ParagraphStyles>(); set => Set(value); }
		public CJKGridPreference CJKGridPreferences { get => Get<CJKGridPreference>(); set => Set(value); }
		public CharacterStyles CharacterStyles { get => Get<CharacterStyles>(); set => Set(value); }
		public Colors Colors { get => Get<Colors>(); set => Set(value); }
		public Conditions Conditions { get => Get<Conditions>(); set => Set(value); }
		public bool Converted { get => Get<bool>(); set => Set(value); }
		public DocumentPreference DocumentPreferences { get => Get<DocumentPreference>(); set => Set(value); }
		public void EnsureLayerExists(string arg1, bool arg2) => Record(nameof(EnsureLayerExists));
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public void Export(idExportFormat arg1, string arg2) => Record(nameof(Export));
		public Fonts Fonts { get => Get<Fonts>(); set => Set(value); }
		public GridPreference GridPreferences { get => Get<GridPreference>(); set => Set(value); }
		public Groups Groups { get => Get<Groups>(); set => Set(value); }
		public void ImportStyles(idImportFormat arg1, string arg2, idGlobalClashResolutionStrategy arg3) => Record(nameof(ImportStyles));
		public int Index { get => Get<int>(); set => Set(value); }
		public object Indexes { get => Get<object>(); set => Set(value); }
		public object Languages { get => Get<object>(); set => Set(value); }
		public Layers Layers { get => Get<Layers>(); set => Set(value); }
		public LayoutWindows LayoutWindows { get => Get<LayoutWindows>(); set => Set(value); }
		public Links Links { get => Get<Links>(); set => Set(value); }
		public void LoadMasters(string arg1, idGlobalClashResolutionStrategyForMasterPage arg2) => Record(nameof(LoadMasters));
		public void LoadSwatches(string arg1) => Record(nameof(LoadSwatches));
		public MarginPreference MarginPreferences { get => Get<MarginPreference>(); set => Set(value); }
		public MasterSpreads MasterSpreads { get => Get<MasterSpreads>(); set => Set(value); }
		public MetadataPreference MetadataPreferences { get => Get<MetadataPreference>(); set => Set(value); }
		public ObjectStyles ObjectStyles { get => Get<ObjectStyles>(); set => Set(value); }
		public PageItems PageItems { get => Get<PageItems>(); set => Set(value); }
		public Pages Pages { get => Get<Pages>(); set => Set(value); }
		public ParagraphStyles ParagraphStyles { get => Get<ParagraphStyles>(); set => Set(value); }
		public PreflightOption PreflightOptions { get => Get<PreflightOption>(); set => Set(value); }
		public void RemoveEventListener(string arg1, string arg2) => Record(nameof(RemoveEventListener));
		public void RepeatedlySave() => Record(nameof(RepeatedlySave));
		public object Sections { get => Get<object>(); set => Set(value); }
		public void Select(object arg1, idSelectionOptions arg2) => Record(nameof(Select));
		public object Selection { get => Get<object>(); set => Set(value); }
		public void SetDefaultParaDirection(object arg1) => Record(nameof(SetDefaultParaDirection));
		public Spreads Spreads { get => Get<Spreads>(); set => Set(value); }
		public Stories Stories { get => Get<Stories>(); set => Set(value); }
		public StoryPreference StoryPreferences { get => Get<StoryPreference>(); set => Set(value); }
		public object StoryWindows { get => Get<object>(); set => Set(value); }
		public StrokeStyles StrokeStyles { get => Get<StrokeStyles>(); set => Set(value); }
		public Swatches Swatches { get => Get<Swatches>(); set => Set(value); }
		public TextDefault TextDefaults { get => Get<TextDefault>(); set => Set(value); }
		public TextFramePreference TextFramePreferences { get => Get<TextFramePreference>(); set => Set(value); }
		public TextFrames TextFrames { get => Get<TextFrames>(); set => Set(value); }
		public TextPreference TextPreferences { get => Get<TextPreference>(); set => Set(value); }
		public TextVariables TextVariables { get => Get<TextVariables>(); set => Set(value); }
		public void Undo() => Record(nameof(Undo));
		public object UndoHistory { get => Get<object>(); set => Set(value); }
		public object UndoName { get => Get<object>(); set => Set(value); }
		public ViewPreference ViewPreferences { get => Get<ViewPreference>(); set => Set(value); }
		public Windows Windows { get => Get<Windows>(); set => Set(value); }
		public object[] ZeroPoint { get => Get<object[]>(); set => Set(value); }
	}
}
