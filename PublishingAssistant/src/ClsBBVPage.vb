Imports PublishingAssistant.Documents
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Interfaces

Namespace PublishingAssistant
''' <summary>
''' A page of a vertical (CJK) Bible book. Its layout work is done by the program's own page class
''' for vertical Bible pages (BBVPage), made for the same page of the same document; the document
''' (ClsBBVDocument) drives it page by page.
''' </summary>
Public Class ClsBBVPage
    Inherits ClsPageBase

    ' The events the document handles to make a frame or page that the page lacks.
    Public Event NeedToAddPage(previousTextFrame As IDTextFrame)
    ''' <summary>
    ''' Init passes a local variable as noteFrame, so whatever frame a handler sets in it is not
    ''' kept by this page.
    ''' </summary>
    Public Event CreateMissingNoteFrame(pg As InDesign.Page, ByRef noteFrame As IDTextFrame)
    ''' <summary>
    ''' Init passes the page's own headerFrame field by reference, so a handler that sets it fills
    ''' that field directly.
    ''' </summary>
    Public Event CreateMissingHeaderFrame(pg As InDesign.Page, ByRef headerFrame As IDTextFrame)
    ''' <summary>
    ''' Init passes the page's footerFrame field by reference, as for the header event.
    ''' </summary>
    Public Event CreateMissingFooterFrame(pg As InDesign.Page, ByRef footerFrame As IDTextFrame)
    Public Event GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String))

    ''' <summary>
    ''' Set in Init; its PADoc is the document that the BBVPage is created for.
    ''' </summary>
    Private m_CommonDoc As ClsCommonDocumentProcedures
    ''' <summary>
    ''' Created at the end of Init, and nearly every member below forwards to it, so Init must run
    ''' before any of them.
    ''' </summary>
    Private m_PAPage As BBVPage

    ''' <summary>
    ''' Init stores the arguments in the base-class fields, fills in any missing note, header or
    ''' footer frame through the events, and only then creates the BBVPage.
    ''' </summary>
    Public Overrides Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As ClsDocPreferences, scr As Paratext.Data.ScrText,
                              adjustmentProps As AdjustmentProperties, parentDoc As ClsDocument, job As Job, commonDoc As ClsCommonDocumentProcedures,
                              Optional docPreferencesSecondary As ClsDocPreferences = Nothing)
        m_Pg = pg
        m_IdDoc = idDoc
        m_DocPrefs = docPreferences
        m_AdjustmentProps = adjustmentProps
        m_Job = job
        m_CommonDoc = commonDoc
        ' A page whose note, header or footer frame is missing gets it from the document, before
        ' the page's frames are read.
        If IDUtilities.GetFrameByLabel("note", pg, True) Is Nothing Then
            Dim noteFrame As IDTextFrame = Nothing
            RaiseEvent CreateMissingNoteFrame(pg, noteFrame)
        End If
        headerFrame = IDUtilities.GetFrameByLabel("headerRef", pg, True)
        If headerFrame Is Nothing Then RaiseEvent CreateMissingHeaderFrame(pg, headerFrame)
        footerFrame = IDUtilities.GetFrameByLabel("footer", pg, True)
        ' The footer is asked for only when the preferences give a non-empty footer, so a page
        ' without footer text keeps footerFrame as Nothing.
        If footerFrame Is Nothing AndAlso m_DocPrefs.FooterNotEmpty Then RaiseEvent CreateMissingFooterFrame(pg, footerFrame)
        ' This comes last, after the events above have run.
        m_PAPage = BBVPage.SafeCreate(commonDoc.PADoc, pg, New OperationOptions())
    End Sub

    ''' <summary>
    ''' The interface overload casts each argument to its concrete class and calls the other Init;
    ''' an object of another type throws InvalidCastException, while Nothing passes through as
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As IDocPreferences, scr As Paratext.Data.ScrText,
                              adjustmentProps As AdjustmentProperties, parentDoc As IDocument, job As Job, commonDoc As ICommonDocumentProcedures,
                              Optional docPreferencesSecondary As IDocPreferences = Nothing)
        Init(pg, idDoc, DirectCast(docPreferences, ClsDocPreferences), scr, adjustmentProps, DirectCast(parentDoc, ClsDocument), job,
             DirectCast(commonDoc, ClsCommonDocumentProcedures), DirectCast(docPreferencesSecondary, ClsDocPreferences))
    End Sub

    Public Overrides ReadOnly Property BodyFrames As List(Of IDTextFrame)
        Get
            ' The body frames come from the BBVPage rather than from the base class.
            Return m_PAPage.BodyFrames
        End Get
    End Property

    ''' <summary>Places the page's illustrations; illustrationsOK tells whether all of them could be placed.</summary>
    Public Function InsertIllustrations(ByRef illustrationsOK As Boolean) As Boolean
        ' Item1 is the page where the illustrations ended up, and Item2 tells whether every one
        ' was placed.
        Dim result As Tuple(Of InDesign.Page, Boolean) = m_PAPage.InsertIllustrations(New OperationOptions())
        illustrationsOK = result.Item2
        ' Returns True when no page was reported or the page is this one: if m_Pg.Id is 11 and
        ' Item1.Id is 12, the result is False.
        Return result.Item1 Is Nothing OrElse result.Item1.Id = m_Pg.Id
    End Function

    ''' <summary>Fits the page's text and notes; a text that runs on past the page asks the document for a new page.</summary>
    Public Function AdjustPage(appendedParas As Boolean, ByRef noteWasPushed As Boolean, doNotShrink As Boolean, doNotValidatePics As Boolean) As Boolean
        ' The two flags become settings on a fresh OperationOptions.
        Dim result As Boolean = m_PAPage.AdjustPage(appendedParas, noteWasPushed,
            New OperationOptions().SetDoNotShrink(doNotShrink).SetDoNotValidateIllustrations(doNotValidatePics))
        ' The check runs after adjusting, so it sees the final fit; the event gets the last
        ' non-Nothing body frame, or Nothing if there is none. The event does not change the
        ' returned result.
        If m_PAPage.OverflowsWithoutNextLink() Then RaiseEvent NeedToAddPage(BodyFrames.LastOrDefault(Function(f) f IsNot Nothing))
        Return result
    End Function

    Public Function BalanceColumns(tryShrinkFirst As Boolean, suppressError As Boolean) As Boolean
        ' tryShrinkFirst and suppressError go straight through, with default options.
        Return m_PAPage.BalanceColumns(tryShrinkFirst, suppressError, New OperationOptions())
    End Function

    Public Function BalanceColsWithoutChangingNotes(byShrinking As Boolean, oneBlankLineOk As Boolean, ByRef col1 As PAColumn, ByRef col2 As PAColumn,
                                                    ByRef col1Save As PAColumn, ByRef col2Save As PAColumn,
                                                    ByRef shrinkAnd1LineWillSucceed As Boolean, ByRef expandAnd1LineWillSucceed As Boolean) As Boolean
        ' Every ByRef argument is handed on unchanged, so what the BBVPage writes into them
        ' reaches the caller.
        Return m_PAPage.BalanceColsWithoutChangingNotes(byShrinking, oneBlankLineOk, col1, col2, col1Save, col2Save, shrinkAnd1LineWillSucceed, expandAnd1LineWillSucceed)
    End Function

    Public Function Overflows() As Boolean
        Return m_PAPage.Overflows()
    End Function

    Public Function PageIsEmpty() As Boolean
        Return m_PAPage.PageIsEmpty()
    End Function

    Public Sub ResetPageToDefaults()
        m_PAPage.ResetPageToDefaults()
    End Sub

    ''' <summary>The paragraphs of the body frames lose their adjustments; skip1StIfSpans leaves a first paragraph that spans columns or pages as it is.</summary>
    Public Sub ResetPageParasToDefaults(skip1StIfSpans As Boolean)
        m_PAPage.ResetPageParasToDefaults(skip1StIfSpans)
    End Sub

    Public Overrides Sub UpdateHeaderFooter()
        m_PAPage.UpdateHeaderFooter(New OperationOptions())
    End Sub

    Public Overrides Sub AdjustGutterRule(Optional alwaysAdjust As Boolean = False)
        m_PAPage.AdjustGutterRule(alwaysAdjust)
    End Sub

    Public Overrides Sub SaveNoteEdits()
        m_PAPage.SaveNoteEdits()
    End Sub

    ''' <summary>
    ''' Notes are placed first, and a failed placement returns False without any validation.
    ''' </summary>
    Public Overrides Function PlaceNotes(resetValidationStatus As Boolean, validate As Boolean) As Boolean
        If Not m_PAPage.PlaceNotes(resetValidationStatus) Then Return False
        ' With validate False, a successful placement alone gives True. Only Item1 is read,
        ' because this class's ValidateNotes always returns an empty list.
        Return Not validate OrElse ValidateNotes().Item1
    End Function

    Public Overrides Sub SetMaxNoteFrameHeight(Optional noteframe As IDTextFrame = Nothing)
        m_PAPage.SetMaxNoteFrameHeight(noteframe)
    End Sub

    Public Overrides Function ValidateNotes(Optional showStatus As Boolean = False, Optional doNotValidatePics As Boolean = False) As Tuple(Of Boolean, List(Of String))
        ' doNotValidatePics is carried to the BBVPage as an option.
        Dim valid As Boolean = m_PAPage.ValidateNotes(True, showStatus, New OperationOptions().SetDoNotValidateIllustrations(doNotValidatePics))
        ' The list of messages is always empty here.
        Return Tuple.Create(valid, New List(Of String))
    End Function

    Public Overrides Function ValidateColumnBalance(Optional showStatus As Boolean = False) As Boolean
        ' showStatus is passed through with default options.
        Return m_PAPage.ValidateColumnBalance(showStatus, New OperationOptions())
    End Function

    Public Overrides Function ValidateHeaderFooter(ByRef details As String) As Boolean
        Dim problem As LocalizedString = Nothing
        Dim valid As Boolean = m_PAPage.ValidateHeaderFooter(problem, New OperationOptions())
        ' details is written only when a problem is reported; otherwise the caller's value stays
        ' as it was.
        If problem IsNot Nothing Then details = problem.Localized
        Return valid
    End Function

    Public Overrides Function IntroFrameHasOverflowed() As Boolean
        ' The answer comes straight from the BBVPage.
        Return m_PAPage.IntroFrameHasOverflowed()
    End Function

    Public Overrides Function OverflowsWithoutNextLink() As Boolean
        ' This is the same test AdjustPage uses to decide whether to ask for a new page.
        Return m_PAPage.OverflowsWithoutNextLink()
    End Function

    Public Overrides Function ImageCaptionOverflows() As Boolean
        ' The answer comes straight from the BBVPage.
        Return m_PAPage.ImageCaptionOverflows()
    End Function

    Public Overrides Function TableCellOverflows() As Boolean
        ' The answer comes straight from the BBVPage.
        Return m_PAPage.TableCellOverflows()
    End Function

End Class
End Namespace
