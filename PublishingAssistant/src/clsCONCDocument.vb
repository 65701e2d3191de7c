' Builds and lays out a concordance document in InDesign. Create places an introduction file and a
' body file, threads the body text through per-column frames across as many pages as it needs, and
' then gives every page header, footer and gutter-rule frames. AdjustPage later works through the
' pages one at a time, handing each to a freshly initialised ClsCONCPage and then adding, deleting
' or re-flowing pages around the result. Shared state such as preferences, the InDesign document
' and progress reporting lives in m_CommonDoc, so Init must run before Create or any adjustment.
' Several interface members only show a message, return a fixed value or throw
' NotImplementedException, while others forward to m_CommonDoc.
Option Explicit On
Option Strict On
Imports System.IO
Imports InDesign
Imports NetLoc
Imports Paratext.Data
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports System.Windows.Forms

Namespace PublishingAssistant
''' <summary>
''' Concordance implementation of IDocInterface. Most interface members are private explicit
''' implementations, so callers reach them only through the interface.
''' </summary>
Friend Class ClsCONCDocument
    Implements Interfaces.IDocInterface

#Region " Properties \ Variables "

    ''' <summary>
    ''' Shared document procedures and state, created by Init. Every other member reads preferences,
    ''' the InDesign document, the job and the progress form through it. Its
    ''' CreateMissingHeaderFrame, CreateMissingFooterFrame and NeedToAddPage events are answered by
    ''' the handlers at the end of the class.
    ''' </summary>
    Private WithEvents m_CommonDoc As ClsCommonDocumentProcedures
    ''' <summary>
    ''' Page adjuster for the page that AdjustPage is currently processing. A new instance is
    ''' created for each page, and DoAdjustPage re-initialises it when it deletes an empty page and
    ''' steps back. Its header and footer events are served by this class.
    ''' </summary>
    Private WithEvents m_CONCPage As ClsCONCPage

#End Region ' Properties / Variables


#Region " Public Implementation - Stub routines for Interface "

    Private Sub MoveNote(tf As IDTextFrame, idSel As InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
        Throw New NotImplementedException
    End Sub

    Private Sub SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' Goes to the parameterless Append, which only shows a message and returns True.
    ''' </summary>
    Private Function Append(docName As String) As Boolean Implements Interfaces.IDocInterface.Append
        Return Append()
    End Function

    Private Sub ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
        m_CommonDoc.ApplyDefaultMasterToAllPages()
    End Sub

    ''' <summary>
    ''' Only informs the user; no page is changed.
    ''' </summary>
    Public Sub RebuildMarginalVerses(startPage As Page, onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses
        MsgBox(Localizer.Str("Verses in the margin are not supported for concordances", "", "", ""), MsgBoxStyle.OkOnly Or CType(IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), MsgBoxStyle))
    End Sub

    Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager
        Throw New NotImplementedException("Invalid library request for a concordance.")
    End Sub

    Private Sub WhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double,
                                 ByRef footNoteSpacePrimary As Double, ByRef totalBodySecondary As Double, ByRef totalFootnoteSecondary As Double,
                                 ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport

    End Sub

    ''' <summary>
    ''' Narrows the interface types to the concrete ClsDocPreferences and ClsDocument before calling
    ''' the private Init. CType throws InvalidCastException if other implementations are passed.
    ''' </summary>
    Private Sub Init(idDoc As Document, docPreferences As Interfaces.IDocPreferences, scrText As ScrText, adjustmentProperties As AdjustmentProperties, doc As Interfaces.IDocument, idBook As Book, job As Job) Implements Interfaces.IDocInterface.Init
        Init(idDoc, CType(docPreferences, ClsDocPreferences), scrText, adjustmentProperties, CType(doc, ClsDocument), idBook, job)
    End Sub

    Private Function AdjustPage(startPage As Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
        Return AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst)
    End Function

    Private Function AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
        Return m_CommonDoc.AdjustText(adjustType, oneLineOnly)
    End Function

    Private Function IDocInterface_Create(docName As String) As Boolean Implements Interfaces.IDocInterface.Create
        Return Create(docName)
    End Function

    ''' <summary>
    ''' The page is added with no previous body frame, so AddPage finds the frame to thread from on
    ''' the preceding page.
    ''' </summary>
    Private Sub AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
        AddPage(Nothing)
    End Sub

    Private Sub Close() Implements Interfaces.IDocInterface.Close
    End Sub

    Private Sub SaveNoteEdits(pg As Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
    End Sub

    Private Sub SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
    End Sub

    Private Sub InsertIllustrations(startPage As Page) Implements Interfaces.IDocInterface.InsertIllustrations
    End Sub

    ''' <summary>
    ''' A concordance has no figures here, so an empty string is returned.
    ''' </summary>
    Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
        Return ""
    End Function

    Private Sub PlaceNotesOnPages(startPage As Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
    End Sub

    Private Sub SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
        m_CommonDoc.SetupObjectStyles()
    End Sub

    Private Function ValidatePages(startPage As Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
        Return m_CommonDoc.ValidatePages(startPage, onePageOnly, validateColumns)
    End Function

    Private Function RebuildGutterRules(startPage As Page, onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
        Return m_CommonDoc.RebuildGutterRules(startPage, onePageOnly)
    End Function

    Private Function UpdateHeaders(startPage As Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
        Return m_CommonDoc.UpdateHeaders(startPage, onePageOnly, withProgressBar, Nothing)
    End Function

#End Region ' Public Implementation - Stub routines for Interface

#Region " Public Routines "

    ''' <summary>
    ''' Reports that appending is unsupported, yet still returns True.
    ''' </summary>
    Private Function Append() As Boolean
        MsgBox(Localizer.Str("Append not supported for Concordances", "", "", ""), MsgBoxStyle.OkOnly Or CType(IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), MsgBoxStyle))
        Return True
    End Function

#End Region ' Public Routines

#Region " Private Routines "

    ''' <summary>
    ''' Must run before any other member, because everything else reaches the document through
    ''' m_CommonDoc. The page type passed on tells the common procedures that they are working on a
    ''' concordance.
    ''' </summary>
    Private Sub Init(idDoc As Document, docPreferences As ClsDocPreferences, scrText As ScrText, adjustmentProperties As AdjustmentProperties,
                     doc As ClsDocument, idBook As Book, job As Job)
        m_CommonDoc = New ClsCommonDocumentProcedures
        m_CommonDoc.Init(idDoc, docPreferences, scrText, adjustmentProperties, doc, idBook, job, ClsCommonDocumentProcedures.PageTypeClass.Concordance)

        ' A CJK layout without a CJK edition of InDesign only raises a warning. Initialisation
        ' still completes, and the caller is not told.
        If m_CommonDoc.DocPrefs.CJKLayout <> 0 AndAlso Not IDUtilities.CJKIdInstalled() Then
            MsgBox(Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project", "", "", ""), CType(IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), MsgBoxStyle))
        End If
    End Sub

    ''' <summary>
    ''' Adjusts one page, or every page from startPage to the end, and returns False if any page's
    ''' adjustment failed. Each page gets a new ClsCONCPage, gutter rules are redrawn after each
    ''' page, and the loop can be cancelled through CheckCancel.
    ''' </summary>
    Private Function AdjustPage(startPage As Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean) As Boolean
        m_CONCPage = New ClsCONCPage
        Dim pg As Page = startPage
        m_CONCPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
        ' Clears the shared cancel flag so that an earlier cancel does not stop this run.
        ProgressCancel = False
        Dim success As Boolean

        ' Single-page mode uses a two-step progress bar and does not go on to later pages, even if
        ' this page pushes text onto them.
        If onePageOnly Then
            m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & Localizer.Str("Adjusting note frames", "", "", ""))
            m_CommonDoc.Doc.ProgressFormSetValue(1, False)
            If resetPagesFirst Then m_CONCPage.ResetPageToDefaults()
            AdjustIntroFrameIfNecessary(pg)
            success = DoAdjustPage(pg, m_CONCPage, handleHeaders)
            m_CONCPage.AdjustGutterRule(False)
        Else
            ' success starts as True and is cleared by the first failing page; later pages cannot
            ' set it back.
            success = True
            ' The bar is sized to the page count plus three and starts at the offset of startPage
            ' from the first page, so a run that begins mid-document shows partial progress at
            ' once.
            m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count + 3, m_CommonDoc.DocName & ": " & Localizer.Str("Adjusting note frames", "", "", ""))
            m_CommonDoc.Doc.ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_CommonDoc.IdDoc.Pages.IDFirst()), False)

            Do
                If resetPagesFirst Then m_CONCPage.ResetPageToDefaults()
                AdjustIntroFrameIfNecessary(pg)
                Dim presult As Boolean = DoAdjustPage(pg, m_CONCPage, handleHeaders)
                If Not presult Then success = False
                m_CONCPage.AdjustGutterRule(False)
                CheckCancel()
                ' Stops at the last page, or at the first failure unless IgnoreProblems is set.
                ' The last page's name is read again on each pass because DoAdjustPage and AddPage
                ' may add or delete pages while the loop runs.
                If pg.Name = m_CommonDoc.IdDoc.Pages.IDLast().Name OrElse (Not presult AndAlso Not IgnoreProblems) Then Exit Do
                ' DoAdjustPage may already have moved pg back one page after deleting an empty
                ' page. In that case IDNext returns the page that followed the deleted one.
                pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
                IDUtilities.MySetActivePage(pg)
                ' A fresh adjuster for each page keeps the previous page's state from carrying
                ' over.
                m_CONCPage = New ClsCONCPage
                m_CONCPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                m_CommonDoc.Doc.ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_CommonDoc.IdDoc.Pages.IDFirst()), False)
            Loop

        End If

        ' A beep is the only failure signal besides the return value.
        If Not success Then UI.Beep()
        Return success
    End Function

    ''' <summary>
    ''' Builds the document from three files in the job's import folder whose names start with the
    ''' project name, an underscore and docName. For example, docName CONC with project ABC reads
    ''' ABC_CONC_intro.txt, ABC_CONC.txt and ABC_CONC_header.txt. Placement has to finish before
    ''' page setup, because SetupCreatedPages walks every page that the body text produced.
    ''' </summary>
    Private Function Create(docName As String) As Boolean
        m_CommonDoc.DocName = docName
        m_CommonDoc.Doc.ProgressFormSetMax(3, m_CommonDoc.DocName & ": " & Localizer.Str("Initializing", "", "", ""))

        Dim success As Boolean

        Dim contentsFileName As String = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)
        success = m_CommonDoc.Create(contentsFileName)
        ' If placing or page setup returns False, so does Create.
        If Not PlaceFiles(contentsFileName & "_intro.txt", contentsFileName & ".txt") Then Return False
        ' Page setup starts at page 1, so every page created during placement gets a header, a
        ' footer and a gutter rule.
        If Not SetupCreatedPages(contentsFileName & "_header.txt", 1) Then Return False
        success = True

        Return success
    End Function

    ''' <summary>
    ''' Appends a page with one threaded body frame per margin column, plus a header, a footer and a
    ''' gutter rule, and returns it. previousBodyFrame is the frame the new page's first column
    ''' threads from; when it is Nothing, the frame is looked up on the preceding page. The active
    ''' page is restored afterwards, so adding pages does not move the user's view.
    ''' </summary>
    Private Function AddPage(Optional previousBodyFrame As IDTextFrame = Nothing) As Page
        Dim pg As Page
        Dim selectedPage As Page = IDO.ActivePage(PAGlobal.IDApp.ActiveWindow)

        ' Lets pending Windows messages run before and after the book pagination setting is
        ' changed.
        System.Windows.Forms.Application.DoEvents()
        If m_CommonDoc.IdBook IsNot Nothing Then m_CommonDoc.IdBook.AutomaticPagination = False
        System.Windows.Forms.Application.DoEvents()
        Dim newPage As Page = m_CommonDoc.IdDoc.Pages.Add

        ' Add the number of columns specified in the configuration
        '-----------------------------------------------------------
        Dim pageWidth As Double
        Dim left As Double
        ' pageWidth is the width left for columns after both margins and all gutters. For example,
        ' a page whose right bound is 612, with 36 margins, two columns and a 12 gutter, gives 612
        ' - 36 - 36 - 12 = 528, so each column is 264 wide. Only the starting x differs between
        ' the branches: page left plus left margin for right-hand RTL pages, the Left margin value
        ' for right-hand LTR pages, and the Right margin value for left-hand pages.
        If newPage.Side = idPageSideOptions.idRightHand Then
            If m_CommonDoc.DocPrefs.RTL Then
                ' For languages that twin adjacent pages together on the left (like Arabic) we count columns from the right
                pageWidth = newPage.IDBounds()(3) - newPage.MarginPreferences.IDRight() - newPage.MarginPreferences.IDLeft() - (newPage.MarginPreferences.ColumnCount - 1) * newPage.MarginPreferences.IDColumnGutter()
                left = newPage.IDBounds()(1) + newPage.MarginPreferences.IDLeft()
            Else
                pageWidth = newPage.IDBounds()(3) - newPage.MarginPreferences.IDRight() - newPage.MarginPreferences.IDLeft() - (newPage.MarginPreferences.ColumnCount - 1) * newPage.MarginPreferences.IDColumnGutter()
                left = CDbl(newPage.MarginPreferences.Left)
            End If
        Else
            pageWidth = newPage.IDBounds()(3) - newPage.MarginPreferences.IDRight() - newPage.MarginPreferences.IDLeft() - (newPage.MarginPreferences.ColumnCount - 1) * newPage.MarginPreferences.IDColumnGutter()
            left = CDbl(newPage.MarginPreferences.Right)
        End If
        Dim columnWidth As Double = pageWidth / newPage.MarginPreferences.ColumnCount
        ' The first master spread is applied to every page added here.
        newPage.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem

        Dim start, stop_Renamed, inc As Integer
        ' RTL counts columns down from the last index, so the rightmost column is created and
        ' threaded first. Labels still follow position, so with two columns body2 is created
        ' before body1.
        If m_CommonDoc.DocPrefs.RTL Then
            start = newPage.MarginPreferences.ColumnCount - 1
            stop_Renamed = 0
            inc = -1
        Else
            start = 0
            stop_Renamed = newPage.MarginPreferences.ColumnCount - 1
            inc = 1
        End If

        For i = start To stop_Renamed Step inc
            Dim idTF As IDTextFrame = newPage.TextFrames.IDAdd()
            SetupBodyFrameDefaults(idTF, m_CommonDoc)

            Dim bnds() As Double = idTF.IDGeometricBounds
            bnds(0) = newPage.MarginPreferences.IDTop()
            bnds(2) = newPage.IDBounds()(2) - newPage.MarginPreferences.IDBottom()

            ' Column i starts i column widths and i gutters from left. With left 36, width 264 and
            ' gutter 12, column 1 spans 312 to 576.
            bnds(1) = left + columnWidth * i + newPage.MarginPreferences.IDColumnGutter() * i
            bnds(3) = bnds(1) + columnWidth
            idTF.GeometricBounds = bnds
            idTF.TextFramePreferences.UseFixedColumnWidth = True
            idTF.Label = "body" & (i + 1).ToString

            ' Only the first column created needs an outside link. Each later one threads from the
            ' column made just before it, as set at the end of each pass.
            If previousBodyFrame Is Nothing Then
                ' This looks on the preceding page. If an intro frame labelled with the column
                ' count starts at the top margin (within one body line) and is not continued from
                ' an earlier page, the body chain is taken to end in the frame labelled one past
                ' the column count. Otherwise it ends in the frame labelled with the column count.
                Dim previousIntroFrame As IDTextFrame = IDUtilities.GetFrameByLabel("intro" & m_CommonDoc.DocPrefs.NumberOfColumns.ToString, m_CommonDoc.IdDoc.Pages.IDPrevious(newPage), True)
                If previousIntroFrame IsNot Nothing Then
                    If MathUtilities.DoubleEquals(previousIntroFrame.IDGeometricBounds(0), newPage.MarginPreferences.IDTop(), m_CommonDoc.DocPrefs.BodyLineSize) _
                           AndAlso IsNothing(previousIntroFrame.PreviousTextFrame) Then
                        previousBodyFrame = IDUtilities.GetFrameByLabel("body" & (m_CommonDoc.DocPrefs.NumberOfColumns + 1).ToString, m_CommonDoc.IdDoc.Pages.IDPrevious(newPage), True)
                    Else
                        previousBodyFrame = IDUtilities.GetFrameByLabel("body" & m_CommonDoc.DocPrefs.NumberOfColumns.ToString, m_CommonDoc.IdDoc.Pages.IDPrevious(newPage), True)
                    End If
                Else
                    previousBodyFrame = IDUtilities.GetFrameByLabel("body" & m_CommonDoc.DocPrefs.NumberOfColumns.ToString, m_CommonDoc.IdDoc.Pages.IDPrevious(newPage), True)
                End If
            End If
            ' Threading makes overflow from the previous frame continue in this column.
            idTF.PreviousTextFrame = previousBodyFrame
            previousBodyFrame = idTF
        Next

        ' Header, footer and gutter rule are added after the columns exist. No header file is
        ' passed, so the header gets the DefaultHeader text when one is set.
        CreateMissingHeaderFrame(newPage, "")
        CreateMissingFooterFrame(newPage)
        CreateGutterRule(newPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1.0, -1.0)
        pg = newPage
        IDUtilities.MySetActivePage(selectedPage)
        Return pg

    End Function

    ''' <summary>
    ''' Returns the page's existing footer frame, or makes one placed around the bottom margin. Its
    ''' height comes from the leading of the foot paragraph style converted to ruler units. The
    ''' foot, foot RightPg and foot LeftPg styles are created from head and foot when they are
    ''' missing.
    ''' </summary>
    Private Function CreateMissingFooterFrame(pg As Page) As IDTextFrame

        Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("footer", pg, True)
        If tf IsNot Nothing Then Return tf

        ' True only when pg is the document's first page.
        Dim leftPage As Boolean = pg.Name = m_CommonDoc.IdDoc.Pages.IDFirst().Name
        Dim bounds(), pageBnds() As Double

        tf = pg.TextFrames.IDAdd()
        SetStoryDirection(tf, m_CommonDoc.DocPrefs)
        IDUtilities.EnsureParagraphStyleExists("foot", m_CommonDoc.IdDoc, "head")
        IDUtilities.EnsureParagraphStyleExists("foot RightPg", m_CommonDoc.IdDoc, "foot")
        IDUtilities.EnsureParagraphStyleExists("foot LeftPg", m_CommonDoc.IdDoc, "foot")
        Dim footStyle As ParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("foot")

        Dim lineHeight As Double = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(footStyle), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

        bounds = tf.IDGeometricBounds()
        pageBnds = pg.IDBounds()
        ' A footer with content sits just under the bottom margin. Its bottom is lineHeight plus
        ' HeaderSpaceBelow below the margin line, and its top is one line plus one point above
        ' that. With ruler units in points, a 792 page, a 36 bottom margin, 12 leading and 6 space
        ' give a bottom of 792 - 36 + 18 = 774 and a top of 761.
        If m_CommonDoc.DocPrefs.FooterNotEmpty Then
            bounds(2) = pageBnds(2) - m_CommonDoc.DocPrefs.BottomMargin + (lineHeight + m_CommonDoc.DocPrefs.HeaderSpaceBelow)
            bounds(0) = bounds(2) - lineHeight - UnitUtilities.ConvertUnits(1.0, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            If m_CommonDoc.DocPrefs.CJKLayout = CJKLayoutEnum.Horizontal Then
                IDO.SetStoryOrientation(tf.ParentStory.StoryPreferences, idHorizontalOrVertical.idHorizontal)
            End If
            tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
            ' The frame text is set to the ChrW(24) character only when the preferences ask for a
            ' page number.
            If m_CommonDoc.DocPrefs.FooterContainsPageNumber Then
                tf.Contents = CStr(ChrW(24))
            End If

        ElseIf leftPage AndAlso m_CommonDoc.DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
            ' When the footer is otherwise empty but the first page needs its own page number, the
            ' frame sits inside the bottom margin. It ends at the margin line, rises one line plus
            ' half of HeaderSpaceBelow, and bottom-aligns its text.
            bounds(2) = pageBnds(2) - m_CommonDoc.DocPrefs.BottomMargin
            bounds(0) = bounds(2) - (lineHeight + m_CommonDoc.DocPrefs.HeaderSpaceBelow / 2)
            tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idBottomAlign
        Else
            ' Otherwise the footer is kept almost flat: lineHeight drops to 0.1 point, so the
            ' frame below the margin is barely taller than one point.
            lineHeight = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            bounds(2) = pageBnds(2) - m_CommonDoc.DocPrefs.BottomMargin + (lineHeight + m_CommonDoc.DocPrefs.HeaderSpaceBelow)
            bounds(0) = bounds(2) - lineHeight - UnitUtilities.ConvertUnits(1.0, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        End If

        tf.TextFramePreferences.TextColumnCount = 1
        ' Sent behind other frames; bounding-box wrap is applied below.
        tf.SendToBack()
        ' Left and right bounds are taken from the page margins using RTLPageBinding, whereas the
        ' header uses RTL for the same step.
        IDUtilities.AdjustGbLeftRightMargins(pg, bounds, m_CommonDoc.DocPrefs.RTLPageBinding)
        tf.GeometricBounds = bounds
        ' The label gets the page name appended, so page 5 gets footer5.
        tf.Label = "footer" & pg.Name
        IDUtilities.MySetTextWrapType(tf, "idBoundingBoxTextWrap")
        tf.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset

        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tf, "ReferenceHeaderFrame", False, False, False)
        tf.ParentStory.AppliedParagraphStyle = footStyle

        Return tf

    End Function

    ''' <summary>
    ''' Returns the page's existing header frame, or builds one just above the top margin. Text
    ''' comes from DefaultHeader when it is set, otherwise from headerFileName. After a placement
    ''' the result is stored back in DefaultHeader, so later pages reuse it without reading the file
    ''' again.
    ''' </summary>
    Private Function CreateMissingHeaderFrame(pg As Page, Optional headerFileName As String = "") As IDTextFrame

        Dim idHeader As IDTextFrame = IDUtilities.GetFrameByLabel("headerRef", pg, True)
        If idHeader IsNot Nothing Then Return idHeader

        ' Creates the side-specific head style from head when it is missing.
        If pg.Side = idPageSideOptions.idRightHand Then IDUtilities.EnsureParagraphStyleExists("head RightPg", m_CommonDoc.IdDoc, "head") ' make writing system appropriate headers
        If pg.Side = idPageSideOptions.idLeftHand Then IDUtilities.EnsureParagraphStyleExists("head LeftPg", m_CommonDoc.IdDoc, "head")
        Dim headStyle As ParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
        Dim lineHeight As Double = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(headStyle), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

        idHeader = pg.TextFrames.IDAdd()
        SetStoryDirection(idHeader, m_CommonDoc.DocPrefs)

        Dim bounds() As Double
        bounds = idHeader.IDGeometricBounds()
        ' The frame sits above the top margin: top = page top + TopMargin - (lineHeight +
        ' HeaderSpaceBelow), and bottom = top + lineHeight + 1 point. With a 36 top margin, 12
        ' leading and 6 space, the frame spans 18 to 31 in points.
        bounds(0) = pg.IDBounds()(0) + m_CommonDoc.DocPrefs.TopMargin - (lineHeight + m_CommonDoc.DocPrefs.HeaderSpaceBelow)

        bounds(2) = bounds(0) + lineHeight + UnitUtilities.ConvertUnits(1.0, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        idHeader.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
        If Len(m_CommonDoc.DocPrefs.DefaultHeader) > 0 Then
            idHeader.ParentStory.Contents = m_CommonDoc.DocPrefs.DefaultHeader
        ElseIf Len(headerFileName) > 0 Then
            Try
                IDUtilities.MyTextFramePlace(idHeader, headerFileName)
            Catch ex As System.Runtime.InteropServices.COMException
                ' COM error code 2 from placing is ignored and leaves the header empty; any other
                ' COM error is rethrown.
                If ex.ErrorCode = 2 Then
                Else
                    Throw
                End If
            End Try
            ' If the placed text is empty, DefaultHeader stays empty and the next page tries the
            ' file again.
            m_CommonDoc.DocPrefs.DefaultHeader = idHeader.ParentStory.IDContents()
        End If

        IDUtilities.AdjustGbLeftRightMargins(pg, bounds, m_CommonDoc.DocPrefs.RTL)
        idHeader.GeometricBounds = bounds
        idHeader.Label = "headerRef" & pg.Name
        idHeader.TextFramePreferences.TextColumnCount = 1

        IDUtilities.MySetTextWrapType(idHeader, "idBoundingBoxTextWrap")
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, idHeader, "ReferenceHeaderFrame", False, False, False)
        idHeader.ParentStory.AppliedParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.Item("head")
        Return idHeader
    End Function

    ''' <summary>
    ''' Walks the pages from startPage to the last one, labelling body frames and making sure each
    ''' page has a header, a footer and a gutter rule. Always returns True; cancellation is left to
    ''' CheckCancel.
    ''' </summary>
    Private Function SetupCreatedPages(headerFileName As String, Optional startPage As Integer = 1) As Boolean

        ' Set up the headerframe by filling in the text from the header.txt file
        '--------------------------------------------------------------------------
        m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count, m_CommonDoc.DocName & ": " & Localizer.Str("Adding Header/Note frames to each page", "", "", ""))
        Dim idPage As Page
        Dim pagecounter As Integer
        ' The page count is read once, when the For loop starts.
        For pagecounter = startPage To m_CommonDoc.IdDoc.Pages.Count
            m_CommonDoc.Doc.ProgressFormSetValue(pagecounter, True)
            CheckCancel()
            idPage = m_CommonDoc.IdDoc.Pages.IDItem(pagecounter)

            m_CommonDoc.LabelBodyFrames(idPage)

            Dim headerFrame As IDTextFrame = CreateMissingHeaderFrame(idPage, headerFileName)
            Dim footerFrame As IDTextFrame = CreateMissingFooterFrame(idPage)

            CreateGutterRule(idPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1.0, -1.0)

        Next

        ' After the loop, pagecounter is one past the page count.
        m_CommonDoc.Doc.ProgressFormSetValue(pagecounter, True)
        CheckCancel()

        idPage = m_CommonDoc.IdDoc.Pages.IDItem(startPage)

        ' SetupOMA is applied only to body1 of startPage, and only if that frame exists.
        Dim firstBodyFrame As IDTextFrame = IDUtilities.GetFrameByLabel("body1", idPage, True)
        If firstBodyFrame IsNot Nothing Then
            SetupOMA(firstBodyFrame, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
        End If

        ' clean up & exit
        '-----------------
        IDUtilities.MySetActivePage(idPage)

        Return True

    End Function

    ''' <summary>
    ''' Places the body file on the first page, makes sure the last page has its full set of
    ''' columns, places the intro, and then adds pages until the body no longer overflows. Returns
    ''' False only when placing the body file fails with COM error code 2; other errors propagate.
    ''' </summary>
    Private Function PlaceFiles(introFileName As String, bodyFileName As String) As Boolean
        m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & Localizer.Str("Flowing the body text into the document:", "", "", ""))
        m_CommonDoc.Doc.ProgressFormSetValue(1, True)

        Dim pg As Page = m_CommonDoc.IdDoc.Pages.IDFirst()
        Dim bodyFrame As IDTextFrame
        Dim oneFrameAdded As Integer
        Dim ppg As Page = pg

        Dim pt() As Double
        ' For RTL, the placement point is the right edge of the first frame on the page's master
        ' at the top margin; otherwise it is the top-left margin corner.
        If m_CommonDoc.DocPrefs.RTL AndAlso m_CommonDoc.DocPrefs.NumberOfColumns >= 1 Then
            ' Place the body text
            '----------------------
            Dim firstBodyFrame As IDTextFrame = CType(pg.AppliedMaster, MasterSpread).TextFrames.IDFirst()
            pt = {firstBodyFrame.IDGeometricBounds(3), pg.MarginPreferences.IDTop()}
        Else
            pt = {pg.MarginPreferences.IDLeft(), pg.MarginPreferences.IDTop()}
        End If

        Dim newBodyStory As Story
        Try
            newBodyStory = IDUtilities.MyPagePlace(pg, bodyFileName, pt, Nothing, False, True)
        Catch ex As System.Runtime.InteropServices.COMException
            If ex.ErrorCode = 2 Then
                Return False
            Else
                Throw
            End If
        End Try
        ' Placement that yields anything other than a Story is treated as unsupported and throws.
        If TypeOf newBodyStory Is Story Then
            newBodyStory.Label = m_CommonDoc.DocName & "_body"
        Else
            Throw New NotImplementedException
        End If
        ' The page's first text frame is taken as the placed body frame.
        bodyFrame = pg.TextFrames.IDFirst()
        SetStoryDirection(bodyFrame, m_CommonDoc.DocPrefs)
        SetDefaultParaDirection(m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs)
        CheckCancel()

        ' make sure there are enough columns on the last page to accept the body text (there is probably some extra overflow text due to the header frames on grouped lists.
        '-------------------------------------------------------------------------------------------------------------------------------------------
        bodyFrame = AddNecessaryColsToLastPage()

        m_CommonDoc.Doc.ProgressFormSetValue(2, True)
        CheckCancel()

        ' The progress bar is reset to five steps for the intro and overflow phase.
        m_CommonDoc.Doc.ProgressFormSetMax(5, m_CommonDoc.DocName & ": " & Localizer.Str("Setting up the introduction", "", "", ""))
        oneFrameAdded = 1
        m_CommonDoc.Doc.ProgressFormSetValue(oneFrameAdded, True)
        CheckCancel()

        ' interlock the intro frame with the rest of the text
        '----------------------------------------------------
        IDUtilities.MySetActivePage(ppg)
        ' The intro is placed before body overflow is checked, so the space its bounding-box wrap
        ' takes from the body is already accounted for.
        PlaceIntro(pg, introFileName)

        ' Each pass adds a page threaded after the current end of the body chain, then moves
        ' bodyFrame to the new end of the chain. The loop also ends when the new page's body1
        ' frame is empty, even if the chain still reports overflow.
        While bodyFrame.Overflows
            oneFrameAdded += 1
            m_CommonDoc.Doc.ProgressFormSetValue(oneFrameAdded, True)
            CheckCancel()
            pg = AddPage(bodyFrame)
            ' The next page is chained after the last body frame of this one.
            bodyFrame = bodyFrame.IDEndTextFrame()
            Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("body1", pg, True)

            If tf.IDContents() = "" Then Exit While
        End While

        m_CommonDoc.Doc.ProgressFormSetValue(5, True)
        IDUtilities.MySetActivePage(ppg)
        Return True
    End Function

    ''' <summary>
    ''' Completes the last page's columns and returns the frame the body text ends in. With exactly
    ''' NumberOfColumns frames, the thread end of the first frame is returned. With more frames than
    ''' that, nothing is added and the first frame is returned. Otherwise frames are added up to
    ''' NumberOfColumns, each as wide as the first, one gutter to the right (left for RTL) of the
    ''' previous frame, and threaded after it. For example, a first frame spanning 36 to 200 with a
    ''' 12 gutter and three columns gains frames at 212 to 376 and 388 to 552.
    ''' </summary>
    Private Function AddNecessaryColsToLastPage() As IDTextFrame

        Dim pg As Page = m_CommonDoc.IdDoc.Pages.IDLast()
        If pg.TextFrames.Count = m_CommonDoc.DocPrefs.NumberOfColumns Then
            Return pg.TextFrames.IDFirst().IDEndTextFrame()
        End If
        Dim prevTf As IDTextFrame = pg.TextFrames.IDFirst()
        Dim bounds() As Double = prevTf.IDGeometricBounds()
        ' y tracks the left bound of the most recently placed frame.
        Dim y As Double = bounds(1)
        Dim w As Double = bounds(3) - bounds(1)
        Dim i As Integer
        Dim aTf As IDTextFrame
        For i = pg.TextFrames.Count To m_CommonDoc.DocPrefs.NumberOfColumns - 1
            aTf = pg.TextFrames.IDAdd()
            SetStoryDirection(aTf, m_CommonDoc.DocPrefs)
            If m_CommonDoc.DocPrefs.RTL Then
                bounds(1) = y - w - CDbl(pg.MarginPreferences.ColumnGutter)
                bounds(3) = bounds(1) + w
            Else
                bounds(1) = y + w + CDbl(pg.MarginPreferences.ColumnGutter)
                bounds(3) = bounds(1) + w
            End If
            aTf.GeometricBounds = bounds
            y = aTf.IDGeometricBounds(1)

            aTf.PreviousTextFrame = prevTf
            prevTf = aTf
        Next

        Return prevTf
    End Function

    ''' <summary>
    ''' Places the intro file into a frame on pg and keeps adding chained intro frames on the
    ''' following pages, creating pages as needed, until the text fits. Returns False when the intro
    ''' is empty or missing (its frame is then deleted) or when a line cannot fit a column.
    ''' Otherwise it returns True once the final frame's bottom is settled.
    ''' </summary>
    Private Function PlaceIntro(pg As Page, introFileName As String) As Boolean

        Dim success As Boolean = False
        Dim prevFrame As IDTextFrame = Nothing
        Dim frame As IDTextFrame = Nothing
        Dim para As Paragraph
        Dim introStory As Story = Nothing


        Do
            If frame Is Nothing Then frame = AddIntroFrameToPage(pg, prevFrame)
            ' bounds is captured before SetupIntroFrame and is used only to flatten an empty intro
            ' below.
            Dim bounds() = Module1.DoubleArray(frame.GeometricBounds)
            SetupIntroFrame(pg, frame, prevFrame)
            ' Only the first frame reads the file; later frames receive their text through
            ' threading.
            If prevFrame Is Nothing Then
                Try
                    introStory = IDUtilities.MyTextFramePlace(frame, introFileName)
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = 2 Then
                        ' do nothing
                    Else
                        Throw
                    End If
                End Try
                ' A story shorter than two characters counts as no intro. This also covers a
                ' swallowed code 2 error, returning before introStory, which is still Nothing
                ' after that error, is used.
                If Len(frame.ParentStory.Contents) < 2 Then ' in case the intro file was empty or non-existant.
                    frame.Delete()
                    Return success
                End If
                introStory.Label = m_CommonDoc.DocName & "_intro"
            End If

            ' A lone paragraph mark, with or without a trailing space, counts as an empty intro.
            ' The frame is then squeezed to 0.01 pica, starting 0.02 pica above the top margin, so
            ' it stays in the document but takes no body space.
            If (frame.IDContents() = vbCr OrElse frame.IDContents() = vbCr & " ") AndAlso Not frame.Overflows Then
                ' This is an empty Intro. There is only a paragraph mark in the frame and there is no overflow.
                '----------------------------------------------------------------------------------------------
                ' The main goal here is to move the body text up to the header.
                bounds(0) = CDbl(pg.MarginPreferences.Top) - UnitUtilities.ConvertUnits(0.02, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
                bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
                frame.GeometricBounds = bounds
                Exit Do
            End If

            frame.BringToFront()

            ' if fits fill the page
            ' default fills the entire page (or as much of the page's text as will fit)
            If Not frame.Overflows Then
                ' A frame whose text all fits is shrunk, to its content when unthreaded or by
                ' fitting its bottom when it is part of a chain, and the loop ends.
                FitIntroFrame(pg, frame)
                IDUtilities.WaitForFrameToSettle(frame)
                Exit Do
            End If

            ' If 1) it overflows and 2) there is no intro text on this page and 3) there is no next frame.
            '----------------------------------------------------------------------------------------------
            ' The only case that hits here, I think is a too long string of letters.
            If frame.IDContents() = "" Then
                ' An overflowing frame that shows no text means the next paragraph cannot fit the
                ' column. The first paragraph left outside every frame supplies the style name for
                ' the message.
                para = IDUtilities.GetFirstParagraphInStoryThatIsNotInAFrame(frame)
                System.Windows.Forms.Application.DoEvents()
                MsgBox(Localizer.Str("A line in the Intro with the paragraph style '", "", "", "") & para.IDAppliedParagraphStyle().Name & Localizer.Str("' does not fit in the column. Try setting this style to a smaller point size.", "", "", ""),
                       CType(IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), MsgBoxStyle))
                Return success
            End If

            ' must vertically centre if last page in the story that contains intro text
            If m_CommonDoc.DocPrefs.VerticalJustify Then
                ' Full vertical justification spreads the lines of a full intro frame before the
                ' text moves on to the next page.
                frame.TextFramePreferences.VerticalJustification = idVerticalJustification.idJustifyAlign
                IDUtilities.WaitForFrameToSettle(frame)
            End If

            ' text still overset and more pauses to be flowed (not yet an infinite loop)

            prevFrame = frame ' prepare to flow onto the next page.
            frame = Nothing
            ' A page is appended when pg is the last page; otherwise the existing following page
            ' is used. The next pass adds a fresh intro frame there, chained to prevFrame.
            If m_CommonDoc.IdDoc.Pages.IDLast().Name = pg.Name Then
                pg = AddPage()
            Else
                pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
            End If
        Loop

        ' After the loop, frame is the last intro frame. Without vertical justification its bottom
        ' is snapped to the baseline grid; if that makes it overflow, it is refit and snapped
        ' again with the first flag set to True.
        If Not m_CommonDoc.DocPrefs.VerticalJustify AndAlso frame.IDContents() <> "" Then
            ' Set the bottom of the text-frame to align to the closest baseline grid.  Ask if you should increase the first line offset.
            ' if from the first causes overflow set it back to the closest.
            '------------------------------------------------------------
            IDUtilities.WaitForFrameToSettle(frame)
            SetFrameBottomToClosestBaselineGrid(frame, pg, False, False, False, m_CommonDoc.DocPrefs)
            If frame.Overflows Then
                FitIntroFrame(pg, frame)
                IDUtilities.WaitForFrameToSettle(frame)
                SetFrameBottomToClosestBaselineGrid(frame, pg, True, False, False, m_CommonDoc.DocPrefs)
            End If
        End If

        success = True
        Return success
    End Function

    ''' <summary>
    ''' Creates an unthreaded intro frame spanning the page between its margins, sent to the back,
    ''' with Paper fill and the IntroFrame object style.
    ''' </summary>
    Private Function AddIntroFrameToPage(pg As Page, tfPreviousIntro As IDTextFrame) As IDTextFrame
        ' Figure out what the dimentions of the text frame should be.
        '------------------------------------------------------------
        Dim tf As IDTextFrame = pg.TextFrames.IDAdd()
        SetStoryDirection(tf, m_CommonDoc.DocPrefs)

        Dim bounds() As Double = Module1.DoubleArray(tf.GeometricBounds)
        bounds(0) = CDbl(pg.MarginPreferences.Top) 'do not use topMargin() as this gets affected by header frames
        ' Only the first intro frame, and only when the footer carries no page number, stops one
        ' body line plus half of HeaderSpaceBelow short of the bottom margin. Continuation frames
        ' and page-number layouts run down to the margin.
        If tfPreviousIntro Is Nothing AndAlso Not m_CommonDoc.DocPrefs.FooterContainsPageNumber Then
            bounds(2) = Module1.DoubleArray(pg.Bounds)(2) - CDbl(pg.MarginPreferences.Bottom) - (m_CommonDoc.DocPrefs.BodyLineSize + m_CommonDoc.DocPrefs.HeaderSpaceBelow / 2)
        Else
            bounds(2) = Module1.DoubleArray(pg.Bounds)(2) - CDbl(pg.MarginPreferences.Bottom)
        End If


        IDUtilities.AdjustGbLeftRightMargins(pg, bounds, m_CommonDoc.DocPrefs.RTL)

        tf.GeometricBounds = bounds

        ' Organize the layers. This intro frame should be on the back layer
        '-------------------------------------------------------------------
        tf.SendToBack()

        tf.FillColor = m_CommonDoc.IdDoc.Swatches.Item("Paper")
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tf, "IntroFrame", False, False, False)
        Return tf
    End Function

    ''' <summary>
    ''' Continues an overflowing intro on the following page, appending a page when pg is the last
    ''' one, and chains a new intro frame after tfintro. The new frame is fitted only when tfintro
    ''' no longer reports overflow after the link.
    ''' </summary>
    Private Sub FlowIntroOntoNextPage(pg As Page, tfintro As IDTextFrame)
        Dim npg As Page
        If pg.Name = m_CommonDoc.IdDoc.Pages.IDLast().Name Then
            npg = AddPage(Nothing)
        Else
            npg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
        End If
        Dim tf As IDTextFrame = AddIntroFrameToPage(npg, tfintro)
        SetupIntroFrame(npg, tf, tfintro)
        If Not tfintro.Overflows Then FitIntroFrame(npg, tf)
    End Sub

    ''' <summary>
    ''' Labels the frame with the page name (intro3 on page 3) and makes it a single fixed-width,
    ''' top-aligned column with bounding-box wrap. It is threaded after tfPreviousIntro when one is
    ''' given.
    ''' </summary>
    Private Sub SetupIntroFrame(pg As Page, tfintro As IDTextFrame, tfPreviousIntro As IDTextFrame)
        tfintro.Label = "intro" & pg.Name
        tfintro.TextFramePreferences.TextColumnCount = 1
        IDUtilities.MySetTextWrapType(tfintro, "idBoundingBoxTextWrap")
        tfintro.TextFramePreferences.UseFixedColumnWidth = True
        tfintro.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
        SetupOMA(tfintro, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
        If tfPreviousIntro IsNot Nothing Then
            tfintro.PreviousTextFrame = tfPreviousIntro
        End If
    End Sub

    ''' <summary>
    ''' A standalone frame is fitted to its content; a frame that is part of a thread goes through
    ''' FitFrameBottomToText instead.
    ''' </summary>
    Private Sub FitIntroFrame(pg As Page, tfintro As IDTextFrame)

        If tfintro.PreviousTextFrame Is Nothing AndAlso tfintro.NextTextFrame Is Nothing Then
            tfintro.Fit(idFitOptions.idFitFrameToContent)
        Else ' I think a mounted head at the base of the page.
            IDUtilities.FitFrameBottomToText(tfintro, pg, m_CommonDoc.DocPrefs)
        End If

    End Sub

    ''' <summary>
    ''' Runs the ClsCONCPage adjustment for pg and repairs the pages around it: it adds a page for
    ''' overflow, continues an overflowed intro, deletes empty pages after pg and updates headers
    ''' when asked. pg is ByRef because an emptied page other than the first is deleted and pg is
    ''' moved to the page before it, so the caller's loop continues from there. An empty page with
    ''' nothing overflowing counts as success even if the adjustment failed.
    ''' </summary>
    Private Function DoAdjustPage(ByRef pg As Page, concPage As ClsCONCPage, handleHeaders As Boolean) As Boolean

        Dim ok As Boolean
        ok = concPage.AdjustPage()

        ' Overflow gets a new page right away, so the text has somewhere to go before the intro
        ' and empty-page checks run.
        If concPage.Overflows Then AddPage()    ' should not really need to be here but I guess it's possible

        ' The intro is continued only when the adjustment succeeded.
        If ok AndAlso concPage.IntroFrameHasOverflowed Then
            ' 'Flow Intro Onto next Page()
            '------------------------------
            FlowIntroOntoNextPage(pg, concPage.M_IntroFrame)
        End If

        If Not ok Then
            If concPage.PageIsEmpty AndAlso Not concPage.Overflows Then
                ok = True
            End If
        ElseIf pg.Name <> m_CommonDoc.IdDoc.Pages.IDLast().Name Then
            ' if the last body line is a group head, need to delete the page we move it to
            '---------------------------------------------------------------------------------
            If Not concPage.Overflows Then
                Dim npg As Page
                ' Pages after pg are removed while they are empty, stopping at the first page with
                ' content or at the last page; each is judged by its own ClsCONCPage. Because pg
                ' stays put, each deletion makes IDNext return the page that followed the deleted
                ' one.
                Do Until pg.Name = m_CommonDoc.IdDoc.Pages.IDLast().Name
                    npg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
                    Dim tpg As New ClsCONCPage
                    tpg.Init(npg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                    If tpg.PageIsEmpty Then
                        npg.Delete()
                    Else
                        Exit Do
                    End If
                Loop
            End If
        End If

        ' Headers and footers are refreshed after pages have been deleted or added, so they
        ' reflect the final text on pg.
        If handleHeaders Then concPage.UpdateHeaderFooter()

        System.Windows.Forms.Application.DoEvents()

        ' The first page is never deleted here, even when it is empty.
        If concPage.PageIsEmpty Then
            If pg.Name <> m_CommonDoc.IdDoc.Pages.IDFirst().Name Then
                ' empty page, delete and reset for calling routine.
                Dim pgd As Page = pg
                pg = m_CommonDoc.IdDoc.Pages.IDPrevious(pg)
                pgd.Delete()
                ' The shared adjuster, not concPage, is re-initialised on the new pg, so the
                ' caller's gutter-rule step acts on the page that remains.
                m_CONCPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
            End If
        ElseIf concPage.Overflows Then  ' Add page if needed
            ' A page that still overflows at this point gets another page added.
            AddPage()
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Only pages after the first are checked. An intro frame that overflows and whose top is
    ''' within tolerance of the top margin has its bottom refit to the text.
    ''' </summary>
    Private Sub AdjustIntroFrameIfNecessary(pg As Page)
        ' check to see if the intro frame is anchored to the middle of the page
        ' if so check to see that it still fits.
        '--------------------------------------------------------------
        If pg.Name <> m_CommonDoc.IdDoc.Pages.IDFirst().Name Then
            Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("intro", pg, True)
            If tf IsNot Nothing Then
                If tf.Overflows Then
                    If MathUtilities.PrettyDarnClose(Module1.DoubleArray(tf.GeometricBounds)(0), CDbl(pg.MarginPreferences.Top)) Then
                        IDUtilities.FitFrameBottomToText(tf, pg, m_CommonDoc.DocPrefs)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ClsCONCPage asks for a header or footer frame through an event and receives it through the
    ''' ByRef argument. These handlers and the m_CommonDoc ones below all use the same creation
    ''' routines, with no header file.
    ''' </summary>
    Private Sub m_CONCPage_CreateMissingHeaderFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_CONCPage.CreateMissingHeaderFrame
        tf = CreateMissingHeaderFrame(pg, "")
    End Sub

    Private Sub m_CONCPage_CreateMissingFooterFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_CONCPage.CreateMissingFooterFrame
        tf = CreateMissingFooterFrame(pg)
    End Sub

    Private Sub m_commonDoc_CreateMissingHeaderFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingHeaderFrame
        tf = CreateMissingHeaderFrame(pg, "")
    End Sub

    Private Sub m_commonDoc_CreateMissingFooterFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingFooterFrame
        tf = CreateMissingFooterFrame(pg)
    End Sub

    ''' <summary>
    ''' The new page's first column threads from previousTextFrame.
    ''' </summary>
    Private Sub m_commonDoc_NeedToAddPage(previousTextFrame As IDTextFrame, pg As Page) Handles m_CommonDoc.NeedToAddPage
        AddPage(previousTextFrame)
    End Sub

#End Region ' Private Routines

End Class
End Namespace
