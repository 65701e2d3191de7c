// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
// Values are plain ordinals, except where the program relies on the host's numbers.
namespace InDesign
{
	public enum idAnchorPoint
	{
		idBottomCenterAnchor = 1,
		idBottomLeftAnchor = 2,
		idBottomRightAnchor = 3,
		idCenterAnchor = 4,
		idLeftCenterAnchor = 5,
		idRightCenterAnchor = 6,
		idTopCenterAnchor = 7,
		idTopLeftAnchor = 8,
		idTopRightAnchor = 9,
	}

	public enum idAnchorPosition
	{
		idAboveLine = 1,
		idAnchored = 2,
		idCustomPosition = 3,
		idInlinePosition = 4,
	}

	public enum idAnchoredRelativeTo
	{
		idAnchorLocation = 4,
		idColumnEdge = 1,
		idPageMargins = 2,
		idTextFrame = 3,
	}

	public enum idAutoEnum
	{
		idAutoValue = 1,
	}

	/// <summary>
	/// Only the off setting exists here, while the host's auto-sizing also has modes that grow a
	/// frame's height, width or both.
	/// </summary>
	public enum idAutoSizingTypeEnum
	{
		idOff = 1,
	}

	public enum idBalanceLinesStyle
	{
		idFullyBalanced = 1,
		idNoBalancing = 2,
		idPyramidShape = 3,
		idVeeShape = 4,
	}

	public enum idBaselineFrameGridRelativeOption
	{
		idTopOfFrame = 1,
		idTopOfMargin = 2,
	}

	public enum idBaselineGridRelativeOption
	{
		idTopOfMarginOfBaselineGridRelativeOption = 1,
		idTopOfPageOfBaselineGridRelativeOption = 2,
	}

	public enum idBulletCharacterType
	{
		idGlyphWithFont = 1,
		idUnicodeOnly = 2,
		idUnicodeWithFont = 3,
	}

	public enum idCapitalization
	{
		idAllCaps = 1,
		idCapToSmallCap = 2,
		idNormal = 3,
		idSmallCaps = 4,
	}

	public enum idChangeCaseOptions
	{
		idLowercase = 1,
		idNone = 2,
		idSentencecase = 3,
		idTitlecase = 4,
		idUppercase = 5,
	}

	public enum idCharacterDirectionOptions
	{
		idDefaultDirection = 1,
		idLeftToRightDirection = 2,
		idRightToLeftDirection = 3,
	}

	/// <summary>
	/// Only CMYK exists here, while the host's color spaces also include RGB and Lab.
	/// </summary>
	public enum idColorSpace
	{
		idCMYK = 1,
	}

	public enum idContainerType
	{
		idBag = 1,
	}

	public enum idCornerOptions
	{
		idBevelCorner = 1,
		idFancyCorner = 2,
		idInsetCorner = 3,
		idInverseRoundedCorner = 4,
		idNone = 5,
		idRoundedCorner = 6,
	}

	public enum idDigitsTypeOptions
	{
		idArabicDigits = 1,
		idDefaultDigits = 2,
		idFarsiDigits = 3,
		idHindiDigits = 4,
	}

	/// <summary>
	/// Export formats such as PDF, EPS and images, which the host has, have no member here.
	/// </summary>
	public enum idExportFormat
	{
		idIDML = 1,
		idInDesignMarkup = 2,
		idTaggedText = 3,
	}

	public enum idFeatureSetOptions
	{
		idJapanese = 1,
		idRightToLeft = 2,
		idRoman = 3,
	}

	public enum idFirstBaseline
	{
		idEmboxHeight = 1,
		idFixedHeight = 2,
		idLeadingOffset = 3,
	}

	public enum idFitOptions
	{
		idFitFrameToContent = 1,
		idFrameToContent = 2,
	}

	public enum idFlip
	{
		idBoth = 1,
		idHorizontal = 2,
		idNone = 3,
		idVertical = 4,
	}

	public enum idFontStatus
	{
		idInstalled = 1,
		idNotAvailable = 2,
		idSubstituted = 3,
	}

	public enum idFrameTypeOptions
	{
		idFrameGridType = 1179087984,
		idTextFrameType = 1417176692,
	}

	public enum idGlobalClashResolutionStrategy
	{
		idLoadAllWithOverwrite = 1,
	}

	public enum idGlobalClashResolutionStrategyForMasterPage
	{
		idLoadAllWithOverwrite = 1,
	}

	public enum idHorizontalAlignment
	{
		idCenterAlign = 1,
		idLeftAlign = 2,
		idRightAlign = 3,
	}

	public enum idHorizontalOrVertical
	{
		idHorizontal = 1,
		idVertical = 2,
	}

	public enum idImportFormat
	{
		idObjectStylesFormat = 1,
		idTableAndCellStylesFormat = 2,
		idTableStylesFormat = 3,
	}

