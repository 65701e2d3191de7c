Imports PublishingAssistant.Documents

Namespace PublishingAssistant
''' <summary>
''' A print-on-demand cover. The program's own cover document (CVDocument) for the same InDesign
''' document does the work: the cover has one spread of fixed frames, no notes and nothing to adjust.
''' </summary>
Public Class ClsCVDocument
    Implements Interfaces.IDocInterface

    ''' <summary>The program's cover document, with its creation open to this class.</summary>
    Private Class Cover
        Inherits CVDocument

        ''' <summary>
        ''' Only Init builds this, with the same InDesign document and job that Init receives; the
        ''' third base argument is left Nothing.
        ''' </summary>
        Public Sub New(idDoc As InDesign.Document, job As Job)
            MyBase.New(idDoc, job, Nothing)
        End Sub

        Public Sub CreateCover(docName As String)
            ' Each call gets a fresh, default OperationOptions, so no setting from the caller
            ' reaches the base Create.
            Create(docName, New OperationOptions())
        End Sub

        Public Function AdjustCover(startPage As InDesign.Page, options As OperationOptions) As Boolean
            ' AdjustPages works from startPage with whatever options the caller built; from the
            ' interface, only onePageOnly gets through, by way of Options.
            Return AdjustPages(startPage, options)
        End Function
    End Class

    ''' <summary>
    ''' Init sets this. Every member that uses it fails with a NullReferenceException if it is
    ''' called before Init.
    ''' </summary>
    Private m_Cover As Cover
    Private m_IdDoc As InDesign.Document
    ''' <summary>
    ''' Kept only for SetupObjectStyles. DirectCast throws InvalidCastException unless the
    ''' preferences given to Init are a ClsDocPreferences.
    ''' </summary>
    Private m_DocPrefs As ClsDocPreferences
    Private m_Job As Job

    ''' <summary>
    ''' Builds the options for the page-range calls: onePageOnly is copied in, and everything else
    ''' keeps the defaults of a new OperationOptions.
    ''' </summary>
    Private Shared Function Options(onePageOnly As Boolean) As OperationOptions
        Return New OperationOptions().SetOnePageOnly(onePageOnly)
    End Function

    ''' <summary>
    ''' Only idDoc, the preferences and the job are kept; scrText, adjustmentProperties, doc and
    ''' idBook are accepted for the interface and not used here.
    ''' </summary>
    Public Sub Init(idDoc As InDesign.Document, docPreferences As Interfaces.IDocPreferences, scrText As Paratext.Data.ScrText, adjustmentProperties As AdjustmentProperties,
                    doc As Interfaces.IDocument, idBook As InDesign.Book, job As Job) Implements Interfaces.IDocInterface.Init
        m_IdDoc = idDoc
        m_DocPrefs = DirectCast(docPreferences, ClsDocPreferences)
        m_Job = job
        ' The cover is created last, after the fields it shares with SetupObjectStyles are set.
        m_Cover = New Cover(idDoc, job)
    End Sub

    Public Function Create(docName As String) As Boolean Implements Interfaces.IDocInterface.Create
        ' The result is True whenever CreateCover returns; any failure reaches the caller only as
        ' an exception.
        m_Cover.CreateCover(docName)
        Return True
    End Function

    ''' <summary>A cover takes no further text.</summary>
    Public Function Append(docName As String) As Boolean Implements Interfaces.IDocInterface.Append
        ' Callers get an exception rather than False, so a book loop that appends must skip
        ' covers.
        Throw New NotSupportedException("A cover takes no further text.")
    End Function

    Public Sub Close() Implements Interfaces.IDocInterface.Close
        m_Cover.Close()
    End Sub

    Public Sub AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
        ' adjAfterInsert is passed on, useLibraryContent is dropped, and the options are the
        ' defaults.
        m_Cover.AddPage(adjAfterInsert, New OperationOptions())
    End Sub

    Public Function AdjustPage(startPage As InDesign.Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
        ' handleHeaders, resetPagesFirst and doNotShrink do not reach the cover; only onePageOnly
        ' does.
        Return m_Cover.AdjustCover(startPage, Options(onePageOnly))
    End Function

    Public Function AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
        Return m_Cover.AdjustText(adjustType, oneLineOnly)
    End Function

    Public Sub ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
        m_Cover.ApplyDefaultMasterToAllPages()
    End Sub

    Public Sub MoveNote(tf As IDTextFrame, idSel As InDesign.InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
        ' Moving or splitting notes throws, but saving and placing notes below are handed on to
        ' the cover.
        Throw New NotSupportedException("A cover has no notes.")
    End Sub

    Public Sub SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
        Throw New NotSupportedException("A cover has no notes.")
    End Sub

    Public Sub SaveNoteEdits(pg As InDesign.Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
        ' The page, the all-pages flag and the document counts are passed through unchanged, with
        ' default options.
        m_Cover.SaveNoteEdits(pg, allPages, totalDocs, currentDoc, New OperationOptions())
    End Sub

    Public Sub SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
        m_Cover.SaveCaptionEdits()
    End Sub

    Public Sub InsertIllustrations(startPage As InDesign.Page) Implements Interfaces.IDocInterface.InsertIllustrations
        m_Cover.InsertIllustrations(startPage, New OperationOptions())
    End Sub

    Public Sub PlaceNotesOnPages(startPage As InDesign.Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
        ' Whether to validate is up to the caller; the third argument is fixed at True.
        m_Cover.PlaceLibraryItemsAndNotesOnPages(startPage, validate, True, Options(onePageOnly))
    End Sub

    Public Sub SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
        ' Styles are set up from the fields kept by Init rather than through the cover. The first
        ' False marks an existing document rather than a new one, and the last False asks for all
        ' object styles, not only the image styles.
        IDUtilities.SetupObjectStyles(False, m_IdDoc, m_DocPrefs, m_Job, False)
    End Sub

    Public Function ValidatePages(startPage As InDesign.Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
        Return m_Cover.ValidatePages(startPage, validateColumns, Options(onePageOnly))
    End Function

    Public Function RebuildGutterRules(startPage As InDesign.Page, onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
        Return m_Cover.RebuildGutterRules(startPage, Options(onePageOnly))
    End Function

    Public Sub RebuildMarginalVerses(startPage As InDesign.Page, onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses
        m_Cover.RebuildMarginalVerses(startPage, Options(onePageOnly))
    End Sub

    Public Function UpdateHeaders(startPage As InDesign.Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
        ' The fourth argument is passed as Nothing.
        Return m_Cover.UpdateHeaders(startPage, withProgressBar, Options(onePageOnly), Nothing)
    End Function

    Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager
        m_Cover.ShowLibraryManager()
    End Sub

    Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
        ' The figure report is returned as the cover makes it, without the running sort order that
        ' ClsCommonDocumentProcedures applies across documents.
        Return m_Cover.HarvestIllustrationInformation()
    End Function

    Public Sub WhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double, ByRef footNoteSpacePrimary As Double,
                                ByRef totalBodySecondary As Double, ByRef totalFootnoteSecondary As Double, ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport
        ' The ByRef totals are never written, because the call throws before setting them.
        Throw New NotSupportedException("The white space report is for diglots.")
    End Sub

End Class
End Namespace
