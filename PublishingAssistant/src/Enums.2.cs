/*
 * Gathers the enumerations shared across the program for job setup, job results, layout, measuring
 * units, application releases and setting keys. Most members use implicit numbering, where each
 * member is one more than the one before, so the declared order fixes their numbers. A few enums
 * pin their values explicitly, and JobResultTypes is a bit-flag set meant to be combined.
 */
using System;
using System.Linq;

namespace PublishingAssistant
{
	public enum JobCreatedTypes
    {
		/// <summary>
		/// Unknown is pinned to 0, so a default or unset value reads as Unknown; PA2 through PA7
		/// then take 1 through 6.
		/// </summary>
		Unknown = 0,
		PA2,
		PA3,
		PA4,
		PA5,
		PA6,
		PA7
    };

    public enum RepositoryErrorEnum
    {
        /// <summary>
        /// None is 0, so a default value means no error; the four failure kinds follow as 1 to 4.
        /// </summary>
        None = 0,
        RemoteMissing,
        RemoteCorrupted,
        LocalMissing,
        LocalCorrupted
    }
    /// <summary>
    /// The result of a PublishingAssistant update of the JobSettings.xml file
    /// Note that these are flags for when both UserCancelled and NoProblem are
    /// returned by multiple job results.
    /// </summary>
    [Flags]
    public enum JobResultTypes
    {
        /// <summary>
        /// Nothing is 0 and so has no bit set; HasFlag(Nothing) is true for every value, so test
        /// for it with == instead.
        /// </summary>
        Nothing = 0,
        /// <summary>
        /// Each member from here on is a distinct power of two, so results from several jobs
        /// combine with |. For example, UserCancelled | NoProblem gives 3, which equals neither
        /// member and must be tested bit by bit with &amp;.
        /// </summary>
        UserCancelled = 1,
        NoProblem = 2,
        TaggedTextFailed = 4,
        IdCreateFailed = 8,
        AdjustFailed = 16,
        OverwritesRefused = 32,
        CreateFinished = 64
    }

	public enum JobTypes
    {
		Standard = 0,
		CJKGrid,
		CustomLayoutStandard,
        CustomLayoutExtended
    }

	/// <summary>
	/// The "type" of book being exported. Original caller
	/// used Book.BoundLocation media.
	/// </summary>
	public enum BookBinding
	{
		/// <summary>
		/// NoBook is declared first and so is 0, which makes it the default value.
		/// </summary>
		NoBook,  // used for images where the binding doesn't matter
		Front,
		Back,
	}

	public enum UserActionType
	{
		Adjust,
		PlaceNotes,
		Unspecified,
	};

	public enum LibraryType
    {
		Used,
		Available,
		None
    };

	public enum SBCategoryImageTypes
    {
		None,
		AboveNote,
		Inline,
		Frame,
		Page
    }

	public enum MeasuringUnits
	{
		/// <summary>
		/// Every member has an explicit value, so reordering or adding members changes no existing
		/// number.
		/// </summary>
		MuPoints = 2054188905,
		MuPicas = 2054187363,
		MuMillimeters = 2053991795,
		MuCentimeters = 2053336435,
		MuInches = 2053729891,
		MuInchesDecimal = 2053729892,
		MuCiceros = 2053335395,
		MuCustom = 1131639917,
		MuAgates = 2051106676,
		MuAmericanPoints = 1514238068,
		MuBai = 2051170665,
		MuHa = 1516790048,
		MuMils = 2051893612,
		MuPercent = 1111,
		MuEm = 2222,
		MuLines = 2800,
		MuRulerUnits = 3333,
		MuNone = 4444,
		MuDegrees = 5555,
		MuPerMille = 6666,
	}

	public enum NoteFrameStylesEnum
	{
		/// <summary>
		/// Numbering starts at 1, so the remaining styles are 2 to 6, and
		/// default(NoteFrameStylesEnum), which is 0, matches no member.
		/// </summary>
		Nf1ColPageWide = 1,
		Nf2ColPageWide,
		NfInsideCol,
		NfOutsideCol,
		NfLeftCol,
		NfRightCol
	}

	public enum SpecType
    {
		Measurement = 0,
		YesNo,
		Number,
		String,
		FontFamily,
		FontStyle,
		Unvalidatable, // script names validated by ScriptRepository
		Calculated // e.g., script name derived from a locale, read-only
	}