	public enum idJustification
	{
		idAwayFromBindingSide = 1,
		idCenterAlign = 2,
		idCenterJustified = 3,
		idFullyJustified = 4,
		idLeftAlign = 5,
		idLeftJustified = 6,
		idRightAlign = 7,
		idRightJustified = 8,
		idToBindingSide = 9,
	}

	public enum idKashidas
	{
		idDefaultKashidas = 1,
	}

	public enum idKashidasOptions
	{
		idDefaultKashidas = 1,
	}

	public enum idKinsokuSet
	{
		idHardKinsoku = 1,
	}

	public enum idLeading
	{
		idAuto = 1635019116,
	}

	/// <summary>
	/// The host's embedded and inaccessible link states have no member here.
	/// </summary>
	public enum idLinkStatus
	{
		idLinkMissing = 2,
		idLinkOutOfDate = 1,
		idNormal = 3,
	}

	public enum idListAlignment
	{
		idCenterAlign = 1,
		idLeftAlign = 2,
		idRightAlign = 3,
	}

	public enum idListType
	{
		idBulletList = 1,
		idNoList = 2,
		idNumberedList = 3,
	}

	public enum idLocationOptions
	{
		idAfter = 1,
		idAtBeginning = 2,
		idAtEnd = 3,
		idBefore = 4,
		idUnknown = 5,
	}

	public enum idMeasurementUnits
	{
		idAgates = 2051106676,
		idAmericanPoints = 1514238068,
		idBai = 2051170665,
		idCentimeters = 2053336435,
		idCiceros = 2053335395,
		idCustom = 1131639917,
		idHa = 1516790048,
		idInches = 2053729891,
		idInchesDecimal = 2053729892,
		idMillimeters = 2053991795,
		idMils = 2051893612,
		idPicas = 2054187363,
		idPoints = 2054188905,
	}

	public enum idMojikumiTableDefaults
	{
		idMojikumiDefaultName1 = 1,
		idMojikumiDefaultName10 = 2,
		idMojikumiDefaultName11 = 3,
		idMojikumiDefaultName12 = 4,
		idMojikumiDefaultName13 = 5,
		idMojikumiDefaultName14 = 6,
		idMojikumiDefaultName15 = 7,
		idMojikumiDefaultName16 = 8,
		idMojikumiDefaultName2 = 9,
		idMojikumiDefaultName3 = 10,
		idMojikumiDefaultName4 = 11,
		idMojikumiDefaultName5 = 12,
		idMojikumiDefaultName6 = 13,
		idMojikumiDefaultName7 = 14,
		idMojikumiDefaultName8 = 15,
		idMojikumiDefaultName9 = 16,
		idMojikumiTableNone = 17,
		kMojikumiDefaultName1 = 18,
		kMojikumiDefaultName10 = 19,
		kMojikumiDefaultName11 = 20,
		kMojikumiDefaultName12 = 21,
		kMojikumiDefaultName13 = 22,
		kMojikumiDefaultName14 = 23,
		kMojikumiDefaultName15 = 24,
		kMojikumiDefaultName16 = 25,
		kMojikumiDefaultName2 = 26,
		kMojikumiDefaultName3 = 27,
		kMojikumiDefaultName4 = 28,
		kMojikumiDefaultName5 = 29,
		kMojikumiDefaultName6 = 30,
		kMojikumiDefaultName7 = 31,
		kMojikumiDefaultName8 = 32,
		kMojikumiDefaultName9 = 33,
		kNormalMojikumiTable = 34,
	}

	public enum idNothingEnum
	{
		idNothing = 1851876449,
	}

	public enum idOTFFigureStyle
	{
		idDefaultValue = 1,
		idProportionalLining = 2,
		idProportionalOldstyle = 3,
		idTabularLining = 4,
		idTabularOldstyle = 5,
	}

	public enum idOpenOptions
	{
		idDefaultValue = 1,
		idOpenCopy = 2,
		idOpenOriginal = 3,
	}

	public enum idOverrideType
	{
		idAll = 1,
		idCharacterOnly = 2,
		idOverrideAll = 3,
		idParagraphOnly = 4,
	}

	public enum idPDFCrop
	{
		idCropPDF = 1,
	}

	public enum idPageBindingOptions
	{
		idLeftToRight = 1,
		idLeftToRightBinding = 2,
		idRightToLeft = 3,
		idRightToLeftBinding = 4,
	}

	/// <summary>
	/// Only portrait exists here, while the host's page orientation also offers landscape.
	/// </summary>
	public enum idPageOrientation
	{
		idPortrait = 1,
	}

	public enum idPageSideOptions
	{
		idLeftHand = 1,
		idRightHand = 2,
	}

