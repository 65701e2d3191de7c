// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Document : ModelObject
	{
		public dynamic ActiveLayer { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Returns the top-level paragraph style collection, while the host's version lists every
		/// paragraph style, including those inside style groups.
		/// </summary>
		public ParagraphStyles AllParagraphStyles => ParagraphStyles;
		public CJKGridPreference CJKGridPreferences => Get<CJKGridPreference>();
		public CharacterStyles CharacterStyles => Get<CharacterStyles>();
		public Colors Colors => Get<Colors>();
		public Conditions Conditions => Get<Conditions>();
		public bool Converted { get => Get<bool>(); set => Set(value); }
		public DocumentPreference DocumentPreferences => Get<DocumentPreference>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public Fonts Fonts => Get<Fonts>();
		public GridPreference GridPreferences => Get<GridPreference>();
		public Groups Groups => Get<Groups>();
		public dynamic Indexes { get => Get<object>(); set => Set((object)value); }
		public dynamic Languages { get => Get<object>(); set => Set((object)value); }
		public Layers Layers => Get<Layers>();
		public LayoutAdjustmentPreference LayoutAdjustmentPreferences => Get<LayoutAdjustmentPreference>();
		public LayoutWindows LayoutWindows => Get<LayoutWindows>();
		public Links Links => Get<Links>();
		/// <summary>
		/// Both arguments are ignored here, while the host loads master spreads from the given file
		/// and resolves name clashes by the given strategy.
		/// </summary>
		public void LoadMasters(string arg1, idGlobalClashResolutionStrategyForMasterPage arg2) => Record(nameof(LoadMasters));
		public void LoadSwatches(string arg1) => Record(nameof(LoadSwatches));
		public MarginPreference MarginPreferences => Get<MarginPreference>();
		public MasterSpreads MasterSpreads => Get<MasterSpreads>();
		public MojikumiUiPreference MojikumiUiPreferences => Get<MojikumiUiPreference>();
		public NamedGrids NamedGrids => Get<NamedGrids>();
		public MetadataPreference MetadataPreferences => Get<MetadataPreference>();
		public ObjectStyles ObjectStyles => Get<ObjectStyles>();
		public PageItems PageItems => Get<PageItems>();
		public Pages Pages => Get<Pages>();
		public ParagraphStyles ParagraphStyles => Get<ParagraphStyles>();
		public PreflightOption PreflightOptions => Get<PreflightOption>();
		public dynamic Sections { get => Get<object>(); set => Set((object)value); }
		public Spreads Spreads => Get<Spreads>();
		public Stories Stories => Get<Stories>();
		public StoryPreference StoryPreferences => Get<StoryPreference>();
		public dynamic StoryWindows { get => Get<object>(); set => Set((object)value); }
		public StrokeStyles StrokeStyles => Get<StrokeStyles>();
		public Swatches Swatches => Get<Swatches>();
		public TextDefault TextDefaults => Get<TextDefault>();
		public TextFramePreference TextFramePreferences => Get<TextFramePreference>();
		public TextFrames TextFrames => Get<TextFrames>();
		public TextPreference TextPreferences => Get<TextPreference>();
		public TextVariables TextVariables => Get<TextVariables>();
		public void Undo() => Record(nameof(Undo));
		public dynamic UndoHistory { get => Get<object>(); set => Set((object)value); }
		public dynamic UndoName { get => Get<object>(); set => Set((object)value); }
		public ViewPreference ViewPreferences => Get<ViewPreference>();
		public Windows Windows => Get<Windows>();
	}
}