	public enum SubmissionContentTypeEnum
    {
		Inside,
		Cover,
		InsidePDF,
		CoverPDF,
		CoverJPG,
		Backup
	}

	public enum SharedSetType
	{
		JobSettings,
		Styles,
		Changes,
		Always,
		Document
	}

	public enum SharedDocumentStatus
	{
		Added,
		Removed,
		Modified,
		Unchanged
	}

	public enum BreakingChangesEnum
	{
		/// <summary>
		/// None is 0 and MergeBorders is 1; members are passed to
		/// IDocPreferences.BreakingChangeValue to ask whether that change is enabled for a
		/// document.
		/// </summary>
		None = 0,
		MergeBorders
	}

	public enum ThreadingActionType
	{
		Thread,
		Unthread
	}

	public enum NoteRenumberingOptions
	{
		Original,
		Book,
		Chapter,
		Page,
		HideCallers
	}

	/// <summary>
	/// enum used to provide an index into the ImportAndPlaceOptions.IllustrationContext array
	/// of modes telling where an illustration can be placed.
	/// </summary>
	public enum IllustrationContext
    {
		/// <summary>
		/// The pinned values keep each array index fixed; renumbering a member would make it read a
		/// different slot.
		/// </summary>
		Page = 0,
		ESBNote = 1,
		EFNote = 2,
		None = 3
    };

	public enum IllustrationSize
    {
		Col = 0,
		Span
	}

	[NetLoc.Localize]
	public enum JobRoles
	{
		/// <summary>
		/// With no explicit values, Administrator is 0 and so is the default role.
		/// </summary>
		Administrator,
		Typesetter,
		Observer
	}

	public enum JobSpecificationsState
	{
		DiglotPrimary,
		DiglotSecondary,
		Normal
	}

	public enum GluePositionTypes
	{
		GpGlueToFrameAbove,
		GpGlueToPageTop,
		GpGlueToFrameBelow,
		GpGlueToPageBottom,
		GpGlueToExistingFrameTop,
		GpGlueToExistingFrameBottom
	}

	public enum GrowDirectionTypes
	{
		/// <summary>
		/// GdUp is 1 and GdDown is 2, so 0, the default, is neither direction.
		/// </summary>
		GdUp = 1,
		GdDown = 2
	}

	public enum DuplicateImageSelection
	{
		OwningFolder,
		Shared
	}

	public enum PA40UpgradeToLibrariesTypes
	{
		DoNotKnow,
		DoNotUpgrade,
		AlwaysUpgrade
	}

	public enum IDRegions
	{
		None = 0,
		Roman,
		ME,
		CJK
	}

	public enum IDReleases
	{
		/// <summary>
		/// None is 0 and Default is 1, then each release is one more than the last, for example CS2
		/// is 3; inserting a release shifts the number of every release after it.
		/// </summary>
		None = 0,
		Default,
		Common,
		CS2,
		CS3,
		CS4,
		CS5,
		CS55,
		CS6,
		CCv9,
		CC2014,
		CC2015,
		CC2017,
		CC2018,
		CC2019,
		ID2020,
		ID2021,
		ID2022,
		ID2023,
		ID2024,
		ID2025,
		ID2026
	}

	public enum PageTypeClass
	{
		/// <summary>
		/// Numbering starts at 1, so Diglot is 2 and Cover is 6, and 0 matches no class.
		/// </summary>
		BasicBible = 1,
		Diglot,
		VerticalBible,
		StudyBible,
		Concordance,
		Cover
	}

	public enum PyResultTypes
	{
		/// <summary>
		/// Numbering starts at 1, so no member is 0, the default value.
		/// </summary>
		NoProblemsLogged = 1,
		ErrorsWereLogged,
		WarningsWereLogged
	}