	public enum idParagraphBorderBottomOriginEnum
	{
		idBaseline = 1,
		idBaselineBottomOrigin = 2,
		idDescent = 3,
		idDescentBottomOrigin = 4,
	}

	public enum idParagraphBorderEnum
	{
		idColumnWidth = 1,
		idTextWidth = 2,
	}

	public enum idParagraphBorderTopOriginEnum
	{
		idAscent = 1,
		idAscentTopOrigin = 2,
		idBaseline = 3,
		idBaselineTopOrigin = 4,
		idLeading = 5,
		idLeadingTopOrigin = 6,
	}

	public enum idParagraphDirectionOptions
	{
		idLeftToRightDirection = 2,
		idRightToLeftDirection = 1,
	}

	public enum idParagraphJustificationOptions
	{
		idArabicJustification = 1,
		idDefaultJustification = 2,
		idNaskhJustification = 3,
		idNaskhKashidaJustification = 4,
		idNaskhKashidaJustificationFrac = 5,
		idNaskhTatweelJustification = 6,
		idNaskhTatweelJustificationFrac = 7,
	}

	public enum idParagraphShadingBottomOriginEnum
	{
		idBaseline = 1,
		idBaselineBottomOrigin = 2,
		idDescent = 3,
		idDescentBottomOrigin = 4,
		idEmBoxCenter = 5,
		idEmBoxNoLead = 6,
		idEmboxBottomOrigin = 7,
		idEmboxCenterBottomOrigin = 8,
	}

	public enum idParagraphShadingTopOriginEnum
	{
		idAscent = 1,
		idAscentTopOrigin = 2,
		idBaseline = 3,
		idBaselineTopOrigin = 4,
		idEmBoxCenterTop = 5,
		idEmBoxTop = 6,
		idEmboxCenterTopOrigin = 7,
		idEmboxTopOrigin = 8,
		idLeading = 9,
		idLeadingTopOrigin = 10,
	}

	public enum idParagraphShadingWidthEnum
	{
		idColumnWidth = 1,
		idTextWidth = 2,
	}

	public enum idPosition
	{
		idNormal = 1,
		idOTDenominator = 2,
		idOTNumerator = 3,
		idOTSubscript = 4,
		idOTSuperscript = 5,
		idSubscript = 6,
		idSuperscript = 7,
	}

	public enum idRubyAlignments
	{
		idAlignCenter = 1,
		idAlignLeftOrTop = 2,
		idAlignRightOrBottom = 3,
		idEdgeAlignmentOneRuby = 4,
		idEqualSpaceJustify = 5,
		idJISRuleJustify = 6,
		idJustifyAlignment = 7,
		idRuby1Aki = 8,
		idRubyCenter = 9,
		idRubyEqualAki = 10,
		idRubyFullJustify = 11,
		idRubyJIS = 12,
		idRubyLeft = 13,
		idRubyRight = 14,
	}

	public enum idRubyOverhang
	{
		idHalfChar = 1,
		idHalfRuby = 2,
		idNoLimit = 3,
		idNone = 4,
		idOneChar = 5,
		idOneRuby = 6,
		idRubyOverhangHalfChar = 7,
		idRubyOverhangHalfRuby = 8,
		idRubyOverhangNoLimit = 9,
		idRubyOverhangOneChar = 10,
		idRubyOverhangOneRuby = 11,
	}

	public enum idRubyParentSpacing
	{
		idBothSidesSpacing = 1,
		idCenterOnlySpacing = 2,
		idEquallySpacing = 3,
		idJustifySpacing = 4,
		idNoneSpacing = 5,
		idRubyParent121Aki = 6,
		idRubyParentBothSides = 7,
		idRubyParentEqualAki = 8,
		idRubyParentFullJustify = 9,
		idRubyParentNoAdjustment = 10,
	}

	public enum idRuleWidth
	{
		idColumnWidth = 1,
	}

	public enum idRulerOrigin
	{
		idPageOrigin = 1380143215,
		idSpreadOrigin = 2,
	}

	/// <summary>
	/// idAsk and idYes are plain ordinals unlike the host's values, and only idNo carries a
	/// host-style number.
	/// </summary>
	public enum idSaveOptions
	{
		idAsk = 1,
		idNo = 1852776480,
		idYes = 3,
	}

	public enum idScriptLanguage
	{
		idJavascript = 1,
		idVisualBasic = 2,
	}

	public enum idSearchStrategies
	{
		idFirstOnPage = 1,
		idLastOnPage = 2,
	}

	public enum idSelectionOptions
	{
		idAddTo = 1,
		idReplaceWith = 2,
	}

	public enum idSingleWordJustification
	{
		idCenterAlign = 1,
		idFullyJustified = 2,
		idLeftAlign = 3,
		idRightAlign = 4,
	}

	public enum idSortAssets
	{
		idByOldest = 1,
		idOldestFirst = 2,
	}

