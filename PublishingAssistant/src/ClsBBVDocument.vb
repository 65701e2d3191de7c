Imports System.IO
Imports System.Runtime.InteropServices
Imports PtxUtils
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Class ClsBBVDocument
    Implements PublishingAssistant.Interfaces.IDocInterface
    Private WithEvents m_CommonDoc As ClsCommonDocumentProcedures
    Private WithEvents m_BBPage As ClsBBVPage

    Private Sub IDocInterface_MoveNote(tf As IDTextFrame, idSel As InDesign.InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
        Throw New NotImplementedException
    End Sub
    Private Sub IDocInterface_SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
        Throw New NotImplementedException
    End Sub
    Private Function IDocInterface_Append(docName As String) As Boolean Implements Interfaces.IDocInterface.Append
        Return Append(docName)
    End Function
    Private Sub IDocInterface_WhiteSpaceReport(ByRef totalBody_Primary As Double, ByRef totalFootnote_Primary As Double, ByRef extraBodySpace_Primary As Double, ByRef footNoteSpace_Primary As Double, ByRef totalBody_Secondary As Double, ByRef totalFootnote_Secondary As Double, ByRef extraBodySpace_Secondary As Double, ByRef footNoteSpace_Secondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport
    End Sub
    Private Sub IDocInterface_ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
        m_CommonDoc.ApplyDefaultMasterToAllPages()
    End Sub
    Private Sub IDocInterface_Init(iddoc_ As InDesign.Document, docPrefs_ As Interfaces.IDocPreferences, scrText_ As Paratext.Data.ScrText, adjustmentProps_ As AdjustmentProperties, doc_ As Interfaces.IDocument, idBook_ As InDesign.Book, job_ As Job) Implements Interfaces.IDocInterface.Init
        Init(iddoc_, CType(docPrefs_, ClsDocPreferences), scrText_, adjustmentProps_, CType(doc_, ClsDocument), idBook_, job_)
    End Sub
    Private Function IDocInterface_AdjustPage(startPage As InDesign.Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
        Return AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst, doNotShrink)
    End Function
    Private Function IDocInterface_AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
        Return m_CommonDoc.AdjustText(adjustType, oneLineOnly)
    End Function
    Private Function IDocInterface_Create(docName As String) As Boolean Implements Interfaces.IDocInterface.Create
        Return Create(docName)
    End Function
    Private Sub IDocInterface_AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
        ' Both flags are ignored here. A page is always appended at the end and threaded from the
        ' previous page's last body column.
        AddPage(Nothing)
    End Sub
    Private Sub IDocInterface_Close() Implements Interfaces.IDocInterface.Close
    End Sub
    Private Sub IDocInterface_SaveNoteEdits(pg As InDesign.Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
        m_CommonDoc.SaveNoteEdits(pg, allPages, totalDocs, currentDoc)
    End Sub
    Private Sub IDocInterface_SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
        SaveCaptionEdits()
    End Sub
    Private Sub IDocInterface_InsertIllustrations(startPage As InDesign.Page) Implements Interfaces.IDocInterface.InsertIllustrations
        InsertIllustrations(startPage)
    End Sub
    Private Sub IDocInterface_PlaceNotesOnPages(startPage As InDesign.Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
        m_CommonDoc.PlaceNotesOnPages(startPage, onePageOnly, validate)
    End Sub
    ''' <summary>
    ''' Marginal verses are not built for vertical bibles; this only shows a message.
    ''' </summary>
    Public Sub RebuildMarginalVerses(startPage As InDesign.Page, onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses
        ' IIf returns Object, so the style is converted back; RTL reading is used only for an RTL
        ' interface.
        Dim style As MsgBoxStyle = CInt(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
        MsgBox(NetLoc.Localizer.Str("Verses in the margin are not supported for vertical bibles"), style)
    End Sub
    Private Sub IDocInterface_SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
        m_CommonDoc.SetupObjectStyles()
    End Sub
    Private Function IDocInterface_ValidatePages(startPage As InDesign.Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
        Return m_CommonDoc.ValidatePages(startPage, onePageOnly, validateColumns)
    End Function
    Private Function IDocInterface_RebuildGutterRules(startPage As InDesign.Page, onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
        Return m_CommonDoc.RebuildGutterRules(startPage, onePageOnly)
    End Function
    Private Function IDocInterface_UpdateHeaders(startPage As InDesign.Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
        Return m_CommonDoc.UpdateHeaders(startPage, onePageOnly, withProgressBar, Nothing)
    End Function
    ''' <summary>
    ''' Appends a book file to the indesign document
    ''' </summary>
    ''' <param name="docName"></param>
    ''' <returns>True = success.</returns>
    ''' <remarks></remarks>
    Private Function Append(docName As String) As Boolean
        m_CommonDoc.DocName = docName
        Dim success As Boolean = False
        Dim firstPageNumberOfNewDoc As Integer

        ' Start progress meter
        m_CommonDoc.Doc.ProgressFormSetMax(3, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Initializing"))
        ' The three files must be named "<ScrText.Name>_<docName>" plus "_intro.txt", ".txt" and
        ' "_header.txt" in ImportPath. Any missing one shows a message and returns False before
        ' the document is touched.
        Dim textFilesPrefix = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)
        Dim style As MsgBoxStyle = CInt(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
        If Not File.Exists(textFilesPrefix & "_intro.txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & "_intro.txt", style)
            Return success
        End If
        If Not File.Exists(textFilesPrefix & ".txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & ".txt", style)
            Return success
        End If
        If Not File.Exists(textFilesPrefix & "_header.txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & "_header.txt", style)
            Return success
        End If

        ' Prep work done. Update progress meter...
        m_CommonDoc.Doc.ProgressFormSetValue(3, False) ' we are initialized now.
        PAGlobal.CheckCancel()


        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Add the text to the InDesign Document

        firstPageNumberOfNewDoc = m_CommonDoc.IdDoc.Pages.Count
        ' Appending saves the document and adds one page before placing.
        If Not PlaceFiles(textFilesPrefix & "_intro.txt", textFilesPrefix & ".txt", True) Then
            Return success
        End If
        ' The page count was taken before placing, so this index is the old last page. If it is no
        ' longer the last page, the new pages begin at the next index and only those get frames.
        If m_CommonDoc.IdDoc.Pages.IDItem(firstPageNumberOfNewDoc).Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id Then
            If Not SetupCreatedPages(textFilesPrefix & "_header.txt", firstPageNumberOfNewDoc + 1) Then
                Return success
            End If
        End If
        ' Activates the page that was last before the append.
        IDUtilities.MySetActivePage(m_CommonDoc.IdDoc.Pages.IDItem(firstPageNumberOfNewDoc))
        success = True
        Return success
    End Function

    Private Sub Init(idDoc As InDesign.Document, docPreferences As ClsDocPreferences, scrText As Paratext.Data.ScrText, adjustmentProperties As AdjustmentProperties, doc As ClsDocument, idBook As InDesign.Book, job As Job)
        ' Initialize commonDoc
        m_CommonDoc = New ClsCommonDocumentProcedures()
        ' Shared procedures run with the VerticalBible page type for this document.
        m_CommonDoc.Init(idDoc, docPreferences, scrText, adjustmentProperties, doc, idBook, job, ClsCommonDocumentProcedures.PageTypeClass.VerticalBible)
        ' Display a warning if the CJKPreferences are used but no CJK version of InDesign is installed.
        ' Often we tell InDesign to use the CJKPreferences so that it will produce lines with an optical edge when no body text lines are specified for a paragraph.
        ' Using the CJK preferences automatically applies some Japanese kinsoku and Dash separation to the text as well. This of course is not a problem for our purposes unless
        ' justification = forced which puts big holes in many of the vertical lines.
        If m_CommonDoc.DocPrefs.CJKLayout Then
            If Not IDUtilities.CJKIdInstalled Then MsgBox(NetLoc.Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project"))
        End If
    End Sub
    Private Function AdjustPage(
            ByVal startPage As InDesign.Page, ByVal onePageOnly As Boolean,
            ByVal handleHeaders As Boolean, ByVal resetPagesFirst As Boolean, ByVal doNotShrink As Boolean) As Boolean
        Dim adjustmentSuccess As Boolean
        Dim colBalanceSuccess As Boolean = True
        ' m_BBPage is declared WithEvents, so each new instance put in the field becomes the one
        ' whose events reach the handlers in this class.
        m_BBPage = New ClsBBVPage()
        Dim pg = startPage

        m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)

        ' Clears any cancel flag left from earlier work before the CheckCancel calls below.
        PAGlobal.ProgressCancel = False
        If onePageOnly Then
            ' Start progress meter
            m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adjusting note frames"))

            ' Update the progress meter for grouping the second page
            m_CommonDoc.Doc.ProgressFormSetValue(1, False)
            If resetPagesFirst Then
                m_BBPage.ResetPageToDefaults()
            End If
            adjustmentSuccess = DoAdjustPage(pg, m_BBPage, handleHeaders, colBalanceSuccess, doNotShrink)

            ' Reset the gutter rule -- changes may have taken place that mess it up.
            m_BBPage.AdjustGutterRule(False)

        Else ' Cycle through all pages
            ' Start progress meter
            m_CommonDoc.Doc.ProgressFormSetMax(1 + (m_CommonDoc.IdDoc.Pages.Count - (pg.PageValue - m_CommonDoc.IdDoc.Pages.IDFirst.PageValue)) + 2, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adjusting note frames"))
            While True
                If resetPagesFirst Then
                    m_BBPage.ResetPageToDefaults()
                End If
                adjustmentSuccess = DoAdjustPage(pg, m_BBPage, handleHeaders, colBalanceSuccess, doNotShrink)

                ' Reset the gutter rule -- changes may have taken place that mess it up.
                m_BBPage.AdjustGutterRule(False)

                PAGlobal.CheckCancel()

                ' The last page is checked before stepping, so IDNext is never called past the
                ' end.
                If pg.Name = m_CommonDoc.IdDoc.Pages.IDLast.Name Then Exit While
                ' A failed page stops the run unless IgnoreProblems is set.
                If (Not adjustmentSuccess) AndAlso (Not PAGlobal.IgnoreProblems) Then
                    Exit While
                End If
                pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
                IDUtilities.MySetActivePage(pg)
                m_BBPage = New ClsBBVPage
                m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                ' The progress value is the number of pages past startPage.
                m_CommonDoc.Doc.ProgressFormSetValue((pg.PageValue - startPage.PageValue), False)
            End While
        End If
        PAGlobal.CheckCancel()

        ' get it so when the text doesn't all fit, we still need to go ahead and set the rule above the footer to match the gutter rule
        If adjustmentSuccess AndAlso (pg.Name = m_CommonDoc.IdDoc.Pages.IDLast.Name) Then
            If m_BBPage Is Nothing Then
                m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
            End If
            If PAGlobal.AppSettings.AutoColumnBalance Then
                Dim preferShrinkFirst As Boolean = False
                ' Balancing is tried first without shrinking. It then resets paragraphs and tries
                ' with shrinking allowed unless doNotShrink is set, and repeats both tries once
                ' more.
                colBalanceSuccess = m_BBPage.BalanceColsWithoutChangingNotes(preferShrinkFirst, True, Nothing, Nothing, Nothing, Nothing, False, False)
                If Not colBalanceSuccess Then
                    m_BBPage.ResetPageParasToDefaults(True)
                    colBalanceSuccess = m_BBPage.BalanceColsWithoutChangingNotes(Not doNotShrink, True, Nothing, Nothing, Nothing, Nothing, False, False)
                    If Not colBalanceSuccess Then
                        colBalanceSuccess = m_BBPage.BalanceColsWithoutChangingNotes(preferShrinkFirst, True, Nothing, Nothing, Nothing, Nothing, False, False)
                        If Not colBalanceSuccess Then
                            colBalanceSuccess = m_BBPage.BalanceColsWithoutChangingNotes(Not doNotShrink, True, Nothing, Nothing, Nothing, Nothing, False, False)
                        End If
                    End If
                End If
            End If
            m_BBPage.AdjustGutterRule(False)
        End If
        If Not colBalanceSuccess Then
            IDUtilities.TellUserColsAreNotBalanced(m_CommonDoc.IdDoc, pg)
        End If
        If Not adjustmentSuccess Then
            UI.Beep()
        End If

        ' True only when both the page adjustment and the column balancing succeeded.
        Return adjustmentSuccess And colBalanceSuccess
    End Function
    ''' <summary>
    ''' Creates a new document with an introduction and a scripture body
    ''' </summary>
    ''' <param name="docName">Name of bible book to create</param>
    ''' <returns>True = success</returns>
    ''' <remarks></remarks>
    Private Function Create(docName As String) As Boolean
        ' Save the name of the doc we are dealing with in 
        ' the docPreferences and the commondoc so we can show progress
        ' reports in the user interface.
        m_CommonDoc.DocName = docName
        Dim success As Boolean = False
        ' Start progress meter
        m_CommonDoc.Doc.ProgressFormSetMax(3, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Initializing"))

        ' The same three files are checked. "_styles.txt" is not checked before LoadAllStyles uses
        ' it.
        Dim textFilesPrefix = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)
        Dim style As MsgBoxStyle = CInt(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
        If Not File.Exists(textFilesPrefix & "_intro.txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & "_intro.txt", style)
            Return success
        End If
        If Not File.Exists(textFilesPrefix & ".txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & ".txt", style)
            Return success
        End If
        If Not File.Exists(textFilesPrefix & "_header.txt") Then
            MsgBox(NetLoc.Localizer.Str("File is missing: ") & textFilesPrefix & "_header.txt", style)
            Return success
        End If


        ' PREP WORK: Set up the preferences and styles...
        '***********************************************************************************
        ' Update the progress meter for loading styles
        m_CommonDoc.Doc.ProgressFormSetValue(1, False)

        ' Set the application and document preferences
        m_CommonDoc.SetupDocumentPreferences()

        ' Load all styles into the InDesign Document
        '***********************************************************************************
        '' Import all paragraphs and character styles.
        m_CommonDoc.LoadAllStyles(textFilesPrefix & "_styles.txt")

        ' Make sure all dropped in frames have a baseline offset of "Leading"
        m_CommonDoc.IdDoc.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset

        ' Object styles come after the paragraph and character styles are loaded, and master pages
        ' come after both.
        m_CommonDoc.SetupObjectStyles(True)
        ' "headFootRefText" is based on "head", so it needs the styles loaded above.
        IDUtilities.EnsureCharacterStyleExists("headFootRefText", m_CommonDoc.IdDoc, "head")

        m_CommonDoc.Doc.ProgressFormSetValue(2, False) ' 1/3 done with preliminary work
        PAGlobal.CheckCancel()
        m_CommonDoc.SetupMasterPages()
        m_CommonDoc.Doc.ProgressFormSetValue(3, False) ' we are initialized now.
        PAGlobal.CheckCancel()


        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Add the text to the InDesign Document

        If Not PlaceFiles(textFilesPrefix & "_intro.txt", textFilesPrefix & ".txt", False) Then
            Return success
        End If

        ' Once we have all done all page adjustments, set up the frames on all pages.
        If Not SetupCreatedPages(textFilesPrefix & "_header.txt", 1) Then
            Return success
        End If
        success = True
        Return success
    End Function

    Private Function AddPage(Optional previousBodyFrame As IDTextFrame = Nothing) As InDesign.Page
        ' The active page is saved here and restored at the end, because adding pages can change
        ' it.
        Dim activePage = CType(PAGlobal.IDApp.ActiveWindow, InDesign.LayoutWindow).ActivePage
        Dim endPage As InDesign.Page

        System.Windows.Forms.Application.DoEvents()
        ' Automatic pagination is turned off on the book so that it does not renumber pages while
        ' pages are being added here.
        If m_CommonDoc.IdBook IsNot Nothing Then
            ' We don't do a try catch here because if we are using a ID book then the IT"S Addon is installed.
            m_CommonDoc.IdBook.AutomaticPagination = False
        End If
        System.Windows.Forms.Application.DoEvents()

        endPage = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd)
        Dim pageBounds As Double() = endPage.IDBounds
        ' Columns stack top to bottom in a vertical layout, so "width" here is measured along the
        ' page height. Bounds are [top, left, bottom, right]. For example, height 600, top and
        ' bottom margins 36, 2 columns and gutter 12 give (600 - 72 - 12) / 2 = 258.
        Dim columnWidth As Double = pageBounds(2) - pageBounds(0) - endPage.MarginPreferences.IDBottom - endPage.MarginPreferences.IDTop - (endPage.MarginPreferences.ColumnCount - 1) * endPage.MarginPreferences.IDColumnGutter
        Dim column As IDTextFrame
        Dim bodyFrameBounds As Double()
        Dim columnTopPoint As Double = endPage.MarginPreferences.IDTop
        columnWidth /= endPage.MarginPreferences.ColumnCount
        ' New pages always get the first master spread.
        endPage.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem
        Dim i As Integer
        Dim firstColIndex As Integer
        Dim lastColIndex As Integer
        Dim indexStep As Integer
        If m_CommonDoc.DocPrefs.rtl Then
            firstColIndex = endPage.MarginPreferences.ColumnCount - 1
            lastColIndex = 0
            indexStep = -1
        Else
            firstColIndex = 0
            lastColIndex = endPage.MarginPreferences.ColumnCount - 1
            indexStep = 1
        End If
        For i = firstColIndex To lastColIndex Step indexStep
            ' ... Column Frames
            'we can't directly set column widths
            column = endPage.TextFrames.IDAdd()
            SetStoryDirection(column, m_CommonDoc.DocPrefs)
            IDUtilities.MySetTextWrapType(column, "idNone") ' make sure no wrap is set, because object styles or the text wrap dialog can set one.
            bodyFrameBounds = column.IDGeometricBounds
            ' Horizontally the column spans the margins. Right and left pages swap which margin
            ' preference sits on the left.
            If endPage.Side = InDesign.idPageSideOptions.idRightHand Then
                bodyFrameBounds(1) = endPage.MarginPreferences.IDLeft
                bodyFrameBounds(3) = pageBounds(3) - endPage.MarginPreferences.IDRight()
            Else
                bodyFrameBounds(1) = endPage.MarginPreferences.IDRight
                bodyFrameBounds(3) = pageBounds(3) - endPage.MarginPreferences.IDLeft()
            End If
            ' Column i starts at topMargin + i * (columnWidth + gutter). With the numbers above,
            ' column 1 starts at 36 + 270 = 306. In rtl the loop runs from the last index down, so
            ' the first frame created and threaded is the bottom one.
            bodyFrameBounds(0) = columnTopPoint + (columnWidth * i) + (endPage.MarginPreferences.IDColumnGutter * i)
            bodyFrameBounds(2) = bodyFrameBounds(0) + columnWidth
            column.GeometricBounds = bodyFrameBounds
            ' The label uses the geometric index, not creation order, so in rtl the first threaded
            ' frame carries the highest number.
            column.label = "body" & i + 1
            column.TextFramePreferences.UseFixedColumnWidth = True
            ' This runs only for the first frame created. It threads from the last column in flow
            ' order of the preceding page: "body" + NumberOfColumns, or "body1" in rtl.
            ' After that, each new column chains from the one created before it.
            If previousBodyFrame Is Nothing Then previousBodyFrame = IDUtilities.GetFrameByLabel("body" & If(m_CommonDoc.DocPrefs.rtl, "1", CStr(m_CommonDoc.DocPrefs.NumberOfColumns)), m_CommonDoc.IdDoc.Pages.IDPrevious(endPage), True)
            IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, column, "BodyFrame", False, False, False)
            column.PreviousTextFrame = previousBodyFrame ' InDesign will assign the frame's content
            previousBodyFrame = column
        Next
        CreateHeaderFrame(endPage, "")
        CreateFooterFrame(endPage)
        CreateNoteFrame(endPage)
        ' Now we can set the width of the gutter rule to the text margins
        CreateGutterRuleHorizontal(endPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1)
        AddPage = endPage
        ' restore active page
        IDUtilities.MySetActivePage(activePage)
    End Function

    ''' <summary>
    ''' Captures all captions from the Figures file and replaces caption text and
    ''' alt text in the the IDDocument with that information.
    ''' </summary>
    ''' <remarks>Sample Format: 
    ''' 
    ''' \fig |FIG01|TNF.JPG
    ''' Good Samaritan leads away the half-dead man.
    ''' * Caption: A Samaritan man walks away from the scene of the robbery with the half-dead man, presumably going to the inn.
    ''' * AltText: A human scene shows a man leading another man away.
    ''' </remarks>
    Private Sub SaveCaptionEdits()
        Dim fig As Object
        Dim strObjectScriptLabel As String
        Dim m_IDGb As Object
        Dim tfCaption As IDTextFrame
        Dim figToReplace As Figure
        Dim figuresdict = m_CommonDoc.GatherInlineFigsInDoc
        ' With no inline figures in the document there is nothing to save.
        If figuresdict.Count <= 0 Then
            Exit Sub
        End If
        For Each fig In m_CommonDoc.IdDoc.AllGraphics
            If IDUtilities.IsPicture(fig) Then
                ' Only graphics whose label starts with "fig", in any case, are treated as
                ' figures.
                If LCase(Left(IDO.Label(fig), 3)) = "fig" Then  ' this jpg contains inline text from scripture txt file
                    ' Deconstruct the image label for the fig code [MAT_02_08] and jpg filename [filename.jpg]
                    strObjectScriptLabel = IDO.Label(fig)

                    ' Find the parent group, which has the frames that need to be updated with the new caption
                    m_IDGb = IDO.Parent(fig)
                    ' Walks up to the enclosing Group that holds the caption frame. Graphics that
                    ' are not in a group reach Application and are skipped.
                    Do Until TypeOf m_IDGb Is InDesign.Group
                        If TypeOf m_IDGb Is InDesign.Application Then GoTo NextOne
                        m_IDGb = IDO.Parent(m_IDGb)
                    Loop

                    ' Get the properties from the parent object (should be a group)
                    tfCaption = IDO.TextFrames(m_IDGb).IDFirst
                    figToReplace = figuresdict(strObjectScriptLabel)
                    ' Line feeds in the caption frame are stored as "//".
                    Dim newCaption = CStr(tfCaption.Contents).Replace(vbLf, "//")
                    m_CommonDoc.SaveCaptionEdits(newCaption, figToReplace)
                End If ' fig.label
            End If 'IsPicture
NextOne:
        Next 'fig

    End Sub

    Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
        Return m_CommonDoc.HarvestFigureInformation()
    End Function

    Private Sub InsertIllustrations(ByVal startPage As InDesign.Page)

        m_BBPage = New ClsBBVPage()

        m_BBPage.Init(startPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)

        PAGlobal.ProgressCancel = False
        m_BBPage.InsertIllustrations(False)

        ' Reset the gutter rule -- changes may have taken place that mess it up.
        m_BBPage.AdjustGutterRule(False)

    End Sub

    Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager
        Throw New NotImplementedException("Invalid library request for a vertical basic Bible.")
    End Sub
    ''' <summary>
    ''' The page's horizontal extent, right minus left.
    ''' </summary>
    Private Shared Function PageWidth(pg As InDesign.Page) As Double
        Dim pageBounds As Double()
        pageBounds = pg.IDBounds
        PageWidth = pageBounds(3) - pageBounds(1)
    End Function

    Private Function CreateHeaderFrame(pg As InDesign.Page, Optional headerFileName As String = "") As IDTextFrame
        Dim tfHeaderFrame As IDTextFrame
        Dim pbLayoutBounds As Double()
        Dim paraStyle As InDesign.ParagraphStyle
        Dim lineHeight As Double
        Dim frameWidth As Double

        ' If GetFrameByLabel finds a header frame on the page, it is returned and no frame is
        ' added. Frames are labeled "headerRef" plus the page name.
        CreateHeaderFrame = IDUtilities.GetFrameByLabel("headerRef", pg, True)
        If CreateHeaderFrame IsNot Nothing Then Exit Function

        ' Only the style for the page's side is ensured. Both side styles are based on "head".
        If pg.Side = InDesign.idPageSideOptions.idRightHand Then IDUtilities.EnsureParagraphStyleExists("head RightPg", m_CommonDoc.IdDoc, "head")
        If pg.Side = InDesign.idPageSideOptions.idLeftHand Then IDUtilities.EnsureParagraphStyleExists("head LeftPg", m_CommonDoc.IdDoc, "head")

        paraStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")

        lineHeight = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(paraStyle), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        tfHeaderFrame = pg.TextFrames.IDAdd
        SetStoryDirection(tfHeaderFrame, m_CommonDoc.DocPrefs)
        pbLayoutBounds = tfHeaderFrame.IDGeometricBounds
        pbLayoutBounds(0) = pg.IDBounds(0) + m_CommonDoc.DocPrefs.TopMargin
        pbLayoutBounds(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin

        ' In vertical text a line advances horizontally, so one line of "head" leading sets the
        ' frame's width.
        frameWidth = lineHeight ' this frame is always one line tall

        If pg.Side = InDesign.idPageSideOptions.idRightHand Then
            ' Right-page headers sit in the outside margin, starting BodyLineSize beyond the text
            ' edge. Left pages mirror this and end BodyLineSize before their outside margin.
            pbLayoutBounds(1) = RightPageLeftSide(pg) + PageWidth(pg) - m_CommonDoc.DocPrefs.OutsideMargin + m_CommonDoc.DocPrefs.BodyLineSize
            pbLayoutBounds(3) = pbLayoutBounds(1) + frameWidth
        Else
            pbLayoutBounds(3) = pg.IDBounds(1) + m_CommonDoc.DocPrefs.OutsideMargin - m_CommonDoc.DocPrefs.BodyLineSize
            pbLayoutBounds(1) = pbLayoutBounds(3) - frameWidth
        End If
        tfHeaderFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign
        ' A stored DefaultHeader takes precedence, and the file is placed only when none is
        ' stored. Whatever ends up in the frame, even empty text, is stored back. While it stays
        ' empty, each later call with a file name places the file again.
        If Len(m_CommonDoc.DocPrefs.DefaultHeader) > 0 Then
            ' Copy the contents into the Page Header
            tfHeaderFrame.ParentStory.Contents = m_CommonDoc.DocPrefs.DefaultHeader
        ElseIf Len(headerFileName) > 0 Then
            Try
                IDUtilities.MyTextFramePlace(tfHeaderFrame, headerFileName)
            Catch ex As COMException
                ' A missing header file is ignored
                If ex.ErrorCode <> 2 Then
                    Throw
                End If
            End Try
            'Need to save the header in the doc preferences so you can add a page elsewhere in the document or use the same header in subsequent scriptures.
            m_CommonDoc.DocPrefs.DefaultHeader = tfHeaderFrame.ParentStory.IDContents

        End If
        tfHeaderFrame.GeometricBounds = pbLayoutBounds

        tfHeaderFrame.label = "headerRef" & pg.Name
        tfHeaderFrame.TextFramePreferences.TextColumnCount = 1
        IDUtilities.MySetTextWrapType(tfHeaderFrame, "idNone")
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfHeaderFrame, "ReferenceHeaderFrame", False, False, False)
        tfHeaderFrame.ParentStory.AppliedParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
        CreateHeaderFrame = tfHeaderFrame
    End Function

    Private Function CreateFooterFrame(pg As InDesign.Page) As IDTextFrame
        Dim tfFooterFrame As IDTextFrame
        Dim pbLayoutBounds As Double()
        Dim paraStyle As InDesign.ParagraphStyle
        Dim lineHeight As Double

        ' An existing footer frame is returned as is, the same way as the header.
        CreateFooterFrame = IDUtilities.GetFrameByLabel("footer", pg, True)
        If CreateFooterFrame IsNot Nothing Then Exit Function

        paraStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
        lineHeight = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(paraStyle), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

        tfFooterFrame = pg.TextFrames.IDAdd
        SetStoryDirection(tfFooterFrame, m_CommonDoc.DocPrefs)
        ' "foot" is based on "head", and the side styles are based on "foot". This order lets each
        ' parent exist before its child is ensured.
        IDUtilities.EnsureParagraphStyleExists("foot", m_CommonDoc.IdDoc, "head")
        IDUtilities.EnsureParagraphStyleExists("foot RightPg", m_CommonDoc.IdDoc, "foot")
        IDUtilities.EnsureParagraphStyleExists("foot LeftPg", m_CommonDoc.IdDoc, "foot")
        paraStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("foot")
        pbLayoutBounds = tfFooterFrame.IDGeometricBounds
        pbLayoutBounds(0) = pg.IDBounds(0) + m_CommonDoc.DocPrefs.TopMargin
        pbLayoutBounds(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin

        Dim P As Double
        P = RightPageLeftSide(pg)

        ' A non-empty footer is one line wide in the inside margin. For example, with InsideMargin
        ' 54 and lineHeight 12, a right page's footer spans 30..42 from the page pair's left edge.
        If m_CommonDoc.DocPrefs.FooterNotEmpty Then

            If pg.Side = InDesign.idPageSideOptions.idRightHand Then
                pbLayoutBounds(1) = RightPageLeftSide(pg) + m_CommonDoc.DocPrefs.InsideMargin - lineHeight * 2
                pbLayoutBounds(3) = pbLayoutBounds(1) + lineHeight
            Else
                pbLayoutBounds(1) = pg.IDBounds(3) - m_CommonDoc.DocPrefs.InsideMargin + lineHeight
                pbLayoutBounds(3) = pbLayoutBounds(1) + lineHeight
            End If
            tfFooterFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign

        Else
            ' Without footer text, the frame is only 0.2 pt wide and sits one line inside the
            ' inside-margin edge.
            If pg.Side = InDesign.idPageSideOptions.idRightHand Then
                pbLayoutBounds(1) = P + m_CommonDoc.DocPrefs.InsideMargin - lineHeight
                pbLayoutBounds(3) = pbLayoutBounds(1) + UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            Else
                pbLayoutBounds(3) = pg.IDBounds(3) - m_CommonDoc.DocPrefs.InsideMargin + lineHeight
                pbLayoutBounds(1) = pbLayoutBounds(3) - UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            End If
        End If
        tfFooterFrame.TextFramePreferences.TextColumnCount = 1
        tfFooterFrame.label = "footer" & pg.Name ' use the label because footer is common to LeftPgFooter RightPgFooter
        tfFooterFrame.GeometricBounds = pbLayoutBounds
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfFooterFrame, "ReferenceHeaderFrame", False, False, False)
        tfFooterFrame.ParentStory.AppliedParagraphStyle = paraStyle
        CreateFooterFrame = tfFooterFrame
    End Function
    ' This looks at the right page of either a spread or a simPage to find the x coordinate of the left of the page.
    ' This is necessary because simpages share a bounding rectangle that surrounds the page pair.  It enables us to
    ' make the headers, footers and so forth line up right in the simUI.  It works on single pages because for those
    ' the first "Page" is just empty.
    Private Function RightPageLeftSide(pg As InDesign.Page) As Double
        Dim pageBounds As Double()
        Dim rightSideLeft As Double = 0
        If pg.Side = InDesign.idPageSideOptions.idRightHand Then
            pageBounds = pg.IDBounds
            rightSideLeft = pageBounds(1)
            ' Left-hand pages always get 0. A right page whose left edge lies one page width from
            ' the origin (within BodyLineSize) is shifted back by that width. For example, bounds
            ' 432..864 give 432 - 432 = 0, the left edge of the pair. Any other right page keeps
            ' its own left edge.
            If MathUtilities.DoubleEquals(rightSideLeft, pageBounds(3) - pageBounds(1), m_CommonDoc.DocPrefs.BodyLineSize) Then ' Single Page
                rightSideLeft = rightSideLeft - (pageBounds(3) - pageBounds(1))
            End If
        End If
        Return rightSideLeft
    End Function
    Private Function CreateNoteFrame(pg As InDesign.Page) As IDTextFrame
        Dim tfNoteFrame As IDTextFrame = pg.TextFrames.IDAdd()
        SetStoryDirection(tfNoteFrame, m_CommonDoc.DocPrefs)
        Dim gb As Double() = tfNoteFrame.IDGeometricBounds

        ' Make margins match insideCol and outsideCol notes (though we did keep a bottom margin)
        If NoteFrameIsNotPageWide(m_CommonDoc.DocPrefs) Then
            AdjustGbInsideColOutsideColNoteframeMarginsV(pg, gb, m_CommonDoc.DocPrefs)
        Else
            gb(0) = pg.MarginPreferences.IDTop
            gb(2) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom
        End If

        If pg.Side = InDesign.idPageSideOptions.idRightHand Then
            Dim simLeft As Double = RightPageLeftSide(pg)
            gb(1) = simLeft + pg.MarginPreferences.IDLeft
        Else
            gb(1) = pg.IDBounds(1) + pg.MarginPreferences.IDRight
        End If
        ' The note frame starts 0.1 pica outside the text margin with a width of 0.0000001 pica,
        ' so it takes almost no room until it is filled.
        gb(1) -= UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        gb(3) = gb(1) + UnitUtilities.ConvertUnits(0.0000001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        tfNoteFrame.GeometricBounds = gb
        tfNoteFrame.label = "note" & pg.Name
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfNoteFrame, "NoteFrame", True, False, False)
        ' Keeps the note frame behind the body frames it overlaps.
        tfNoteFrame.SendToBack()
        SetupOMA(tfNoteFrame, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
        CreateNoteFrame = tfNoteFrame
    End Function
    ''' <summary>
    ''' Frames are added to pages from startPage through the last page. The progress maximum is the
    ''' whole page count, so an append starts part way along.
    ''' </summary>
    Private Function SetupCreatedPages(headerFileName As String, Optional startPage As Integer = 1) As Boolean
        Dim i As Integer
        Dim page As InDesign.Page
        Dim bodyFrame As IDTextFrame

        ' Start progress meter
        m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adding Header/Note frames to each page"))
        For i = startPage To m_CommonDoc.IdDoc.Pages.Count
            ' Update the progress meter for each page
            m_CommonDoc.Doc.ProgressFormSetValue(i, False)
            PAGlobal.CheckCancel()
            page = m_CommonDoc.IdDoc.Pages.IDItem(i)
            m_CommonDoc.LabelBodyFrames(page)
            CreateNoteFrame(page)
            CreateHeaderFrame(page, headerFileName)
            CreateFooterFrame(page)
            ' Now we can set the width of the gutter rule to the text margins
            CreateGutterRuleHorizontal(page, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1)
        Next i
        ' Finish progress meter
        m_CommonDoc.Doc.ProgressFormSetValue(m_CommonDoc.IdDoc.Pages.Count, True)
        PAGlobal.CheckCancel()

        ' Only the body1 frame on startPage gets SetupOMA.
        page = m_CommonDoc.IdDoc.Pages.IDItem(startPage)
        bodyFrame = IDUtilities.GetFrameByLabel("body1", page, True)
        If bodyFrame IsNot Nothing Then
            SetupOMA(bodyFrame, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
        End If
        IDUtilities.MySetActivePage(page)
        SetupCreatedPages = True

    End Function

    Private Function PlaceFiles(ByVal introFileName As String, ByVal bodyFileName As String, ByVal appendFiles As Boolean) As Boolean
        Dim newPage As InDesign.Page
        Dim firstPage As InDesign.Page
        Dim tf As IDTextFrame
        Dim i As Integer
        Dim b As Object = Nothing

        ' change "place body text" progress meter
        m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Flowing the body text into the document:"))


        ' Then we'll place body text
        m_CommonDoc.Doc.ProgressFormSetValue(1, True)

        ' We are flowing the text. Once we place the actual body text file,
        'then InDesign should take care of linking the headers, page number elements, and text boxes.

        ' Add the intro to the body text
        Dim tempFile As String = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.DocName & ".txt")
        ' File.Delete does not throw when the file is absent. The intro and body are always merged
        ' fresh into DocName.txt.
        File.Delete(tempFile)
        TaggedTextUtilities.ConcatTaggedTextFiles(introFileName, bodyFileName, tempFile)
        'Advance to the next page if there is already one document in the InDesign Doc
        If appendFiles Then
            ' Save the document first (this has to do with the numbering structure of the book and makes the book file confused about page numbering when it first loads.)
            m_CommonDoc.IdDoc.Save() 'This makes page numbers work in the InDesign document.
            newPage = m_CommonDoc.IdDoc.Pages.IDLast
            firstPage = newPage ' I guess we are assuming that you don't add a page then delete it somewhere in the chain in. This could produce unintended results if you do that. Do not use AddPage() here.
            newPage = m_CommonDoc.IdDoc.Pages.Add()
        Else
            newPage = m_CommonDoc.IdDoc.Pages.IDFirst
            firstPage = newPage
        End If

        Dim pageLocation(1) As Double
        ' Placement starts at [x, y] = right text edge (page right minus InsideMargin), top
        ' margin. Vertical lines run right to left, so the first line lands on the right.
        pageLocation(0) = newPage.IDBounds(3) - m_CommonDoc.DocPrefs.InsideMargin
        pageLocation(1) = newPage.MarginPreferences.IDTop
        Try
            b = IDUtilities.MyPagePlace(newPage, tempFile, pageLocation, Nothing, False, True) ' Story object is returned if word not found
        Catch ex As COMException
            ' A missing file (COM error 2) aborts the placement. Other COM errors are only logged
            ' and processing goes on with b still Nothing.
            If ex.ErrorCode = 2 Then ' file not found
                Return False
            End If
            ErrorUtils.LogException(ex)
        End Try
        ' Only a returned Story gets the "<DocName>_body" label.
        If TypeOf b Is InDesign.Story Then
            IDO.SetLabel(b, m_CommonDoc.DocName & "_body")
        Else
            If ErrorUtils.IsFirstTime Then Trace.Fail("ClsBVDocument 713") ' It seems that we did not save the first story because we did not get back the first story.
        End If

        'put body text in frame 1
        tf = newPage.TextFrames.IDFirst
        SetStoryDirection(tf, m_CommonDoc.DocPrefs)
        SetDefaultParaDirection(m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs)
        PAGlobal.CheckCancel()
        tf = AddNecessaryColsToLastPage()

        ' Changed to allow body text to run onto the next page
        m_CommonDoc.Doc.ProgressFormSetValue(2, True)
        PAGlobal.CheckCancel()
        m_CommonDoc.Doc.ProgressFormSetMax(5, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Setting up the introduction"))
        i = 1
        m_CommonDoc.Doc.ProgressFormSetValue(i, True)
        PAGlobal.CheckCancel()
        IDUtilities.MySetActivePage(firstPage)
        ' using overflows so pages added at the ends work
        While tf.Overflows
            i += 1
            m_CommonDoc.Doc.ProgressFormSetValue(i, True)
            PAGlobal.CheckCancel()
            newPage = AddPage(tf)
            If IDUtilities.GetFrameByLabel("body1", newPage, True).IDContents = "" Then Exit While
            tf = IDUtilities.GetFrameByLabel("body" & If(m_CommonDoc.DocPrefs.rtl, "1", CStr(m_CommonDoc.DocPrefs.NumberOfColumns)), newPage, True)
        End While
        m_CommonDoc.Doc.ProgressFormSetValue(5, True)

        IDUtilities.MySetActivePage(firstPage)
        Return True
    End Function

    Private Function AddNecessaryColsToLastPage() As IDTextFrame
        Dim lastPage As InDesign.Page = m_CommonDoc.IdDoc.Pages.IDLast
        ' When the page already has exactly NumberOfColumns frames, the last frame of their thread
        ' is returned.
        If lastPage.TextFrames.Count = m_CommonDoc.DocPrefs.NumberOfColumns Then
            Return lastPage.TextFrames.IDFirst.IDEndTextFrame()
        Else
            Dim i As Integer
            Dim column As IDTextFrame
            Dim tf As IDTextFrame = lastPage.TextFrames.IDFirst
            Dim bodyFrameBounds As Double() = tf.IDGeometricBounds
            Dim columnTop As Double = bodyFrameBounds(0)
            Dim columnHeight As Double = bodyFrameBounds(2) - bodyFrameBounds(0)
            ' The count includes every text frame on the page. Frames are added only until that
            ' count reaches NumberOfColumns.
            For i = lastPage.TextFrames.Count To m_CommonDoc.DocPrefs.NumberOfColumns - 1
                column = lastPage.TextFrames.IDAdd
                SetStoryDirection(column, m_CommonDoc.DocPrefs)
                ' New frames continue below the first frame, spaced by its height plus the gutter.
                ' For example, top 36, height 258, gutter 12 gives 36 + 270 = 306 for i = 1.
                bodyFrameBounds(0) = columnTop + (columnHeight * i) + (lastPage.MarginPreferences.IDColumnGutter * i)
                bodyFrameBounds(2) = bodyFrameBounds(0) + columnHeight
                column.GeometricBounds = bodyFrameBounds
                column.PreviousTextFrame = tf
                tf = column
            Next
            ' This returns the last frame in the chain, so the overflow loop in PlaceFiles threads
            ' new pages from the end of the story.
            Return tf
        End If
    End Function

    ''' <summary>
    ''' pg is ByRef because an empty page may be deleted, and then the caller continues from the
    ''' previous page.
    ''' </summary>
    Private Function DoAdjustPage(ByRef pg As InDesign.Page, ByRef bbvPage As ClsBBVPage, handleHeaders As Boolean, ByRef colBalanceSuccess As Boolean, doNotShrink As Boolean) As Boolean
        Dim nextPage As InDesign.Page
        DoAdjustPage = False

        Dim illustrationsOK As Boolean = False
        If m_CommonDoc.AdjustmentProps.ImportIllustrations = True Then
            ' Reconstruct inline anchored illustrations (JPGs containing fig information)
            If Not bbvPage.InsertIllustrations(illustrationsOK) Then Exit Function
        End If
        Dim emptyPageFound As Boolean = False
        ' Scripture books and other documents (for example intros) take different paths. Only
        ' scripture books go through bbvPage.AdjustPage.
        If PAUtilities.DocIsScriptureBook(m_CommonDoc.DocName) Then
            DoAdjustPage = bbvPage.AdjustPage(False, emptyPageFound, doNotShrink, illustrationsOK)
            ' Due to the possibility of empty pages "fret items being cut off or illustrations placed on a page that should otherwise be blank we have altered this function
            ' so that it adds pages as the strcture changes. 1-4-07
            If bbvPage.Overflows Then
                AddPage()
            End If
            If Not DoAdjustPage Then
                ' A failed adjustment counts as success when the page is empty and not
                ' overflowing, because the page is deleted further down.
                If bbvPage.PageIsEmpty AndAlso Not (bbvPage.Overflows) Then ' Then we will delete the page
                    DoAdjustPage = True
                End If
            Else
                If Not pg.Id = m_CommonDoc.IdDoc.Pages.IDLast.Id Then ' not last page
                    ' If the final fret item or illustration has been cut off and is longer than the gallery you can get an empty page at the end.
                    ' If it is not cut off or it is lifted up onto the previous page then the page could still be empty after adjust page runs.
                    If bbvPage.Overflows Then
                    Else ' We need to get rid of any empty pages at the end of the document due to illustration placement.
                        Dim nextBbvPage As ClsBBVPage
                        ' Deletes consecutive empty pages after pg until a non-empty page or the
                        ' end of the document.
                        While pg.Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id
                            nextPage = m_CommonDoc.IdDoc.Pages.IDNext(pg)
                            nextBbvPage = New ClsBBVPage()
                            nextBbvPage.Init(nextPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                            If nextBbvPage.PageIsEmpty Then
                                nextPage.Delete()
                            Else
                                Exit While
                            End If
                        End While
                    End If ' bbvPege.Overflows()
                    ' FYI this is where it gets to on the last page after an error in autocol.
                    If Not (pg.ID = m_CommonDoc.IdDoc.Pages.IDLast.Id) Then
                        ' Shrink-first is used only when no empty page was found, the app setting
                        ' prefers it and doNotShrink is off.
                        colBalanceSuccess = m_BBPage.BalanceColumns(((Not emptyPageFound) AndAlso PAGlobal.AppSettings.PreferShrinkFirst AndAlso Not doNotShrink), illustrationsOK)
                    End If
                End If
            End If
        Else
            If Not bbvPage.Overflows Then ' Then we need to get rid of any empty pages at the end of the document due to illustration placement.
                Dim nextBbvPage As ClsBBVPage
                While pg.Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id
                    nextPage = m_CommonDoc.IdDoc.Pages.IDNext(pg)
                    nextBbvPage = New ClsBBVPage()
                    nextBbvPage.Init(nextPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                    If nextBbvPage.PageIsEmpty Then
                        nextPage.Delete()
                    Else
                        Exit While
                    End If
                End While
            End If
            colBalanceSuccess = bbvPage.BalanceColumns((PAGlobal.AppSettings.PreferShrinkFirst AndAlso Not doNotShrink), illustrationsOK)

            ' bcv updating of headers (for vertical we are still using master headers)
        End If
        If handleHeaders Then m_CommonDoc.UpdateHeaders(pg, True, True, Nothing)
        System.Windows.Forms.Application.DoEvents()
        If bbvPage.PageIsEmpty Then
            ' The first page is never deleted. If it is empty, the function returns with the
            ' result it has.
            If Not pg.Id = m_CommonDoc.IdDoc.Pages.IDFirst.Id Then
                ' last ditch effort to get rid of empty pages.
                nextPage = pg
                pg = m_CommonDoc.IdDoc.Pages.IDPrevious(pg)
                nextPage.Delete()
                ' The page object is moved to the previous page so that later gutter-rule and
                ' balance calls act on a page that still exists.
                m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
            Else
                Exit Function
            End If
        Else
            ' An overflowing, non-empty page gets a new page appended to hold the rest of the
            ' text.
            If bbvPage.Overflows Then
                AddPage()
            End If
        End If
    End Function
    Private Sub m_BBPage_CreateMissingNoteFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingNoteFrame
        tf = CreateNoteFrame(pg)
    End Sub

    ''' <summary>
    ''' The collection from the shared procedures replaces the caller's reference.
    ''' </summary>
    Private Sub m_BBPage_GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String)) Handles m_BBPage.GetExternalNotes
        externalNotes = m_CommonDoc.GetExternalNotes(docName, appendToCollection, externalNotes)
    End Sub

    Private Sub m_BBPage_NeedToAddPage(previousTextFrame As IDTextFrame) Handles m_BBPage.NeedToAddPage
        AddPage(previousTextFrame)
    End Sub

    Private Sub m_BBPage_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingHeaderFrame
        tf = CreateHeaderFrame(pg, "")
    End Sub

    Private Sub m_BBPage_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingFooterFrame
        tf = CreateFooterFrame(pg)
    End Sub

    Private Sub m_commonDoc_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingHeaderFrame
        tf = CreateHeaderFrame(pg, "")
    End Sub

    Private Sub m_commonDoc_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingFooterFrame
        tf = CreateFooterFrame(pg)
    End Sub

    Private Sub m_commonDoc_CreateMissingNoteFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingNoteFrame
        tf = CreateNoteFrame(pg)
    End Sub

    Private Sub m_commonDoc_NeedToAddPage(previousTextFrame As IDTextFrame, pg As InDesign.Page) Handles m_CommonDoc.NeedToAddPage
        AddPage(previousTextFrame)
    End Sub

    ''' <summary>
    ''' Adjust the left margin positions and/or column positions
    ''' of  single inside or outside column noteframes.
    '''  Adjusts vertical Bible layouts.
    ''' If we don't adjust the margin the text will be wrapped into the column of notes
    ''' underneath that note. It is best to cover up the AutoStoryNumber with the inline
    ''' NoteMarker itself. Plus you can then click on the note marker itself to select
    ''' which note you want to edit in Adobe InDesign.
    '''  The marginOffset is negative in vertical layouts (distance from the right margin
    ''' to left edge of the noteframe).
    ''' </summary>
    ''' <param name="pg"></param>
    ''' <param name="gb"></param>
    ''' <param name="docprefs"></param>
    Private Shared Sub AdjustGbInsideColOutsideColNoteframeMarginsV(pg As InDesign.Page, gb As Double(), docprefs As ClsDocPreferences)
        Dim bodyCols As List(Of IDTextFrame) = IDUtilities.GetBodyFrames(pg)
        Dim leftCol As IDTextFrame
        Dim rightCol As IDTextFrame
        ' At least two body frames must exist, or indexing bodyCols(1) throws. "leftCol" is
        ' whichever frame has the smaller top coordinate.
        If bodyCols(0).IDGeometricBounds(0) < bodyCols(1).IDGeometricBounds(0) Then
            leftCol = bodyCols(0)
            rightCol = bodyCols(1)
        Else
            leftCol = bodyCols(1)
            rightCol = bodyCols(0)
        End If
        ' BCV or ClsDocument or ClsPage should
        ' really just know what the noteframe location is supposed to be called?
        If docprefs.NoteFrameStyle = NoteFrameStylesEnum.NfInsideCol OrElse docprefs.NoteFrameStyle = NoteFrameStylesEnum.NfLeftCol Then
            gb(0) = leftCol.IDGeometricBounds(0)
            gb(2) = leftCol.IDGeometricBounds(2)
        Else
            gb(0) = rightCol.IDGeometricBounds(0)
            gb(2) = rightCol.IDGeometricBounds(2)
        End If
    End Sub
End Class
End Namespace
