Imports System.IO
Imports NetLoc
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Documents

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
    Private m_DocName As String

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
    Public Property IdDoc As InDesign.Document Implements Interfaces.ICommonDocumentProcedures.IdDoc
        Get
            Return m_IdDoc
        End Get
        Set(value As InDesign.Document)
            m_IdDoc = value
        End Set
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

    ''' <summary>The book's name in the job's files (the caller sets it; until then the InDesign document's name without ".indd").</summary>
    Public Property DocName As String
        Get
            If m_DocName Is Nothing Then
                Dim name As String = m_IdDoc.Name
                If name.EndsWith(".indd", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 5)
                Return name
            End If
            Return m_DocName
        End Get
        Set(value As String)
            m_DocName = value
        End Set
    End Property

    Private ReadOnly Property IDocName As String Implements Interfaces.ICommonDocumentProcedures.DocName
        Get
            Return DocName
        End Get
    End Property
#End Region

    Public Sub ApplyDefaultMasterToAllPages() Implements Interfaces.ICommonDocumentProcedures.ApplyDefaultMasterToAllPages
        Dim firstMasterSpread As InDesign.MasterSpread = CType(m_IdDoc.MasterSpreads.FirstItem(), InDesign.MasterSpread)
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
    ''' The object styles of an open document (the image styles alone with imageStylesOnly), from
    ''' the preferences and job of the active PA document, which must be this document.
    ''' </summary>
    Public Shared Sub SetupObjectStyles(idDoc As InDesign.Document, imageStylesOnly As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        If Not CheckAndGetActiveDocumentLocation(doc, book, job) OrElse doc.IdDoc.FullName <> idDoc.FullName Then
            Throw New InvalidPADataException("The document is not an open Publishing Assistant document.", Localizer.Str("The document is not an open Publishing Assistant document."))
        End If
        IDUtilities.SetupObjectStyles(False, idDoc, doc.DocPrefs, job, imageStylesOnly)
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
        m_ExternalNotes = DictionaryUtilities.UnionDictionary(If(appendToCollection, externalNotes, Nothing), DictionaryUtilities.NoteArrayToDictionary(noteStrings, docName))
        Return m_ExternalNotes
    End Function

#Region "The document's work, handed on where the program's own document does it"
    Private m_PADoc As PADocument
    Private Shared s_FigureHarvestSortOrder As Integer

    ''' <summary>
    ''' The program's document class for the same InDesign document: it does the page-by-page work
    ''' (notes, validation, gutter rules, headers, marginal verses, text adjustment, figure report)
    ''' that every kind of document shares.
    ''' </summary>
    Public ReadOnly Property PADoc As PADocument
        Get
            If m_PADoc Is Nothing Then m_PADoc = PADocument.CreatePADocument(m_Job, Nothing, m_IdDoc)
            Return m_PADoc
        End Get
    End Property

    ''' <summary>Where the program's members take a document (PADocument), the VB hands over the program's document for the same InDesign document.</summary>
    Public Shared Widening Operator CType(commonDoc As ClsCommonDocumentProcedures) As PADocument
        Return If(commonDoc Is Nothing, Nothing, commonDoc.PADoc)
    End Operator

    ''' <summary>Collects the header and footer texts of the pages.</summary>
    Public ReadOnly Property Gatherer1 As Headers.HeaderFooterDataGatherer
        Get
            Return PADoc.Gatherer
        End Get
    End Property

    Private Shared Function Options(onePageOnly As Boolean) As OperationOptions
        Return New OperationOptions().SetOnePageOnly(onePageOnly)
    End Function

    Public Function AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.ICommonDocumentProcedures.AdjustText
        Return PADoc.AdjustText(adjustType, oneLineOnly)
    End Function

    Public Sub SaveNoteEdits(pg As InDesign.Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.ICommonDocumentProcedures.SaveNoteEdits
        PADoc.SaveNoteEdits(pg, allPages, totalDocs, currentDoc, New OperationOptions())
    End Sub

    Public Sub PlaceNotesOnPages(startPage As InDesign.Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.ICommonDocumentProcedures.PlaceNotesOnPages
        PADoc.PlaceLibraryItemsAndNotesOnPages(startPage, validate, True, Options(onePageOnly))
    End Sub

    Public Function ValidatePages(startPage As InDesign.Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.ICommonDocumentProcedures.ValidatePages
        Return PADoc.ValidatePages(startPage, validateColumns, Options(onePageOnly))
    End Function

    Public Function RebuildGutterRules(startPage As InDesign.Page, onePageOnly As Boolean) As Boolean Implements Interfaces.ICommonDocumentProcedures.RebuildGutterRules
        Return PADoc.RebuildGutterRules(startPage, Options(onePageOnly))
    End Function

    ''' <summary>pageObj, the caller's page object when it has one, is not needed: the headers are read from the pages.</summary>
    Public Function UpdateHeaders(startPage As InDesign.Page, onePageOnly As Boolean, withProgressBar As Boolean, pageObj As Object) As Boolean
        Return PADoc.UpdateHeaders(startPage, withProgressBar, Options(onePageOnly), Nothing)
    End Function

    Public Sub RebuildMarginalVerses(startPage As InDesign.Page, onePageOnly As Boolean) Implements Interfaces.ICommonDocumentProcedures.RebuildMarginalVerses
        PADoc.RebuildMarginalVerses(startPage, Options(onePageOnly))
    End Sub

    ''' <summary>A figure report over several documents starts its sort order again.</summary>
    Public Shared Sub InitializeFigureHarvest()
        s_FigureHarvestSortOrder = 0
    End Sub

    ''' <summary>
    ''' The report rows of the document's figures; the sort order (the last column) goes on from the
    ''' documents reported before it and never goes backwards.
    ''' </summary>
    Public Function HarvestFigureInformation() As String Implements Interfaces.ICommonDocumentProcedures.HarvestFigureInformation
        Return Text.RegularExpressions.Regex.Replace(PADoc.HarvestIllustrationInformation(), ",""(\d+)""(?=\r?$)",
            Function(m)
                s_FigureHarvestSortOrder = Math.Max(s_FigureHarvestSortOrder + 1, CInt(m.Groups(1).Value))
                Return ",""" & s_FigureHarvestSortOrder.ToString() & """"
            End Function, Text.RegularExpressions.RegexOptions.Multiline)
    End Function
#End Region

#Region "Creating the document"
    ''' <summary>
    ''' Prepares a new document for the text whose files start with filePrefix: preferences,
    ''' the styles of filePrefix_styles.txt, object styles and master pages.
    ''' </summary>
    Public Function Create(filePrefix As String) As Boolean Implements Interfaces.ICommonDocumentProcedures.Create
        m_Doc.ProgressFormSetValue(1, False)
        SetupDocumentPreferences()
        LoadAllStyles(filePrefix & "_styles.txt")
        m_IdDoc.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
        SetupObjectStyles(True)
        ' "headFootRefText" is based on "head", so it needs the styles loaded above.
        IDUtilities.EnsureCharacterStyleExists("headFootRefText", m_IdDoc, "head")
        m_Doc.ProgressFormSetValue(2, False)
        CheckCancel()
        SetupMasterPages()
        m_Doc.ProgressFormSetValue(3, False)
        CheckCancel()
        Return True
    End Function

    ''' <summary>Page size, margins, columns, baseline grid and justification of the document, from its preferences.</summary>
    Public Sub SetupDocumentPreferences() Implements Interfaces.ICommonDocumentProcedures.SetupDocumentPreferences
        m_IdDoc.ViewPreferences.RulerOrigin = InDesign.idRulerOrigin.idSpreadOrigin
        m_IdDoc.MarginPreferences.ColumnDirection = If(m_DocPrefs.CJKLayout = CJKLayoutEnum.Vertical,
            InDesign.idHorizontalOrVertical.idVertical, InDesign.idHorizontalOrVertical.idHorizontal)
        IDApp.TaggedTextImportPreferences.StyleConflict = InDesign.idStyleConflict.idPublicationDefinition
        IDApp.TaggedTextImportPreferences.UseTypographersQuotes = False
        IDApp.TaggedTextImportPreferences.RemoveTextFormatting = False
        With m_IdDoc.DocumentPreferences
            .PageBinding = If(m_DocPrefs.RTLPageBinding, InDesign.idPageBindingOptions.idRightToLeft, InDesign.idPageBindingOptions.idLeftToRight)
            .PageOrientation = InDesign.idPageOrientation.idPortrait
            .PageHeight = m_DocPrefs.PageHeight
            .PageWidth = m_DocPrefs.PageWidth
            .FacingPages = True
        End With
        SetMargins(m_IdDoc.MarginPreferences)
        ' The baseline grid starts at the top margin moved up by whole lines until it is not negative.
        m_IdDoc.GridPreferences.BaselineGridRelativeOption = InDesign.idBaselineGridRelativeOption.idTopOfPageOfBaselineGridRelativeOption
        m_IdDoc.GridPreferences.BaselineDivision = m_DocPrefs.BodyLineSize
        m_IdDoc.GridPreferences.BaselineStart = If(m_DocPrefs.BodyLineSize > 0, m_DocPrefs.TopMargin Mod m_DocPrefs.BodyLineSize, 0)
        If m_IdDoc.TextPreferences.LinkTextFilesWhenImporting Then m_IdDoc.TextPreferences.LinkTextFilesWhenImporting = False
        ' Vertical justification and text-wrap justification are switched together.
        m_IdDoc.TextFramePreferences.VerticalJustification = If(m_DocPrefs.VerticalJustify, InDesign.idVerticalJustification.idJustifyAlign, InDesign.idVerticalJustification.idTopAlign)
        m_IdDoc.TextPreferences.JustifyTextWraps = m_DocPrefs.VerticalJustify
        m_IdDoc.TextPreferences.AbutTextToTextWrap = Not m_DocPrefs.VerticalJustify
    End Sub

    ''' <summary>The job's columns and margins (a study Bible has one column, its frames making the others).</summary>
    Private Sub SetMargins(margins As InDesign.MarginPreference)
        margins.ColumnCount = If(m_DocPrefs.StudyBible, 1, m_DocPrefs.NumberOfColumns)
        If Not m_DocPrefs.StudyBible Then margins.ColumnGutter = m_DocPrefs.ColumnGutter
        margins.Top = m_DocPrefs.TopMargin
        margins.Bottom = m_DocPrefs.BottomMargin
        margins.Left = m_DocPrefs.InsideMargin
        margins.Right = m_DocPrefs.OutsideMargin
    End Sub

    ''' <summary>Places the tagged-text styles file, which brings its style definitions into the document.</summary>
    Public Sub LoadAllStyles(stylesFileName As String) Implements Interfaces.ICommonDocumentProcedures.LoadAllStyles
        Dim styleTextFrame As IDTextFrame = m_IdDoc.TextFrames.IDAdd()
        IDUtilities.MyTextFramePlace(styleTextFrame, stylesFileName)
        styleTextFrame.Delete()
    End Sub

    ''' <summary>The first master spread gets two pages with the job's columns and margins, and the first page gets the master.</summary>
    Public Sub SetupMasterPages() Implements Interfaces.ICommonDocumentProcedures.SetupMasterPages
        Dim master As InDesign.MasterSpread = CType(m_IdDoc.MasterSpreads.FirstItem(), InDesign.MasterSpread)
        If m_IdDoc.DocumentPreferences.FacingPages Then
            While master.Pages.Count < 2
                master.Pages.Add(InDesign.idLocationOptions.idAtEnd, Type.Missing)
            End While
        End If
        For i As Integer = 1 To master.Pages.Count
            Dim masterPage As InDesign.Page = master.Pages.IDItem(i)
            masterPage.MarginPreferences.ColumnDirection = m_IdDoc.MarginPreferences.ColumnDirection
            SetMargins(masterPage.MarginPreferences)
        Next
        m_IdDoc.Pages.IDFirst().AppliedMaster = master
    End Sub
#End Region

#Region "Figures and notes"
    ''' <summary>The figures of the document's stories (those with more than two paragraphs), keyed "fig" + LinkID.</summary>
    Public Function GatherInlineFigsInDoc() As Dictionary(Of String, Figure)
        Dim figs As New Dictionary(Of String, Figure)
        For i As Integer = 1 To m_IdDoc.Stories.Count
            Dim story As InDesign.Story = m_IdDoc.Stories.IDItem(i)
            If story.Paragraphs.Count > 2 Then GatherFigsInObject(story, m_Job, figs)
        Next
        Return figs
    End Function

    ''' <summary>
    ''' Writes a caption edited in the document back into the figure's text: a caption ending in a
    ''' parenthesised part gives the caption before it and the reference in it (the ref attribute);
    ''' else only the caption changes.
    ''' </summary>
    Public Sub SaveCaptionEdits(caption As String, fig As Figure)
        If fig.FigTextObject Is Nothing Then Return
        Dim parts As String() = fig.FigText.Split("|"c)
        Dim captionIndex As Integer = If(parts.Length = 3, 1, 6)
        If caption.Contains("(") AndAlso caption.Trim().EndsWith(")", StringComparison.Ordinal) Then
            If caption = fig.Caption & " (" & fig.Reference & ")" Then Return
            Dim parenPos As Integer = caption.IndexOf("(", StringComparison.Ordinal)
            Dim reference As String = caption.Substring(parenPos + 1, caption.Length - parenPos - 2)
            parts(captionIndex) = caption.Substring(0, parenPos)
            If parts.Length = 3 Then
                parts(2) = PlaceAttribute(parts(2), "ref", reference)
            Else
                parts(7) = reference
            End If
        Else
            If caption = fig.Caption Then Return
            parts(captionIndex) = caption
        End If
        fig.FigTextObject.Contents = String.Join("|", parts)
    End Sub

    ''' <summary>Replaces the value of key="value" in an attribute string, or appends the pair.</summary>
    Private Shared Function PlaceAttribute(attributes As String, key As String, value As String) As String
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(attributes, "\b" & key & "=""[^""]*""")
        If m.Success Then Return attributes.Substring(0, m.Index) & key & "=""" & value & """" & attributes.Substring(m.Index + m.Length)
        Return If(attributes.Trim() = "", "", attributes.Trim() & " ") & key & "=""" & value & """"
    End Function

    ''' <summary>
    ''' Gives notes (of one type, e.g. those of one frame) the callers of the project's caller
    ''' sequence, starting again with these notes, in the body text and in the notes file's line
    ''' of each note (where a hidden callee keeps no caller). False when the project has no sequence.
    ''' </summary>
    Public Function RenumberNotes(noteType As String, externalNotes As Dictionary(Of String, String), scr As Paratext.Data.ScrText,
                                  notes As List(Of NoteInfo), hideCallee As Boolean, frameName As String) As Boolean
        Dim sequence As String() = TaggedTextUtilities.GetDefaultCallerSequence(noteType, scr).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If sequence.Length = 0 Then Return False
        For i As Integer = 0 To notes.Count - 1
            notes(i).Caller = sequence(i Mod sequence.Length)
            Dim line As String = Nothing
            If externalNotes IsNot Nothing AndAlso externalNotes.TryGetValue(notes(i).NoteId, line) Then
                externalNotes(notes(i).NoteId) = Text.RegularExpressions.Regex.Replace(line, "(<CharStyle:[fx]r>)[^<]*(<CharStyle:>)",
                    "${1}" & If(hideCallee, "", notes(i).Caller) & "${2}")
            End If
        Next
        Return True
    End Function
#End Region

End Class
End Namespace