	public enum idSpanColumnTypeOptions
	{
		idSingleColumn = 1,
		idSpanBalance = 2,
		idSpanColumns = 3,
		idSplitColumns = 4,
		idUnspanned = 5,
	}

	public enum idSpecialCharacters
	{
		idArabicComma = 1,
		idArabicKashida = 2,
		idArabicQuestionMark = 3,
		idArabicSemicolon = 4,
		idAutoPageNumber = 5,
		idBulletCharacter = 6,
		idColumnBreak = 7,
		idCopyrightSymbol = 8,
		idDegreeSymbol = 9,
		idDiscretionaryHyphen = 10,
		idDiscretionaryLineBreak = 11,
		idDoubleLeftQuote = 12,
		idDoubleRightQuote = 13,
		idEllipsisCharacter = 14,
		idEmDash = 15,
		idEmSpace = 16,
		idEnDash = 17,
		idEnSpace = 18,
		idEndNestedStyle = 19,
		idFigureSpace = 20,
		idFixedWidthNonbreakingSpace = 21,
		idFlushSpace = 22,
		idForcedLineBreak = 23,
		idHairSpace = 24,
		idHebrewGeresh = 25,
		idHebrewGershayim = 26,
		idHebrewMaqaf = 27,
		idHebrewSofPasuk = 28,
		idIndentHereTab = 29,
		idLeftToRightEmbedding = 30,
		idLeftToRightMark = 31,
		idLeftToRightOverride = 32,
		idNonbreakingHyphen = 33,
		idNonbreakingSpace = 34,
		idParagraphSymbol = 35,
		idPopDirectionalFormatting = 36,
		idPunctuationSpace = 37,
		idQuarterSpace = 38,
		idRegisteredTrademark = 39,
		idRightIndentTab = 40,
		idRightToLeftEmbedding = 41,
		idRightToLeftMark = 42,
		idRightToLeftOverride = 43,
		idSectionMarker = 44,
		idSectionSymbol = 45,
		idSingleLeftQuote = 46,
		idSingleRightQuote = 47,
		idSixthSpace = 48,
		idStraightDoubleQuote = 49,
		idStraightSingleQuote = 50,
		idThinSpace = 51,
		idThirdSpace = 52,
		idTrademarkSymbol = 53,
		idZeroWidthJoiner = 54,
		idZeroWidthNonjoiner = 55,
	}

	public enum idStartParagraph
	{
		idAnywhere = 1,
		idNextColumn = 2,
		idNextEvenPage = 3,
		idNextFrame = 4,
		idNextOddPage = 5,
		idNextPage = 6,
	}

	public enum idStoryDirectionOptions
	{
		idLeftToRightDirection = 1,
		idRightToLeftDirection = 2,
	}

	public enum idStrokeAlignment
	{
		idInsideAlignment = 1,
		idOutsideAlignment = 2,
	}

	public enum idStyleConflict
	{
		idPublicationDefinition = 1,
		idTagFileDefinition = 1413903460,
	}

	public enum idTabStopAlignment
	{
		idCenterAlign = 1,
		idCenterAlignment = 2,
	}

	public enum idTagTextExportCharacterSet
	{
		idUnicode = 1,
	}

	public enum idTagTextForm
	{
		idVerbose = 1,
	}

	public enum idTextWrapModes
	{
		idBoundingBoxTextWrap = 1,
		idContour = 2,
		idJumpObjectTextWrap = 3,
		idNextColumnTextWrap = 4,
		idNoTextWrap = 5,
		idNone = 6,
	}

	public enum idUndoModes
	{
		idAutoUndo = 1,
		idEntireScript = 2,
		idFastEntireScript = 3,
		idScriptRequest = 4,
	}

	/// <summary>
	/// The host's level that shows alerts only has no member here.
	/// </summary>
	public enum idUserInteractionLevels
	{
		idInteractWithAll = 1,
		idNeverInteract = 2,
	}

	public enum idVariableTypes
	{
		idMatchCharacterStyleType = 1,
		idMatchParagraphStyleType = 2,
	}

	public enum idVerticalAlignment
	{
		idBottomAlign = 1,
		idCenterAlign = 2,
		idTopAlign = 3,
	}

	public enum idVerticalJustification
	{
		idBottomAlign = 1,
		idCenterAlign = 2,
		idJustifyAlign = 3,
		idTopAlign = 4,
	}

	public enum idVerticallyRelativeTo
	{
		idAnchorLocation = 5,
		idColumnEdge = 1,
		idLineBaseline = 2,
		idPageMargins = 3,
		idTextFrame = 4,
	}

	/// <summary>
	/// Only fit-page exists here, while the host also has other zoom options such as actual size.
	/// </summary>
	public enum idZoomOptions
	{
		idFitPage = 1,
	}
}
