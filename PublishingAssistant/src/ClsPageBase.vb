' Abstract base for the kinds of page in a document. It holds the page, document, job, preferences
' and adjustment state and the header, footer and intro frames. It also declares the operations a
' parent document triggers on each page: header and footer updates, gutter rule adjustment, note
' saving, placement and validation, column balance checks and overflow tests. Subclasses supply
' every behaviour, and Init must run first to give them the state they work on.
Imports PublishingAssistant.Interfaces
Namespace PublishingAssistant
Public MustInherit Class ClsPageBase
	Implements IPageBase
#Region "Declarations"

	' The state that Init gives every kind of page, and the frames that each kind finds on it.
	Protected m_Pg As InDesign.Page
	Protected m_IdDoc As InDesign.Document
	Protected m_Job As Job
	Protected m_DocPrefs As ClsDocPreferences
	Protected m_AdjustmentProps As AdjustmentProperties
	Public headerFrame As IDTextFrame
	Public footerFrame As IDTextFrame
	Public M_IntroFrame As IDTextFrame
	' The document colour named "note error", which marks notes that fail validation.
	Protected m_ColorYellow As InDesign.Color

#End Region

#Region "Initialization"

	''' <summary>
	''' This overload takes the concrete document types; the next takes the interfaces and is the
	''' one implementing IPageBase.Init, so callers through the interface reach only that one.
	''' </summary>
	Public MustOverride Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As ClsDocPreferences, scr As Paratext.Data.ScrText, adjustmentProps As AdjustmentProperties, parentDoc As ClsDocument, job As Job, commonDoc As ClsCommonDocumentProcedures, Optional docPreferencesSecondary As ClsDocPreferences = Nothing)
	Public MustOverride Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As IDocPreferences, scr As Paratext.Data.ScrText, adjustmentProps As AdjustmentProperties, parentDoc As IDocument, job As Job, commonDoc As ICommonDocumentProcedures, Optional docPreferencesSecondary As IDocPreferences = Nothing) Implements IPageBase.Init

#End Region

#Region "Methods called on a page -- UpdateHeaderFooter, AdjustGutterRule, PlaceNotes, ValidateNotes, ValidateColumnBalance, and ValidateHeaderFooter. These are also triggered by parent document."


	Public MustOverride Sub UpdateHeaderFooter()

	Public MustOverride Sub AdjustGutterRule(Optional alwaysAdjust As Boolean = False)

	Public MustOverride Sub SaveNoteEdits()

	Public MustOverride Function PlaceNotes(resetValidationStatus As Boolean, validate As Boolean) As Boolean

	Public MustOverride Sub SetMaxNoteFrameHeight(Optional noteframe As IDTextFrame = Nothing)

	''' <param name="showStatus">If True, displays a list of checks run and status.</param>
	Public MustOverride Function ValidateNotes(Optional showStatus As Boolean = False, Optional doNotValidatePics As Boolean = False) As Tuple(Of Boolean, List(Of String))

	Public MustOverride Function ValidateColumnBalance(Optional showStatus As Boolean = False) As Boolean

	''' <summary>
	''' Returns the verdict as a Boolean and passes any description back through the ByRef details
	''' argument.
	''' </summary>
	Public MustOverride Function ValidateHeaderFooter(ByRef details As String) As Boolean

#End Region

#Region "Overflow Checking"

	Public MustOverride Function IntroFrameHasOverflowed() As Boolean
	Public MustOverride Function OverflowsWithoutNextLink() As Boolean
	Public MustOverride Function ImageCaptionOverflows() As Boolean
	Public MustOverride Function TableCellOverflows() As Boolean

#End Region

#Region "Properties"

	''' <summary>
	''' Besides the interface Init, this is the only member implementing IPageBase; the others are
	''' reachable only through this class.
	''' </summary>
	Public MustOverride ReadOnly Property BodyFrames As List(Of IDTextFrame) Implements IPageBase.BodyFrames

#End Region

End Class

End Namespace
