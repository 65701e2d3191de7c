/*
 * Declares the option sets the publishing code uses for page headers, text composers, copy-fitting
 * adjustments, diglot layout, captions and layout behaviour switches. Most members have explicit
 * numbers, so those values do not depend on the order of the members.
 */
namespace PublishingAssistant
{
    public enum FirstPageHeadersOptions
    {
        NoHeaders = 0,
        NormalHeaders = 1,
        FooterPageNumber = 2,
    }

    public enum ComposerEnum
    {
        Adobe = 0,
        World_Ready = 1,
        Japanese = 2,
    }

    /// <summary>
    /// Shrink, expand and reset actions in groups for paragraph (0–2), column (3–6) and page
    /// (7–10); the two height resets close the column and page groups.
    /// </summary>
    public enum AdjustTextTypes
    {
        ShrinkPara = 0,
        ExpandPara = 1,
        ResetPara = 2,
        ShrinkCol = 3,
        ExpandCol = 4,
        ResetCol = 5,
        ResetColHeight = 6,
        ShrinkPage = 7,
        ExpandPage = 8,
        ResetPage = 9,
        ResetPageColsHeight = 10,
    }

    public enum FitAdjustmentMethodology
    {
        None = 0,
        Margins = 1,
        MarginTop = 2,
        MarginBottom = 3,
        LineSize = 4,
        SpaceBetweenHeaderAndBody = 5,
        MarginsAndSpaceBetween = 6,
        TopMarginAndSpaceBetween = 7,
        BottomMarginAndSpaceBetween = 8,
    }

    /// <summary>
    /// None and Both follow Width and Height, so the two single axes keep the values 0 and 1.
    /// </summary>
    public enum Dimension
    {
        Width = 0,
        Height = 1,
        None = 2,
        Both = 3,
    }

    public enum CaptionState
    {
        /// <summary>
        /// Only Empty has an explicit value; Hidden, Shown and None follow as 1, 2 and 3.
        /// </summary>
        Empty = 0,
        Hidden,
        Shown,
        None,
    }

    /// <summary>
    /// No explicit values here, so each member's number is its position from 0, and inserting a
    /// member renumbers the ones after it.
    /// </summary>
    public enum DevelopmentOption
    {
        MoveDiglotBodyFrameBottoms,
        AdvanceAfterSuccessfulValidate,
        CreateTextFrameTextVariables,
        SkipNoteFrameResize,
        UseTextFrameVariablesForHeaders,
    }

    public enum DGCols
    {
        DGNone = 0,
        DGPrimary = 1,
        DGSecondary = 2,
        NoIP = 3, // no insertion point to tell the column (DGDocument then takes both)
    }

    /// <summary>
    /// Each change has a fixed number from 0 to 39. Members are listed in that order, so the next
    /// one would take 40.
    /// </summary>
    public enum BreakingChangesEnum
    {
        TableSpaceBefore = 0,
        BodyFramePlacement = 1,
        IllustrationBaseLine = 2,
        Honour2023Indents = 3,
        IllustrationReferenceOnlyWithCaption = 4,
        OverrideCallers = 5,
        CallerFontFamily = 6,
        CallerFontFamily2 = 7,
        SingleColumnNotesWithoutRule = 8,
        CallerFontFamily3 = 9,
        PublishableVerses = 10,
        RestrictObjectStylesMaster = 11,
        BodyObjectStyleUnfixedWidth = 12,
        DefaultBodyLeadingValue = 13,
        FirstPageHeaders = 14,
        LeftCenterRightCapital = 15,
        FixedHeightNotEmbox = 16,
        TitleMainLeading = 17,
        GutterRuleOffsets = 18,
        InlineChapters = 19,
        BookNameChapterSpace = 20,
        OverlappingCustomFrames = 21,
        Separators = 22,
        Superscripts = 23,
        RubyWorkAround = 24,
        DisableColumnTopExtraSpace = 25,
        NoMojiRuby = 26,
        SectionDefaultShell = 27,
        UnfilledPageGutterRule = 28,
        AppendedBookIllustrations = 29,
        FixIntroductionFrameSize = 30,
        NewObjectStyle = 31,
        IllustrationsInSidebars = 32,
        LeaveSpacesInCharacterStyles = 33,
        DiglotIntroRule = 34,
        SnugFrameBottom = 35,
        RespectMoreVersification = 36,
        NoteEndSpace = 37,
        SkipCJKVsp = 38, 
        SkipFootnoteReferenceSpace = 39,
    }

    /// <summary>
    /// When CJK documents may be set horizontally or vertically
    /// </summary>
    public enum CJKLayoutEnum
    {
        Horizontal = 0x686F727A,
        Vertical = 0x76657274,
    }
    public enum DiglotRunningHeaderSources
    {
        /// <summary>
        /// Numbering starts at 1, so the default value 0 matches no named member.
        /// </summary>
        PrimaryText = 1,
        SecondaryText = 2,
        TextInPageOutsideColumn = 3,
    }

    public enum DiglotColumnLayouts
    {
        /// <summary>
        /// Numbering starts at 1, so the default value 0 matches no named member here either.
        /// </summary>
        PrimaryTextInLeftColumn = 1,
        PrimaryTextInOutsideColumn = 2,

    }

}
