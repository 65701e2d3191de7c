/*
 * Declares the shared enumerations for composer choice, caption state, text and fit adjustments,
 * CJK layout, dimensions, development switches, breaking-change flags, diglot layout and
 * first-page headers; the file holds only these value sets and no logic.
 */
using System;
using SIL.Reporting;
using SIL.WritingSystems;
using InDesignDoc;
using SIL.IO;
using static System.FormattableString;
using SIL.PublishingSolution;
using static InDesignDoc.InDesign;
using static InDesignDoc.Color;
using static InDesignDoc.Common;

namespace PublishingAssistant
{
    public enum ComposerEnum
    {
        Adobe = 0,
        World_Ready = 1,
        Japanese = 2,
    }
    public enum CaptionState
    {
        Empty,
        Hidden,
        Shown,
        None,
    }
    /// <summary>
    /// Type of text adjustments that we can make to a paragraph.
    /// </summary>
    public enum AdjustTextTypes
    {
        ShrinkPara,
        ExpandPara,
        ResetPara,
        ShrinkCol,
        ExpandCol,
        ResetCol,
        ResetColHeight,
        ShrinkPage,
        ExpandPage,
        ResetPage,
        ResetPageColsHeight
    };
    public enum CJKLayoutEnum
    {
        /// <summary>
        /// Each value packs four characters into one 32-bit int, first character in the top byte:
        /// 'h','o','r','z' give 0x68,0x6F,0x72,0x7A, so Horizontal is 0x686F727A and Vertical is
        /// 0x76657274.
        /// </summary>
        Horizontal = ('h' << 24) + ('o' << 16) + ('r' << 8) + 'z',
        Vertical = ('v' << 24) + ('e' << 16) + ('r' << 8) + 't',
    }
    public enum Dimension
    {
        /// <summary>
        /// Width is 0, so a default Dimension means Width rather than None.
        /// </summary>
        Width,
        Height,
        None,
        Both
    }
    /// <summary>
    /// Enumerate the different adjustment methodologies used when trying to re-fit a paragraph.
    /// </summary>
    public enum FitAdjustmentMethodology
    {
        None,
        Margins,
        MarginTop,
        MarginBottom,
        LineSize,
        SpaceBetweenHeaderAndBody,
        MarginsAndSpaceBetween,
        TopMarginAndSpaceBetween,
        BottomMarginAndSpaceBetween
    };
    public enum DevelopmentOption
    {
        MoveDiglotBodyFrameBottoms,
        AdvanceAfterSuccessfulValidate,
        CreateTextFrameTextVariables,
        SkipNoteFrameResize,
        UseTextFrameVariablesForHeaders,
    };
    public enum BreakingChangesEnum
    {
        /// <summary>
        /// Members take implicit positional values starting at 0, so inserting or reordering a
        /// member changes the number of every later member; append new flags at the end.
        /// </summary>
        TableSpaceBefore,
        BodyFramePlacement,
        IllustrationBaseLine,
        Honour2023Indents,
        IllustrationReferenceOnlyWithCaption,
        OverrideCallers,
        CallerFontFamily,
        CallerFontFamily2,
        SingleColumnNotesWithoutRule,
        CallerFontFamily3,
        PublishableVerses,
        RestrictObjectStylesMaster,
        BodyObjectStyleUnfixedWidth,
        DefaultBodyLeadingValue,
        FirstPageHeaders,
        LeftCenterRightCapital,
        FixedHeightNotEmbox,
        TitleMainLeading,
        GutterRuleOffsets,
        InlineChapters,
        BookNameChapterSpace,
        OverlappingCustomFrames,
        Separators,
        Superscripts,
        RubyWorkAround,
        DisableColumnTopExtraSpace,
        NoMojiRuby,
        SectionDefaultShell,
        UnfilledPageGutterRule,
        AppendedBookIllustrations,
        FixIntroductionFrameSize,
        NewObjectStyle,
        IllustrationsInSidebars,
        LeaveSpacesInCharacterStyles,
        DiglotIntroRule,
        SnugFrameBottom,
        RespectMoreVersification,
        NoteEndSpace,
        SkipCJKVsp,
        SkipFootnoteReferenceSpace
    };
    public enum DiglotRunningHeaderSources
    {
        /// <summary>
        /// Numbering starts at 1, so default(DiglotRunningHeaderSources), which is 0, matches no
        /// named member.
        /// </summary>
        PrimaryText = 1,
        SecondaryText = 2,
        TextInPageOutsideColumn = 3
    };
    public enum DiglotColumnLayouts
    {
        /// <summary>
        /// Numbering starts at 1, so a zero value matches no named member here either.
        /// </summary>
        PrimaryTextInLeftColumn = 1,
        PrimaryTextInOutsideColumn = 2
    };
    public enum DGCols
    {
        /// <summary>
        /// Unlike the two diglot enums above, zero is named here, so default(DGCols) is DGNone.
        /// </summary>
        DGNone = 0,
        DGPrimary = 1,
        DGSecondary = 2,
    }
    public enum FirstPageHeadersOptions
    {
        NoHeaders,
        NormalHeaders,
        FooterPageNumber
    };
}
