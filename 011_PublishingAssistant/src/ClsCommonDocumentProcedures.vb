Imports System.IO
Imports NetLoc
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
''' <summary>
''' The work that every kind of VB document (basic, vertical, diglot, study bible, concordance)
''' shares: it holds the document's InDesign document, preferences, project and job, and asks its
''' owner through events for the frames and pages that only the owner knows how to make.
''' </summary>
Public Class ClsCommonDocumentProcedures
    Implements Interfaces.ICommonDocumentProcedures

    ''' <summary>The kind of document, with the values of the program's PageTypeClass.</summary>
    Public Enum PageTypeClass
        BasicBible = Global.PublishingAssistant.PageTypeClass.BasicBible
        Diglot = Global.PublishingAssistant.PageTypeClass.Diglot
        VerticalBible = Global.PublishingAssistant.PageTypeClass.VerticalBible
        StudyBible = Global.PublishingAssistant.PageTypeClass.StudyBible
        Concordance = Global.PublishingAssistant.PageTypeClass.Concordance
    End Enum

    Public Event CreateMissingHeaderFrame(pg As InDesign.Page, ByRef headerFrame As IDTextFrame)
    Public Event CreateMissingFooterFrame(pg As InDesign.Page, ByRef footerFrame As IDTextFrame)
    Public Event CreateMissingNoteFrame(pg As InDesign.Page, ByRef noteFrame As IDTextFrame)
    ''' <summary>The text overflows: previousTextFrame is the last body frame, or existingPage the page to fill.</summary>
    Public Event NeedToAddPage(previousTextFrame As IDTextFrame, existingPage As InDesign.Page)

    Private m_IdDoc As InDesign.Document
    Private m_DocPrefs As ClsDocPreferences
    Private m_ScrText As Paratext.Data.ScrText
    Private m_AdjustmentProps As AdjustmentProperties
    Private m_Doc As ClsDocument
    Private m_IdBook As InDesign.Book
    Private m_Job As Job
    Private m_PageType As PageTypeClass
    Private m_ExternalNotes As Dictionary(Of String, String)

    Public Sub Init(idDoc As InDesign.Document, docPrefs As ClsDocPreferences, scrText As Paratext.Data.ScrText, adjustmentProps As AdjustmentProperties,
                    doc As ClsDocument, idBook As InDesign.Book, job As Job, pageType As PageTypeClass)
        m_IdDoc = idDoc
        m_DocPrefs = docPrefs
        m_ScrText = scrText
        m_AdjustmentProps = adjustmentProps
        m_Doc = doc
        m_IdBook = idBook
        m_Job = job
        m_PageType = pageType
        m_ExternalNotes = Nothing
    End Sub

#Region "Properties"
    Public ReadOnly Property IdDoc As InDesign.Document Implements Interfaces.ICommonDocumentProcedures.IdDoc
        Get
            Return m_IdDoc
        End Get
    End Property

    Public ReadOnly Property DocPrefs As ClsDocPreferences
        Get
            Return m_DocPrefs
        End Get
    End Property

    Private ReadOnly Property IDocPrefs As Interfaces.IDocPreferences Implements Interfaces.ICommonDocumentProcedures.DocPrefs
        Get
            Return m_DocPrefs
        End Get
    End Property

    Public ReadOnly Property Doc As ClsDocument
        Get
            Return m_Doc
        End Get
    End Property

    Private ReadOnly Property IDoc As Interfaces.IDocument Implements Interfaces.ICommonDocumentProcedures.Doc
        Get
            Return m_Doc
        End Get
    End Property

    Public ReadOnly Property ScrText As Paratext.Data.ScrText Implements Interfaces.ICommonDocumentProcedures.ScrText
        Get
            Return m_ScrText
        End Get
    End Property

    Public ReadOnly Property AdjustmentProps As AdjustmentProperties Implements Interfaces.ICommonDocumentProcedures.AdjustmentProps
        Get
            Return m_AdjustmentProps
        End Get
    End Property

    Public ReadOnly Property IdBook As InDesign.Book Implements Interfaces.ICommonDocumentProcedures.IdBook
        Get
            Return m_IdBook
        End Get
    End Property

    Public ReadOnly Property Job As Job Implements Interfaces.ICommonDocumentProcedures.Job
        Get
            Return m_Job
        End Get
    End Property

    Public ReadOnly Property PageType As PageTypeClass
        Get
            Return m_PageType
        End Get
    End Property

    ''' <summary>The book's name in the job's files: the InDesign document's name without ".indd".</summary>
    Public ReadOnly Property DocName As String Implements Interfaces.ICommonDocumentProcedures.DocName
        Get
            Dim name As String = m_IdDoc.Name
            If name.EndsWith(".indd", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 5)
            Return name
        End Get
    End Property