	public enum MtData
	{
		/// <summary>
		/// Only this first value is fixed. Each later key is one more than the one before, for
		/// example mtVerticalJustify is 2 and mtTopMargin is 3. New keys belong at the end, because
		/// inserting or removing a key shifts the numbers of every key after it.
		/// </summary>
		mtNumberOfColumns = 1,
		mtVerticalJustify,
		mtTopMargin,
		mtBottomMargin,
		mtInsideMargin,
		mtOutsideMargin,
		mtPageWidth,
		mtPageHeight,
		mtDefaultFontName,
		mtDefaultFontSize,
		mtColumnGutter,
		mtColumnGutterRule,
		mtNoteLineSize,
		mtBodyLineSize,
		mtHeaderIncludeVerseNumber,
		mtHeaderPageNumberLocation,
		mtHeaderReferenceLocation,
		mtHeaderChapVerseSeparator,
		mtImportIllustrations,
		mtCJKLayout,
		mtBookName,
		mtVJustParBetween,
		mtNoteOnNewline,
		mtNoteRule,
		mtSpacingLetterBasic,
		mtSpacingLetterSquash,
		mtSpacingLetterStretch,
		mtSpacingWordBasic,
		mtSpacingWordSquash,
		mtSpacingWordStretch,
		mtStudyBibleLayout,
		mtHeaderConsecutiveSeparator,
		mtHeaderNonConsecutiveSeparator,
		mtOMA,
		mtRTL,
		mtRequiresIDME,
		mtParaJust,
		mtTypesetFNotes,
		mtTypesetXRefs,
		mtDefaultHeader,
		mtNoteFrameStyle,
		mtNoteGutterRule,
		mtDiglot,
		mtDiglotSecondaryProject,
		mtDiglotSecondaryProjectColWidth,
		mtConcordance,
		mtConcContinuationChar,
		mtConcContinuationCharLocation,
		mtConcContinueKeyword,
		mtDiglotFnFrameAtBottom,
		mtChapterNumber,
		mtPsalmsChapterNumber,
		mtDiglotAlignmentOptions,
		mtSpaceBetweenFNoteAndXRef,
		mtShowPageNumberFirstPage,
		mtDiglotRunningHeaderSource,
		mtHeaderSpaceBelow,
		mtPageBinding,
		mtDiglotPgNumSource,
		mtDiglotColumnLayout,
		mtCJKNoteStyle,
		mtIDVersion,
		mtSpacingGlyphScaleBasic,
		mtSpacingGlyphScaleSquash,
		mtSpacingGlyphScaleStretch,
		mtColumnGutterRuleTopOffset,
		mtColumnGutterRuleBottomOffset,
		mtHeaderInsideLP,
		mtHeaderCenterLP,
		mtHeaderOutsideLP,
		mtHeaderInsideRP,
		mtHeaderCenterRP,
		mtHeaderOutsideRP,
		mtFooterInside,
		mtFooterCenter,
		mtFooterOutside,
		mtHeaderUserDefinedStyle,
		mtHeaderReferenceHandling,
		mtHeaderNonConsecutiveSeparatorVerseOnly,
		mtFNoteRenumberingOptions,
		mtXRefRenumberingOptions,
		mtNoteFrameGutterWidth,
		mtDiglotRespectVersification,
		mtPageNumberScriptName,
		mtChapterNumberScriptName,
		mtVerseNumberScriptName,
		mtDefaultComposer,
		mtPADataVersion,
		mtBookNameInfos,
		mtSingleChapterBookHideChapterNum,
		mtEFNoteRenumberingOptions,
		mtShowFigReference,
		mtMergeFNotesAndXRefs,
		mtNoteFrameBottomInsetSpacing,
		mtMarginalVerses,
		mtMarginalVersesLocation,
		mtMarginalVersesTextMarker,
		mtMarginalVersesOffset,
		mtMarginalVersesToShow,
		mtMarginalVersesHideInBody,
		mtMarginalVersesPoetryMarkers,
		mtImageToCaptionSpace,
		mtPODCover,
		mtPODPages,
		mtHideFNoteCallee,
		mtHideXRefCallee,
		mtFontSizeNotes,
		mtProjectName,
		mtProjectGuid,
		mtDiglotSecondaryProjectGuid,
		mtFontRunningHeaderSize,
		mtSpacingInterlineHeader,
		mtFontRunningHeaderName,
		mtHasFooter,
		mtDescenderPadding,
		mtHeaderLocation,
		mtJobType,
		mtNoteFrameBottomOffset,
		mtOverrideFNoteCallers,
		mtOverrideXRefCallers,
		mtFNoteCallerSequence,
		mtXRefCallerSequence,
		mtXRefOnNewline,
		mtXRefUseFNoteSequence,
		mtOverrideEFNoteCallers,
		mtEFNoteCallerSequence,
		mtHideEFNoteCallee,
		mtHideCaptions,
		mtHarfBuzz,
		mtFirstPageHeaders,
		mtSecondaryTextOffset,
		mtDefaultFontStyle,
		mtRunningHeaderBookNameChapterSeparator,
		mtGuid,
		mtPAProgramVersion,
		mtDiglotMaintainRegistration
	}
}