#End Region

    Public Sub ApplyDefaultMasterToAllPages() Implements Interfaces.ICommonDocumentProcedures.ApplyDefaultMasterToAllPages
        Dim firstMasterSpread As InDesign.MasterSpread = m_IdDoc.MasterSpreads.IDFirst()
        For i As Integer = 1 To m_IdDoc.Spreads.Count
            m_IdDoc.Spreads.Item(i).AppliedMaster = firstMasterSpread
        Next
    End Sub

    Public Sub SetupObjectStyles() Implements Interfaces.ICommonDocumentProcedures.SetupObjectStyles
        SetupObjectStyles(False)
    End Sub

    Public Sub SetupObjectStyles(creatingNewDoc As Boolean)
        IDUtilities.SetupObjectStyles(creatingNewDoc, m_IdDoc, m_DocPrefs, m_Job, False)
    End Sub

    ''' <summary>
    ''' Labels the unlabelled text frames of a page as its body frames ("body" + column + "_" +
    ''' page name, counting down from the page's column count) and gives them the BodyFrame style.
    ''' </summary>
    Public Sub LabelBodyFrames(pg As InDesign.Page) Implements Interfaces.ICommonDocumentProcedures.LabelBodyFrames
        Dim colsNeeded As Integer = pg.MarginPreferences.ColumnCount
        For j As Integer = 1 To pg.TextFrames.Count
            Dim frame As InDesign.TextFrame = pg.TextFrames.Item(j)
            If frame.Label.Length = 0 Then
                ' A stroke of exactly 1 is cleared before the BodyFrame object style is applied.
                If CDbl(frame.StrokeWeight) = 1.0 Then frame.StrokeWeight = 0
                IDUtilities.ApplyObjectStyleToObject(m_IdDoc, frame, "BodyFrame")
                frame.Label = "body" & colsNeeded.ToString() & "_" & pg.Name
                colsNeeded -= 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' The book's notes (Import\project_book_notes.txt, UTF-16, one "f0001|tagged text" line a
    ''' note) keyed docName_f0001. Without appending, a non-empty collection already read is
    ''' returned as it is; appending rereads the file into the given collection.
    ''' </summary>
    Public Function GetExternalNotes(docName As String, appendToCollection As Boolean, externalNotes As Dictionary(Of String, String)) As Dictionary(Of String, String)
        If Not appendToCollection AndAlso m_ExternalNotes IsNot Nothing AndAlso m_ExternalNotes.Any() Then Return m_ExternalNotes
        Dim fileName As String = Path.Combine(m_Job.ImportPath, m_ScrText.Name & "_" & docName & "_notes.txt")
        If Not File.Exists(fileName) Then
            Throw New InvalidPADataException(String.Format("{0} is missing from your computer.", fileName),
                                             String.Format(Localizer.Str("{0} is missing from your computer."), fileName))
        End If
        Dim noteStrings() As String = Split(File.ReadAllText(fileName, System.Text.Encoding.Unicode), vbCrLf)
        m_ExternalNotes = DictionaryUtilities.NoteArrayToDictionary(noteStrings, docName, If(appendToCollection, externalNotes, Nothing))
        Return m_ExternalNotes
    End Function

End Class
End Namespace
