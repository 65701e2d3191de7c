Option Explicit On

Imports System.Runtime.InteropServices
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant

''' <summary>
''' This document is for a publishing Bible
''' </summary>
''' <remarks></remarks>
Friend Class ClsBBDocument
  Implements Interfaces.IDocInterface

  ''' <summary>
  ''' Lays out a basic Bible book. Most interface calls are forwarded to m_CommonDoc. m_BBPage is
  ''' replaced for each page being adjusted, and its events create frames and pages here.
  ''' </summary>
  Private WithEvents m_CommonDoc As ClsCommonDocumentProcedures
  Private WithEvents m_BBPage As ClsBBPage


  ''' <summary>
  ''' Not used for Bible books
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub MoveNote(tf As IDTextFrame, idSel As InDesign.InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
  End Sub

  ''' <summary>
  ''' Not used for Bible books
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
  End Sub

  Private Sub ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
    m_CommonDoc.ApplyDefaultMasterToAllPages()
  End Sub
  Private Function IDocInterface_Append(ByVal docName As String) As Boolean Implements Interfaces.IDocInterface.Append
    Return Append(docName)
  End Function

  ''' <summary>
  ''' whitespace report not allowed in Bible documents
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub WhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double, ByRef footNoteSpacePrimary As Double, ByRef totalBodySecondary As Double, ByRef totalFootnote_Secondary As Double, ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport
  End Sub
  Private Sub Init(ByVal idDoc As InDesign.Document,
               ByVal docPreferences As Interfaces.IDocPreferences,
               ByVal scrTextValue As Paratext.Data.ScrText,
               ByVal adjustmentProperties As AdjustmentProperties,
               ByVal doc As Interfaces.IDocument,
               ByVal idBook As InDesign.Book,
               ByVal job As Job) Implements Interfaces.IDocInterface.Init
    Init(idDoc, DirectCast(docPreferences, ClsDocPreferences), scrTextValue, adjustmentProperties, DirectCast(doc, ClsDocument), idBook, job)
  End Sub
  Private Function AdjustText(ByVal adjustType As AdjustTextTypes, ByVal oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
    Return m_CommonDoc.AdjustText(adjustType, oneLineOnly)
  End Function

  Private Function IDocInterface_AdjustPage(ByVal startPage As InDesign.Page, ByVal onePageOnly As Boolean, ByVal handleHeaders As Boolean, ByVal resetPagesFirst As Boolean, ByVal doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
    Return AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst, doNotShrink)
  End Function
  Private Function IDocInterface_Create(ByVal docName As String) As Boolean Implements Interfaces.IDocInterface.Create
    Return Create(docName)
  End Function

  ''' <summary>
  ''' Adds one completely setup page
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
    ' Both arguments are ignored. The page is always added at the end with default chaining.
    AddPage()
  End Sub
  Private Sub Close() Implements Interfaces.IDocInterface.Close

  End Sub
  Private ReadOnly Property ScrText() As Paratext.Data.ScrText
    Get
      Return m_CommonDoc.ScrText
    End Get
  End Property
  Private Sub SaveNoteEdits(pg As InDesign.Page,
                           allPages As Boolean,
                           totalDocs As Integer,
                           currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
    m_CommonDoc.SaveNoteEdits(pg, allPages, totalDocs, currentDoc)
  End Sub

  Private Sub IDocInterface_SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
    SaveCaptionEdits()
  End Sub
  Private Sub IDocInterface_InsertIllustrations(ByVal startPage As InDesign.Page) Implements Interfaces.IDocInterface.InsertIllustrations
    InsertIllustrations(startPage)
  End Sub
  Private Sub PlaceNotesOnPages(ByVal startPage As InDesign.Page,
                                ByVal onePageOnly As Boolean,
                                ByVal validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
    m_CommonDoc.PlaceNotesOnPages(startPage, onePageOnly, validate)
  End Sub

  ''' <summary>
  ''' Updates only the marginal verses on the specified page
  ''' </summary>
  ''' <param name="startPage">given page</param>
  ''' <param name="onePageOnly">True if just the current page is to be processed (many other items are not processed in this mode)</param>
  ''' <remarks></remarks>
  Public Sub RebuildMarginalVerses(ByVal startPage As InDesign.Page,
                                   ByVal onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses
    m_CommonDoc.RebuildMarginalVerses(startPage, onePageOnly)
  End Sub

  Private Sub SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
    m_CommonDoc.SetupObjectStyles()
  End Sub
  Private Function ValidatePages(ByVal startPage As InDesign.Page, ByVal onePageOnly As Boolean, ByVal validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
    Return m_CommonDoc.ValidatePages(startPage, onePageOnly, validateColumns)
  End Function
  Private Function RebuildGutterRules(ByVal startPage As InDesign.Page, ByVal onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
    Return m_CommonDoc.RebuildGutterRules(startPage, onePageOnly)
  End Function
  Private Function UpdateHeaders(ByVal startPage As InDesign.Page,
                                  ByVal onePageOnly As Boolean,
                                  withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
    ' No page object is passed, so the common procedures work from startPage alone.
    Return m_CommonDoc.UpdateHeaders(startPage, onePageOnly, withProgressBar, Nothing)
  End Function

  Private Function Append(ByVal docName As String) As Boolean
    m_CommonDoc.DocName = docName

    Dim success As Boolean = False


    CheckCancel()
    m_CommonDoc.Doc.ProgressFormSetMax(3, docName & ": " & NetLoc.Localizer.Str("Initializing", "", "", ""))

    ' Inputs are found by prefix. For example, a project named ABC and docName GEN give
    ' ABC_GEN_intro.txt, ABC_GEN.txt and ABC_GEN_header.txt in the import path.
    Dim sFilePrefix As String = IO.Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)
    Dim sIntroFileName As String = sFilePrefix & "_intro.txt"
    Dim sBodyFileName As String = sFilePrefix & ".txt"
    Dim sHeaderFileName As String = sFilePrefix & "_header.txt"


    ' All three files are checked before anything is placed, so a missing file returns False with
    ' the document unchanged.
    If Not IO.File.Exists(sIntroFileName) Then
      MsgBox(NetLoc.Localizer.Str("File is missing: ", "", "", "") & sFilePrefix & "_intro.txt")
      Return False
    End If
    If Not IO.File.Exists(sBodyFileName) Then
      MsgBox(NetLoc.Localizer.Str("File is missing: ", "", "", "") & sFilePrefix & ".txt")
      Return False
    End If
    If Not IO.File.Exists(sHeaderFileName) Then
      MsgBox(NetLoc.Localizer.Str("File is missing: ", "", "", "") & sFilePrefix & "_header.txt")
      Return False
    End If
    m_CommonDoc.Doc.ProgressFormSetValue(3, False)

    CheckCancel()


    Dim originalPageCount As Integer = m_CommonDoc.IdDoc.Pages.Count
    Dim out As InDesign.idStyleConflict
    ' IDScriptVersion changed to highest version that adds a new option
    If CInt(IDUtilities.IDScriptVersion) > 2 Then
      out = IDApp.TaggedTextImportPreferences.StyleConflict
      IDApp.TaggedTextImportPreferences.StyleConflict = InDesign.idStyleConflict.idPublicationDefinition
    End If
    If Not PlaceFiles(sIntroFileName, sBodyFileName, True) Then GoTo errExit
    If CInt(IDUtilities.IDScriptVersion) > 2 Then
      IDApp.TaggedTextImportPreferences.StyleConflict = out
    End If

    ' Pages.IDItem is 1-based, so originalPageCount is the old last page. If the last page has
    ' changed, placing added pages, and only those new pages, from originalPageCount + 1 onward
    ' are set up.
    If m_CommonDoc.IdDoc.Pages.IDItem(originalPageCount).Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id Then
      If Not SetupCreatedPages(sHeaderFileName, originalPageCount + 1) Then GoTo errExit
    End If

    IDUtilities.MySetActivePage(m_CommonDoc.IdDoc.Pages.IDItem(originalPageCount))
    success = True

errExit:
    Return success

  End Function
  Private Sub Init(ByVal idDocValue As InDesign.Document,
              ByVal docPreferencesValue As ClsDocPreferences,
              ByVal scrTextValue As Paratext.Data.ScrText,
              ByVal adjustmentPropertiesValue As AdjustmentProperties,
              ByVal docValue As ClsDocument,
              ByVal idBookValue As InDesign.Book,
              ByVal jobValue As Job)


    m_CommonDoc = New ClsCommonDocumentProcedures()

    'this is the earliest it's reasonable to check for CJK layouts
    m_CommonDoc.Init(idDocValue, docPreferencesValue, scrTextValue, adjustmentPropertiesValue, docValue, idBookValue, jobValue, ClsCommonDocumentProcedures.PageTypeClass.BasicBible)

    ' The CJK check only warns. Init still completes when the CJK edition is missing.
    If m_CommonDoc.DocPrefs.CJKLayout Then
      'Check for InDesign Chinese/Japanese with Chinese/Japanese document
      If Not IDUtilities.CJKIdInstalled Then
        MsgBox(NetLoc.Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project", "", "", ""))
      End If
    End If

  End Sub
  Private Function AdjustPage(ByVal startPage As InDesign.Page, ByVal onePageOnly As Boolean, ByVal handleHeaders As Boolean, ByVal resetPagesFirst As Boolean, ByVal doNotShrink As Boolean) As Boolean

    Dim colBalanceSuccess As Boolean = True
    Dim doNotValidatePics As Boolean = False
    Dim success As Boolean = False
    m_BBPage = New ClsBBPage

    Dim pg As InDesign.Page = startPage

    ProgressCancel = False
    m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
    CheckCancel()

    If onePageOnly Then
      m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adjusting note frames", "", "", ""))
      m_CommonDoc.Doc.ProgressFormSetValue(1, False)

      If resetPagesFirst Then
        m_BBPage.ResetPageToDefaults()
      End If

      AdjustIntroFrameIfNecessary(pg, resetPagesFirst)

      Dim result As Object = DoAdjustPage(pg, m_BBPage,
                                          handleHeaders, colBalanceSuccess,
                                          doNotShrink, doNotValidatePics)

      ' A page result only causes a restart when it lies before pg. A same or later page is
      ' treated as success.
      Dim resultPage As InDesign.Page = TryCast(result, InDesign.Page)

      If Not IsNothing(resultPage) Then ' If a different page was returned then go with that page
        If ParseUtilities.PageValue(resultPage) < ParseUtilities.PageValue(pg) Then
          IDUtilities.MySetActivePage(resultPage)
          ' The adjustment restarts from the earlier page, with the same options.
          Return AdjustPage(resultPage, onePageOnly, handleHeaders, resetPagesFirst, doNotShrink)
        End If
        success = True
      Else
        success = CBool(result)
      End If
      m_BBPage.AdjustGutterRule(False)

    Else

      ' we are adjusting the whole document
      ' After the notes on the current page are adjusted along with the header (if any),
      ' if the page does not overflow, the question is whether to move on to the next page.
      ' This will be true if (1) we haven't come to the last page of text, and
      ' (2a) the if page with the notes that flow onto it is half empty is along with
      ' (2b) the page with the notes already used half the space -- then we can stop;
      ' otherwise we move on to the next page.

      m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count + 3, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adjusting note frames", "", "", ""))
      ' Progress is the distance of pg from the first page, so a run that starts mid-document
      ' begins part way along the bar.
      m_CommonDoc.Doc.ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_CommonDoc.IdDoc.Pages.IDFirst), False)

      Do
        If resetPagesFirst Then
          m_BBPage.ResetPageToDefaults()
        End If

        AdjustIntroFrameIfNecessary(pg, resetPagesFirst)

        Dim result As Object = DoAdjustPage(pg, m_BBPage,
                                            handleHeaders, colBalanceSuccess,
                                            doNotShrink, doNotValidatePics)
        Dim resultPage As InDesign.Page = TryCast(result, InDesign.Page)
        If Not IsNothing(resultPage) Then ' If a different page was returned then go with that page
          If ParseUtilities.PageValue(resultPage) < ParseUtilities.PageValue(pg) Then
            IDUtilities.MySetActivePage(resultPage)
            ' A fresh page object is built for the earlier page. Continue Do then repeats the loop
            ' body on it without advancing.
            m_BBPage = New ClsBBPage
            pg = resultPage
            m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
            CheckCancel()
            Continue Do
          End If
          If AppSettings.AutoColumnBalance AndAlso Not colBalanceSuccess Then
            success = False
          Else
            success = True
          End If
        Else
          If AppSettings.AutoColumnBalance AndAlso Not colBalanceSuccess Then
            success = False
          Else
            success = CBool(result)
          End If
        End If
        m_BBPage.AdjustGutterRule(False)
        CheckCancel()

        ' The loop stops at the last page. It also stops at the first failure, unless
        ' IgnoreProblems is set.
        If pg.Id = m_CommonDoc.IdDoc.Pages.IDLast.Id OrElse
        (Not success AndAlso Not IgnoreProblems) Then Exit Do

        pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
        IDUtilities.MySetActivePage(pg)
        m_BBPage = New ClsBBPage
        m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
        CheckCancel()

        m_CommonDoc.Doc.ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_CommonDoc.IdDoc.Pages.IDFirst), False)
      Loop
    End If

    CheckCancel()
    ' The last page of the book gets a column balance frame. With AutoColumnBalance on, up to four
    ' attempts are made in order: plain, after resetting paragraphs to defaults, after recreating
    ' the balance frame, and again with the first argument True. The notes are only validated if
    ' one of these attempts succeeds.
    If success AndAlso pg.Id = m_CommonDoc.IdDoc.Pages.IDLast.Id Then
      If m_BBPage Is Nothing Then
        m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
        CheckCancel()
      End If
      ' An empty last page, or one holding only whitespace, ends the adjustment as a success
      ' before any balance frame is made.
      If String.IsNullOrWhiteSpace(m_BBPage.Contents) Then Return True 'stop processing if last page is completely empty (text is only visible control characters, otherwise column balance fails)
      ' The last page of the book
      m_BBPage.CreateColBalanceFrame()
      If AppSettings.AutoColumnBalance Then
        colBalanceSuccess = m_BBPage.BalanceColumns(False, True)
        If Not colBalanceSuccess Then
          m_BBPage.ResetPageParasToDefaults(True)
          colBalanceSuccess = m_BBPage.BalanceColumns(True, True)
          If Not colBalanceSuccess Then
            m_BBPage.DeleteColBalanceFrame()
            m_BBPage.CreateColBalanceFrame()
            colBalanceSuccess = m_BBPage.BalanceColumns(False, True)
            If Not colBalanceSuccess Then
              colBalanceSuccess = m_BBPage.BalanceColumns(True, True)
            End If
          End If
        End If
      End If
      ClsMarginAnchoredObjects.AnchorMarginalVerses(m_BBPage.BodyFrames, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText.Settings, ClsCommonDocumentProcedures.PageTypeClass.BasicBible, Nothing)
      If colBalanceSuccess Then
        success = m_BBPage.ValidateNotes(True, doNotValidatePics).Item1
        ' Nothing follows the last page, so text overset there would be lost.
        If success AndAlso m_BBPage.OverflowsWithoutNextLink() Then
          MsgBox(String.Format(NetLoc.Localizer.Str("The text on page ""{0}"" does not fit in its frames.", "", "", ""), pg.Name), vbOKOnly Or (If(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)) Or vbExclamation)
          success = False
        End If
      End If
      m_BBPage.AdjustGutterRule(False)
    End If


    If Not colBalanceSuccess Then
      IDUtilities.TellUserColsAreNotBalanced(m_CommonDoc.IdDoc, pg)
    End If
    If Not success Then UI.Beep()
    ' Both flags must be True, so a failed column balance is reported as failure even when the
    ' notes were validated.
    Return success And colBalanceSuccess ' added "and ColBalanceSuccess" to return value so that "Adjust Book" wouldn't report success if the Column Balance failed

  End Function
  Private Function Create(ByVal docName As String) As Boolean
    m_CommonDoc.DocName = docName

    Dim success As Boolean = False

    CheckCancel()
    m_CommonDoc.Doc.ProgressFormSetMax(3, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Initializing", "", "", ""))

    Dim sFilePrefix As String = IO.Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)

    If Not m_CommonDoc.Create(sFilePrefix) Then Return False

    CheckCancel()
    If Not PlaceFiles(sFilePrefix & "_intro.txt", sFilePrefix & ".txt", False) Then GoTo errExit

    CheckCancel()
    If Not SetupCreatedPages(sFilePrefix & "_header.txt") Then GoTo errExit

    If m_CommonDoc.DocPrefs.MarginalAnchoredVerses Then
      ClsMarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
      ClsMarginAnchoredObjects.HideVersesInDocument(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc, ClsCommonDocumentProcedures.PageTypeClass.BasicBible)
    End If
    success = True
errExit:
    Return success

  End Function
  Private Function AddPage(Optional previousBodyFrame As IDTextFrame = Nothing, Optional existingPage As InDesign.Page = Nothing) As InDesign.Page

    Dim pgFirst As InDesign.Page
    Dim pg As InDesign.Page
    Dim frame As IDTextFrame


    ' Save the current page for later restoration

    pgFirst = IDUtilities.GetSelectedPage(m_CommonDoc.Doc, False)

    Application.DoEvents()
    ' Automatic pagination of the book is turned off before pages are added.
    If m_CommonDoc.IdBook IsNot Nothing Then m_CommonDoc.IdBook.AutomaticPagination = False

    Application.DoEvents()

    If existingPage IsNot Nothing Then
      pg = existingPage
    Else
      pg = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd)
    End If

    '
    ' Now setup pg and its components with whatever needs to be done to be a body page
    '
    Dim FindByFirst As Boolean = m_CommonDoc.IdDoc.Pages.IDFirst.Id = pg.Id
    pg.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem()

    '
    'Add the body frames
    '
    If Not FindByFirst Then
      For i As Integer = 0 To pg.MarginPreferences.ColumnCount - 1
        frame = pg.TextFrames.IDAdd()
        SetupBodyFrameDefaults(frame, m_CommonDoc)

        If m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding Then
          frame = PositionBodyFrameOnPageRTL(pg, i, frame)
        Else
          frame = PositionBodyFrameOnPageLTR(pg, i, frame)
        End If


        frame.TextFramePreferences.UseFixedColumnWidth = True
        frame.Label = "body" & CStr(i + 1)

        If previousBodyFrame Is Nothing Then
          Dim tfLast As IDTextFrame = IDUtilities.GetFrameByLabel("intro" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)

          If tfLast IsNot Nothing Then
            ' If the previous page's intro frame starts at the top margin and begins its thread,
            ' that page has one more body frame under the intro. The new frame then chains after
            ' body N+1 instead of body N.
            If MathUtilities.DoubleEquals(tfLast.IDGeometricBounds(0), pg.MarginPreferences.IDTop, m_CommonDoc.DocPrefs.BodyLineSize) AndAlso IsNothing(tfLast.PreviousTextFrame) Then
              previousBodyFrame = IDUtilities.GetFrameByLabel("body" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns + 1), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
            Else
              previousBodyFrame = IDUtilities.GetFrameByLabel("body" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
            End If

            ' if the logic above fails, try looking for the last body frame. If we are adding a col to the first page it will not find the last body frame because
            ' the body frames were not previously labeled
            If IsNothing(previousBodyFrame) Then
              ' Body frames on the previous page may not be labelled yet, for example on the first
              ' page. They are labelled and the same lookup is repeated.
              m_CommonDoc.LabelBodyFrames(m_CommonDoc.IdDoc.Pages.IDPrevious(pg))

              If MathUtilities.DoubleEquals(tfLast.IDGeometricBounds(0), pg.MarginPreferences.IDTop, m_CommonDoc.DocPrefs.BodyLineSize) AndAlso IsNothing(tfLast.PreviousTextFrame) Then
                previousBodyFrame = IDUtilities.GetFrameByLabel("body" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns + 1), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
              Else
                previousBodyFrame = IDUtilities.GetFrameByLabel("body" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
              End If
            End If

          Else
            previousBodyFrame = IDUtilities.GetFrameByLabel("body" & CStr(m_CommonDoc.DocPrefs.NumberOfColumns), m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
          End If
        End If

        ' As a last resort, the new frame threads after any body frame on the previous page. Each
        ' later column then threads after the one just made.
        If previousBodyFrame Is Nothing Then previousBodyFrame = IDUtilities.GetFrameByLabel("body", m_CommonDoc.IdDoc.Pages.IDPrevious(pg), True)
        If previousBodyFrame IsNot Nothing Then frame.PreviousTextFrame = previousBodyFrame

        previousBodyFrame = frame
      Next
    End If

    '
    ' Add the header and footer (if any)
    '
    CreateHeaderFrame(pg)
    CreateFooterFrame(pg)

    '
    ' Now add a note frame, and dress it up with text
    '
    CreateNoteFrame(pg)

    '
    ' Now add the gutter rule
    '
    CreateGutterRule(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1, -1)

    AddPage = pg

    ' The page that was active when this method was called becomes active again.
    IDUtilities.MySetActivePage(pgFirst)
  End Function


  ''' <summary>
  ''' Positions the body frame on the page for the left to right text
  ''' </summary>
  ''' <param name="pg"></param>
  ''' <param name="colNum">specific column number</param>
  ''' <param name="tf">specific frame</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function PositionBodyFrameOnPageLTR(pg As InDesign.Page, colNum As Integer, tf As IDTextFrame) As IDTextFrame
    Dim width As Double
    Dim left As Double
    ' Column width is the space inside the margins, minus the gutters between columns, divided
    ' evenly. With 30p inside the margins, 3 columns and 1p gutters, each column is (30 - 2) / 3 ≈
    ' 9.33p. Left-hand pages start from IDRight because the margins mirror.
    If pg.Side = InDesign.idPageSideOptions.idRightHand Then
      width = pg.IDBounds(1) - pg.MarginPreferences.IDRight - pg.MarginPreferences.IDLeft -
                  ((pg.MarginPreferences.ColumnCount - 1) * pg.MarginPreferences.IDColumnGutter)
      left = pg.MarginPreferences.IDLeft
    Else
      width = pg.IDBounds(3) - pg.MarginPreferences.IDRight - pg.MarginPreferences.IDLeft -
                    ((pg.MarginPreferences.ColumnCount - 1) * pg.MarginPreferences.IDColumnGutter)
      left = pg.MarginPreferences.IDRight
    End If
    width /= pg.MarginPreferences.ColumnCount


    Dim gb = tf.IDGeometricBounds
    gb(0) = pg.MarginPreferences.IDTop
    gb(2) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom
    ' Column n starts n × (width + gutter) from the left margin. In the example above, column 1
    ' starts 10.33p in.
    gb(1) = left + (width * colNum) + (pg.MarginPreferences.IDColumnGutter * colNum)
    gb(3) = gb(1) + width
    tf.GeometricBounds = gb
    Return tf

  End Function


  ''' <summary>
  ''' Positions the body frame on the page for right to left text
  ''' </summary>
  ''' <param name="pg"></param>
  ''' <param name="colNum">specific column number</param>
  ''' <param name="tf">specific frame</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Shared Function PositionBodyFrameOnPageRTL(pg As InDesign.Page, colNum As Integer, tf As IDTextFrame) As IDTextFrame

    Dim width = (pg.IDBounds(3) - pg.MarginPreferences.IDRight - pg.MarginPreferences.IDLeft -
                  ((pg.MarginPreferences.ColumnCount - 1) * pg.MarginPreferences.IDColumnGutter)) /
                  pg.MarginPreferences.ColumnCount

    Dim left As Double
    If pg.Side = InDesign.idPageSideOptions.idRightHand Then
      ' Under right-to-left, column 0 sits against the right margin and each later column steps
      ' one width plus one gutter to the left.
      left = pg.IDBounds(3) - pg.MarginPreferences.IDRight - width - (colNum * (width + pg.MarginPreferences.IDColumnGutter))
    Else
      left = pg.IDBounds(1) - pg.MarginPreferences.IDLeft - width
      ' A negative left edge is moved one page width to the right before the column offset is
      ' applied.
      If left < 0 Then
        Dim width2 As Double = pg.IDBounds(3) - pg.IDBounds(1)
        left += width2
      End If
      left += -(colNum * (width + pg.MarginPreferences.IDColumnGutter))
    End If

    Dim gb = tf.IDGeometricBounds
    gb(0) = pg.MarginPreferences.IDTop
    gb(2) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom
    gb(1) = left
    gb(3) = gb(1) + width
    tf.GeometricBounds = gb
    Return tf
  End Function

  Private Sub SaveCaptionEdits()
    ' gather graphics and save the edits for the captions

    Dim ig As Object
    Dim oParent As Object

    Dim sLabel As String
    Dim tf As IDTextFrame
    Dim ObjGM As Figure

    Dim dictFigures As Dictionary(Of String, Figure) = m_CommonDoc.GatherInlineFigsInDoc

    If dictFigures.Count > 0 Then
      ' loop through all the graphics in the document
      For j As Integer = 1 To m_CommonDoc.IdDoc.AllGraphics.Count

        ig = m_CommonDoc.IdDoc.AllGraphics.Item(j)
        Try
          ' only work on graphics
          If IDUtilities.IsPicture(ig) Then

            ' on pictures
            ' only pictures with a label that starts with "fig" are used
            If LCase(Left(IDO.Label(ig), 3)) <> "fig" Then GoTo SkipThisElement


            sLabel = IDO.Label(ig)

            ' go to the toplevel parent
            oParent = IDO.Parent(ig)
            ' Parents are climbed until a Group is found. Reaching the Application means the
            ' picture is in no group, so it is skipped.
            While Not TypeOf oParent Is InDesign.Group
              If TypeOf oParent Is InDesign.Application Then GoTo SkipThisElement
              oParent = IDO.Parent(oParent)
            End While

            ' Should be a group, at any rate toplevel parent with children
            'get the tf frame for the group
            tf = IDO.TextFrames(oParent).IDFirst

            ' get pic figure object
            If Not dictFigures.ContainsKey(sLabel) Then
              Continue For
            End If
            ObjGM = dictFigures(sLabel)

            ' Line feeds in the caption are stored as "//".
            Dim sTemp As String = tf.IDContents.Replace(vbLf, "//")
            m_CommonDoc.SaveCaptionEdits(sTemp, ObjGM)
          End If
        Catch ex As Exception
          ' An error on one graphic is reported, and the loop goes on to the next graphic.
          Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(ex, New Paratext.Data.Feedback.FeedbackAttachment() {})
        End Try
SkipThisElement:

      Next

    End If

  End Sub
  Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
    HarvestFigureInformation = m_CommonDoc.HarvestFigureInformation
  End Function
  Private Sub InsertIllustrations(ByVal startPage As InDesign.Page)


    Dim pg As InDesign.Page = startPage
    m_BBPage = New ClsBBPage

    m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
    CheckCancel()
    m_BBPage.InsertIllustrations(False)  ' don't call IllPage as it inserts one illustration and then moves up and down the book to look for another illustrtion.
    m_BBPage.AdjustGutterRule(False)
  End Sub

  Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager
    Throw New NotImplementedException("Invalid library request for a basic Bible.")
  End Sub

  Private Function CreateHeaderFrame(ByVal pg As InDesign.Page, Optional headerFileName As String = "") As IDTextFrame
    Dim tfReference As IDTextFrame

    tfReference = IDUtilities.GetFrameByLabel("headerRef", pg, True)
    ' Header, footer and note frames are created once per page. An existing labelled frame is
    ' returned as it is.
    If tfReference IsNot Nothing Then ' Already been done
      Return tfReference
    End If

    '
    ' Setup the paragraph styles
    '
    If pg.Side = InDesign.idPageSideOptions.idRightHand Then
      'ensure that particular page-side paragraph styles are made for each head tab
      IDUtilities.EnsureParagraphStyleExists("head RightPg", m_CommonDoc.IdDoc, "head")
    End If
    If pg.Side = InDesign.idPageSideOptions.idLeftHand Then
      'ensure that particular page-side paragraph stlyes are made for each head tab
      IDUtilities.EnsureParagraphStyleExists("head LeftPg", m_CommonDoc.IdDoc, "head")
    End If

    Dim styleReference As InDesign.ParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
    Dim refLineSize As Double = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(styleReference), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

    '
    ' Create a text frame tf that is up at the top of the margins including up through the header space below.
    '
    ' We will create the text frame the first time because
    '  A) inverted layouts are often not the first thing stored on the right hand, and often,
    '     text that goes first on a page does not get a header, and that brings in the second item
    '  B) later, when header information is picked up from the text files, if it is present, this
    '     information is best tested for after the appropriate type of frame is made,
    '     and only thereafter should the information be contained.
    '
    tfReference = pg.TextFrames.IDAdd()
    SetStoryDirection(tfReference, m_CommonDoc.DocPrefs)
    Dim gb = tfReference.IDGeometricBounds
    ' The header sits above the top margin and is one line plus 1pt tall. With a 36pt top margin,
    ' 12pt leading and 6pt space below, it runs from 18pt to 31pt.
    gb(0) = pg.IDBounds(0) + m_CommonDoc.DocPrefs.TopMargin - (refLineSize + m_CommonDoc.DocPrefs.HeaderSpaceBelow)
    gb(2) = gb(0) + refLineSize + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
    tfReference.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign

    ' A DefaultHeader takes precedence. Otherwise the header file is placed and its text is stored
    ' as DefaultHeader, so later pages reuse it. If the stored text is empty, the next page reads
    ' the file again.
    If Len(Me.m_CommonDoc.DocPrefs.DefaultHeader) > 0 Then
      tfReference.ParentStory.Contents = m_CommonDoc.DocPrefs.DefaultHeader
    ElseIf Len(headerFileName) > 0 Then
      Try
        IDUtilities.MyTextFramePlace(tfReference, headerFileName)
      Catch ex As COMException
        If ex.ErrorCode = 2 Then ' File not found, so do nothing
        Else
          Throw
        End If

      End Try
      m_CommonDoc.DocPrefs.DefaultHeader = tfReference.ParentStory.IDContents
    End If
    '
    ' Now adjust the geometric bounds of tf for left and right margins
    '
    IDUtilities.AdjustGbLeftRightMargins(pg, gb, m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding)
    tfReference.GeometricBounds = gb

    tfReference.Label = "headerRef" & pg.Name
    tfReference.TextFramePreferences.TextColumnCount = 1

    IDUtilities.MySetTextWrapType(tfReference, "idBoundingBoxTextWrap")

    tfReference.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset

    IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfReference, "ReferenceHeaderFrame", False, False, False)
    tfReference.ParentStory.AppliedParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
    Return tfReference
  End Function
  Private Function CreateFooterFrame(ByVal pg As InDesign.Page) As IDTextFrame
    Dim tfFooter As IDTextFrame

    Dim gb As Double()

    tfFooter = IDUtilities.GetFrameByLabel("footer", pg, True)
    If tfFooter IsNot Nothing Then Return tfFooter ' Already been done

    Dim tfIntro As IDTextFrame = IDUtilities.GetFrameByLabel("intro", pg, True)
    Dim drawEmptyFootBorder As Boolean
    ' An empty footer border is drawn only when the footer is empty and special first-page numbers
    ' are needed. It also requires either the document's first page or a page whose intro frame
    ' starts at the top margin and begins its thread.
    If Not m_CommonDoc.DocPrefs.FooterEmpty Then
      drawEmptyFootBorder = False
    Else
      If pg.Id = m_CommonDoc.IdDoc.Pages.IDFirst.Id AndAlso m_CommonDoc.DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
        drawEmptyFootBorder = True
      Else
        If Not IsNothing(tfIntro) AndAlso m_CommonDoc.DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
          drawEmptyFootBorder = MathUtilities.DoubleEquals(tfIntro.IDGeometricBounds(0), pg.MarginPreferences.IDTop, m_CommonDoc.DocPrefs.BodyLineSize) AndAlso IsNothing(tfIntro.PreviousTextFrame)
        Else
          drawEmptyFootBorder = False
        End If
      End If
    End If
    '
    ' Create a text frame tf that is down at the bottom of the margins, possibly including down 
    ' through the header space below if the footer is not empty.
    '
    ' We will create the text frame the first time because
    '  A) inverted layouts are often not the first thing stored on the left hand, and often,
    '     text that goes first on a page does not get a footer, and that brings in the second item
    '  B) later, when header information is picked up from the text files, if it is present, this
    '     information is best tested for after the appropriate type of frame is made,
    '     and only thereafter should the information be contained.
    '
    tfFooter = pg.TextFrames.IDAdd()
    SetStoryDirection(tfFooter, m_CommonDoc.DocPrefs) ' make the footer run same direction as page
    ' ensure that particular page-side paragraph styles are made for each foot tab
    IDUtilities.EnsureParagraphStyleExists("foot", m_CommonDoc.IdDoc, "head")
    IDUtilities.EnsureParagraphStyleExists("foot RightPg", m_CommonDoc.IdDoc, "foot")
    IDUtilities.EnsureParagraphStyleExists("foot LeftPg", m_CommonDoc.IdDoc, "foot")

    Dim psFoot As InDesign.ParagraphStyle = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("foot")
    Dim footLineSize As Double = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(psFoot), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

    gb = tfFooter.IDGeometricBounds
    If m_CommonDoc.DocPrefs.FooterNotEmpty Then
      ' A non-empty footer sits below the bottom margin and is one footer line plus 1pt tall.
      gb(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin + (footLineSize + m_CommonDoc.DocPrefs.HeaderSpaceBelow)
      gb(0) = gb(2) - footLineSize - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
      If m_CommonDoc.DocPrefs.CJKLayout Then
        IDO.SetStoryOrientation(tfFooter.ParentStory.StoryPreferences, InDesign.idHorizontalOrVertical.idHorizontal)
      End If
      tfFooter.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign

      If m_CommonDoc.DocPrefs.FooterContainsPageNumber Then
        tfFooter.Contents = CStr(ChrW(24))
      End If
    Else ' it is empty
      If drawEmptyFootBorder Then
        gb(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin
        ' An empty footer with a border is bottom-aligned just inside the bottom margin. Its
        ' height is one line plus half the header space.
        gb(0) = gb(2) - (footLineSize + m_CommonDoc.DocPrefs.HeaderSpaceBelow / 2)
        tfFooter.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign
      Else
        ' empty but not supposed to have a page border; make frame small for overlapping of ledger.
        footLineSize = UnitUtilities.ConvertUnits(1 / 10, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)


        gb(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin + (5 * (footLineSize + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)))


        gb(0) = gb(2) - footLineSize - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
      End If

    End If

    tfFooter.TextFramePreferences.TextColumnCount = 1
    ' The footer is sent behind the other frames on the page.
    tfFooter.SendToBack()
    '
    ' Now adjust the geometric bounds for left and right margins
    '
    IDUtilities.AdjustGbLeftRightMargins(pg, gb, m_CommonDoc.DocPrefs.RTLPageBinding)
    tfFooter.GeometricBounds = gb

    tfFooter.Label = "footer" & pg.Name
    IDUtilities.MySetTextWrapType(tfFooter, "idBoundingBoxTextWrap")

    tfFooter.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset


    ' This variant applies the object style while keeping the bottom edge computed above.
    IDUtilities.ApplyObjectStyleToObjectKeepingBottom(m_CommonDoc.IdDoc, tfFooter, "ReferenceHeaderFrame", False, False, False)

    tfFooter.ParentStory.AppliedParagraphStyle = psFoot

    Return tfFooter
  End Function

  Private Function CreateNoteFrame(ByVal pg As InDesign.Page) As IDTextFrame
    Dim tfNote As IDTextFrame
    Dim gb As Double()

    tfNote = IDUtilities.GetFrameByLabel("note", pg, True)
    If tfNote IsNot Nothing Then Return tfNote ' Already been done


    '
    ' ************************* Primary Note **************
    '
    '
    '      Setup note frames
    '
    '
    tfNote = pg.TextFrames.IDAdd
    SetStoryDirection(tfNote, m_CommonDoc.DocPrefs) ' make the note frame run same direction as page
    gb = tfNote.IDGeometricBounds
    ' The note frame starts 0.1 pica below the bottom margin and is almost zero height. Notes
    ' placed later make it grow.
    gb(0) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom + UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
    gb(2) = gb(0) + UnitUtilities.ConvertUnits(0.001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)  ' height should get larger as more paragraphs are added
    GeometryUtilities.AdjustGbLeftRightNoteFrameMargins(pg, gb, m_CommonDoc.DocPrefs, tfNote)

    tfNote.GeometricBounds = gb

    tfNote.Label = "note" & pg.Name

    IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfNote, "NoteFrame", True, False, False)
    tfNote.SendToBack()
    SetupOMA(tfNote, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)

    Return tfNote

  End Function
  Private Function SetupCreatedPages(ByVal headerFileName As String, Optional ByVal startPage As Integer = 1) As Boolean
    Dim pg As InDesign.Page
    Dim tf As IDTextFrame
    Dim iPage As Integer

    ' Create note frames on pages created from setup files
    m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Adding Header/Note frames to each page", "", "", ""))
    ' startPage is 1-based. The progress maximum is the whole page count, so an append starts part
    ' way along the bar.
    For iPage = startPage To m_CommonDoc.IdDoc.Pages.Count
      m_CommonDoc.Doc.ProgressFormSetValue(iPage, False)
      CheckCancel()
      pg = m_CommonDoc.IdDoc.Pages.IDItem(iPage)

      m_CommonDoc.LabelBodyFrames(pg)
      ' Now create note frame in page margins
      CreateNoteFrame(pg)

      CreateHeaderFrame(pg, headerFileName)
      CreateFooterFrame(pg)

      CreateGutterRule(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1, -1)

    Next
    m_CommonDoc.Doc.ProgressFormSetValue(m_CommonDoc.IdDoc.Pages.Count, True)
    CheckCancel()

    '
    ' Give it a reasonable page view magfication and page
    '
    pg = m_CommonDoc.IdDoc.Pages.IDItem(startPage)
    tf = IDUtilities.GetFrameByLabel("body1", pg, True)
    If tf IsNot Nothing Then SetupOMA(tf, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)

    IDUtilities.MySetActivePage(pg)
    SetupCreatedPages = True

  End Function

  Private Function PlaceFiles(ByVal introFileName As String, ByVal bodyFileName As String, ByVal appendFiles As Boolean) As Boolean
    Dim tfBody As IDTextFrame
    Dim placePoint As Double()

    Dim iterationCount As Integer = 0
    Dim success As Boolean = False
    Dim originalBoundaryFirstPage As InDesign.Page

    CheckCancel()
    m_CommonDoc.Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Flowing the body text into the document:", "", "", ""))

    '
    ' Flow the content file(s) into the new document, starting on the next page
    '
    m_CommonDoc.Doc.ProgressFormSetValue(1, False)
    Dim pg As InDesign.Page
    If appendFiles Then
      ' When appending, the document is saved first. If the intro cannot be placed, the document
      ' is closed without saving and reopened from this saved state.
      m_CommonDoc.IdDoc.Save()
      pg = m_CommonDoc.IdDoc.Pages.IDLast
      originalBoundaryFirstPage = pg ' append to book
      'At this point pages have already been added for the appended book.
      pg = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd)
    Else
      pg = m_CommonDoc.IdDoc.Pages.IDFirst
      originalBoundaryFirstPage = pg ' new book
    End If


    ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
    CheckCancel()

    m_CommonDoc.Doc.ProgressFormSetValue(1, False)


    Dim MainStory As InDesign.Story
    ' For right-to-left two-column layouts under IDME, the body is placed from the right-hand
    ' margin corner instead of the left.
    If m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding AndAlso m_CommonDoc.DocPrefs.NumberOfColumns = 2 Then
      placePoint = {pg.IDBounds(3) - pg.MarginPreferences.IDLeft, pg.MarginPreferences.IDTop}
    Else
      placePoint = {pg.MarginPreferences.IDLeft, pg.MarginPreferences.IDTop}
    End If
    Try
      MainStory = IDUtilities.MyPagePlace(pg, bodyFileName, placePoint, Nothing, False, True)
    Catch ex As PlaceException
      ex.ReportToUser()
      Return False
    Catch ex As COMException
      If ex.ErrorCode = 2 Then ' file not found, so simply indicate failure
        Return False
      Else
        Throw
      End If
    End Try


    m_CommonDoc.Doc.ProgressFormSetValue(1, False)

    ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
    CheckCancel()

    ' take the txt file name as page 1 unless there is an include file to use instead. It is the story label in cases of multiple chapters in the doc
    MainStory.Label = m_CommonDoc.DocName & "_body"

    tfBody = pg.TextFrames.IDFirst
    SetStoryDirection(tfBody, m_CommonDoc.DocPrefs)
    SetDefaultParaDirection(m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs)

    ' Add on to the last page whatever other columns are necessary.
    CheckCancel()
    ' The frame returned is the last body frame on the last page, which is the one tested for
    ' overflow below.
    tfBody = AddNecessaryColsToLastPage()

    m_CommonDoc.Doc.ProgressFormSetValue(2, True)

    ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
    CheckCancel()

    '
    ' We must not label the intro frame with "intro" because it is often on the same
    ' page as others that also need a label for "intro" -- the label needs to be
    ' read powerfully off a page, that is, the first instance of the prefix with no
    ' prior content, and so the intro frame needs a lesser-level label, or else no
    ' label at all, so as not to confuse the "read powerfully" frame easily.
    m_CommonDoc.Doc.ProgressFormSetMax(5, m_CommonDoc.DocName & ": " & NetLoc.Localizer.Str("Setting up the introduction", "", "", ""))
    m_CommonDoc.Doc.ProgressFormSetValue(1, False)

    ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
    CheckCancel()


    ' When appending, the intro search begins on the old last page instead of the newly added body
    ' page.
    If appendFiles Then pg = originalBoundaryFirstPage
    IDUtilities.MySetActivePage(originalBoundaryFirstPage)
    Dim placed = PlaceIntro(pg, introFileName, appendFiles, tfBody)

    CheckCancel()

    ' A failed append discards all changes by reopening the saved file. IdDoc is left as Nothing,
    ' and the method returns False.
    If appendFiles AndAlso Not placed Then
      Dim gsFile As String = m_CommonDoc.IdDoc.FullName
      m_CommonDoc.IdDoc.Close(InDesign.idSaveOptions.idNo)
      m_CommonDoc.IdDoc = Nothing
      IDApp.Open(gsFile)

    Else

      ' Pages are added after the thread's last body frame (the intro's page may have added one).
      tfBody = tfBody.IDEndTextFrame()
      While tfBody.Overflows
        'Add a new page to the document and put text into it until the
        ' last text frame doesn't overflow
        iterationCount = iterationCount + 1
        m_CommonDoc.Doc.ProgressFormSetValue(iterationCount, False)
        ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
        CheckCancel()

        pg = AddPage(tfBody)  ' last body frame
        tfBody = tfBody.IDEndTextFrame()

        ' make sure that if there is an exception the user gets the cancel dialog rather than a that-other-exception dialog
        CheckCancel()

        ' The loop ends as soon as a newly added page receives no text in body1. This keeps the
        ' loop from adding pages without end.
        If IDUtilities.GetFrameByLabel("body1", pg, True).IDContents = "" Then
          Exit While
        End If
      End While

      m_CommonDoc.Doc.ProgressFormSetValue(5, False)


      success = True

      ' Return back to the page we were originally on
      IDUtilities.MySetActivePage(originalBoundaryFirstPage)

    End If
    PlaceFiles = success

  End Function

  Private Function AddNecessaryColsToLastPage() As IDTextFrame
    Dim tfPrevious As IDTextFrame
    Dim TF As IDTextFrame
    Dim i As Integer
    Dim L As Double
    Dim W As Double
    Dim Gb As Double()
    Dim Lp As InDesign.Page = m_CommonDoc.IdDoc.Pages.IDLast

    ' If the page already has one frame per column, nothing is added and the last frame of their thread is returned.
    If Lp.TextFrames.Count = m_CommonDoc.DocPrefs.NumberOfColumns Then Return Lp.TextFrames.IDFirst.IDEndTextFrame()
    tfPrevious = Lp.TextFrames.IDFirst
    Gb = tfPrevious.IDGeometricBounds
    L = Gb(1)
    W = Gb(3) - Gb(1)
    ' Missing columns copy the first frame's bounds, offset by i × (width + gutter). For example,
    ' a 14.5p frame at 3p with a 1p gutter gives 18.5p for column 1. The offset goes leftwards
    ' under right-to-left. Each new frame threads after the previous one, and the last is
    ' returned.
    For i = Lp.TextFrames.Count To m_CommonDoc.DocPrefs.NumberOfColumns - 1
      TF = Lp.TextFrames.IDAdd
      SetStoryDirection(TF, m_CommonDoc.DocPrefs)
      If m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding Then
        Gb(1) = L - (W * i) - (Lp.MarginPreferences.IDColumnGutter * i)
        Gb(3) = Gb(1) + W
      Else
        Gb(1) = L + (W * i) + (Lp.MarginPreferences.IDColumnGutter * i)
        Gb(3) = Gb(1) + W
      End If
      TF.GeometricBounds = Gb
      TF.PreviousTextFrame = tfPrevious
      tfPrevious = TF
    Next
    Return tfPrevious
  End Function
  Private Function PlaceIntro(ByVal pg As InDesign.Page, ByVal introFileName As String, ByVal appendFiles As Boolean, ByRef tfBody As IDTextFrame) As Boolean
    Dim tfPreviousIntro As IDTextFrame
    Dim frCurrent As IDTextFrame
    Dim Gb As Double()
    Dim FirstPass As Boolean = True
    Dim spaceOver As Boolean
    Dim grb As Object
    Dim bodyFrame As IDTextFrame
    Dim errMsg As String
    Dim Para As InDesign.Paragraph
    Dim StoryInfo As InDesign.Story

    'tfPreviousIntro is the frame that the current intro frame is linked to
    'frCurrent is the frame that's currently been selected or made for this pass through the loop

    '
    ' Fill the intro frame
    '
    tfPreviousIntro = Nothing
    frCurrent = Nothing

    Do


      ' On the first pass of an append, a page that already has an "intro" frame is skipped. A
      ' page holding a "ColumnBalance" frame reuses that frame as the intro frame, restyled as
      ' IntroFrame. Any other page is skipped as well.
      If appendFiles AndAlso FirstPass Then
        ' When appending loop will move forward until an empty intro frame is found
        bodyFrame = IDUtilities.GetFrameByLabel("intro", pg, True)
        If bodyFrame IsNot Nothing Then ' Intro is already filled, so go to next page
          pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
          frCurrent = Nothing
          FirstPass = False
        Else
          frCurrent = IDUtilities.GetFrameByLabel("ColumnBalance", pg, True)
          If frCurrent IsNot Nothing Then
            IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, frCurrent, "IntroFrame", False, False, False)
          Else
            pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
            frCurrent = Nothing
            FirstPass = False
          End If
        End If
      End If

      ' When the intro starts on the last page, a page is added first, threaded after its last
      ' body frame, so the body text has somewhere to flow.
      If m_CommonDoc.IdDoc.Pages.IDLast.Id = pg.Id Then
        Dim bb As New ClsBBPage
        m_CommonDoc.LabelBodyFrames(pg)
        bb.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
        Dim tfLast As IDTextFrame = bb.BodyFrames.Last
        AddPage(tfLast) ' last body frame
      End If

      If frCurrent Is Nothing Then
        frCurrent = AddIntroFrameToPage(pg, tfPreviousIntro)
      End If

      Gb = frCurrent.IDGeometricBounds

      SetupIntroFrame(pg, frCurrent, tfPreviousIntro)

      ' Text is placed only into the first intro frame. Later frames get their text through
      ' threading.
      If tfPreviousIntro Is Nothing Then ' only place text one time
        Try
          StoryInfo = IDUtilities.MyTextFramePlace(frCurrent, introFileName)
        Catch ex As COMException
          If ex.ErrorCode = 2 Then ' File not found, so do nothing
            Return False
          Else
            Throw
          End If
        End Try
        ' A story under two characters long means the intro file was effectively empty. The frame
        ' is deleted and no book is made.
        If Len(frCurrent.ParentStory.IDContents) < 2 Then
          frCurrent.Delete()
          Return False ' the intro file was empty, so there is no book, and return "no book was made."
        End If
        StoryInfo.Label = CStr(m_CommonDoc.DocName & "_intro")
      End If

      ' An intro that is only a paragraph return collapses to a sliver above the top margin. Its
      ' top is 0.02 pica above the margin and its height is 0.01 pica, so it takes no body space.
      If (frCurrent.IDContents = vbCr OrElse frCurrent.IDContents = vbCr & " ") AndAlso
      Not frCurrent.Overflows Then ' for some reason spaces (correctly) are showing up before the para.break. 

        Gb(0) = pg.MarginPreferences.IDTop - UnitUtilities.ConvertUnits(0.02, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
        Gb(2) = Gb(0) + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)   ' height should get larger as more paragraphs are added
        frCurrent.GeometricBounds = Gb
        Exit Do
      End If

      ' An append is refused in two cases: when an overflowing intro shows fewer than 6 lines, or
      ' when a fitting intro leaves less than three body lines below it. The test fit is undone by
      ' restoring grb.
      If appendFiles AndAlso FirstPass Then
        'if there is not enough room for the first paragraph + at least one more line, then don't overcome the error, and cancel the removal of the existing last page in exchange for a failed book creation.
        'This is because adding a new page to accommodate the intro + 3 body lines seems a bit random -- if four lines of intro fit, why not 5 or 6 or even more, given that adding a new page seems to indicate a less tight fit with regard to the original page's relation to the grid?

        If frCurrent.Overflows Then
          If frCurrent.Lines.Count < 6 Then
            spaceOver = True
          End If

        Else
          grb = frCurrent.GeometricBounds
          frCurrent.Fit(InDesign.idFitOptions.idFrameToContent)
          If Not IDUtilities.EnoughRoomForTextUnderFrame(pg, frCurrent, m_CommonDoc.DocPrefs.BodyLineSize * 3) Then

            spaceOver = True
          End If
          frCurrent.GeometricBounds = grb
        End If
        If spaceOver Then
          errMsg = NetLoc.Localizer.Str("There is not enough room on the last page of the existing book to append a new book.", "", "", "") & vbNewLine &
                  NetLoc.Localizer.Str("Please use the menu command 'File\Add Paratext Books' instead.", "", "", "")
          MessageBox.Show(errMsg, NetLoc.Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
          Return False
        End If
      End If
      ' make the Frames appear thus in the stack 
      ' so that if a paragraph is taller than the frame it is flowing into,
      ' this paragraph won't be on top of the frame below to cover it and make 
      ' it seem to disappear, as is the case with appended books.
      frCurrent.BringToFront()

      ' The intro ends on this page. When appending, a body frame is put under it. If that frame
      ' already holds the whole body story, the extra page added for the body is unlinked and
      ' deleted, and tfBody is switched to the new frame.
      If Not frCurrent.Overflows Then
        FitIntroFrame(pg, frCurrent)
        IDUtilities.WaitForFrameToSettle(frCurrent)
        If appendFiles AndAlso FirstPass Then
          ' check for empty body frame under intro and delete if appropriate
          bodyFrame = SetupAppendBodyText(pg, frCurrent)
          IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, bodyFrame, "AppendedBodyFrameUnderIntro", False, False, False)
          If bodyFrame.IDContents = bodyFrame.ParentStory.IDContents Then
            bodyFrame.NextTextFrame = InDesign.idNothingEnum.idNothing
            m_CommonDoc.IdDoc.Pages.IDLast.Delete()
            tfBody = bodyFrame
          End If
        End If

        Exit Do
      Else
        ' An overflowing frame with no text at all means a single paragraph is taller than the
        ' column. Continuing would add frames forever, so the style is reported and placing stops.
        If frCurrent.IDContents = "" Then
          ' Prescribe specifically the relevant paragraph style in question
          Para = IDUtilities.GetFirstParagraphInStoryThatIsNotInAFrame(frCurrent)
          errMsg = String.Format(NetLoc.Localizer.Str("A line in the Intro with the paragraph style ""{0}"" does not fit in the column. Try setting this style to a smaller point size.", "", "", ""), Para.IDAppliedParagraphStyle.Name)

          MessageBox.Show(errMsg, NetLoc.Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
          Return False
        End If
        If m_CommonDoc.DocPrefs.VerticalJustify Then
          frCurrent.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idJustifyAlign
          IDUtilities.WaitForFrameToSettle(frCurrent)
        End If
      End If


      ' The intro frame on the next page is threaded after this one.
      tfPreviousIntro = frCurrent
      frCurrent = Nothing
      pg = m_CommonDoc.IdDoc.Pages.IDNext(pg)
      FirstPass = False
    Loop
    ' Without vertical justification, the last intro frame is snapped to the baseline grid. If
    ' snapping makes it overflow, it is refitted and snapped again with the first flag set to
    ' True.
    If Not m_CommonDoc.DocPrefs.VerticalJustify Then
      If frCurrent.IDContents <> "" Then
        IDUtilities.WaitForFrameToSettle(frCurrent)
        SetFrameBottomToClosestBaselineGrid(frCurrent, pg, False, False, False, m_CommonDoc.DocPrefs)
        If frCurrent.Overflows Then

          FitIntroFrame(pg, frCurrent)
          IDUtilities.WaitForFrameToSettle(frCurrent)
          SetFrameBottomToClosestBaselineGrid(frCurrent, pg, True, False, False, m_CommonDoc.DocPrefs)
        End If
      End If
    End If

    Return True
  End Function
  Private Function AddIntroFrameToPage(ByVal pg As InDesign.Page, ByVal tfPreviousIntro As IDTextFrame) As IDTextFrame
    Dim tfintro As IDTextFrame
    Dim Gb As Double()
    tfintro = pg.TextFrames.IDAdd
    SetStoryDirection(tfintro, m_CommonDoc.DocPrefs) ' make the intro frame run same direction as page
    Gb = tfintro.IDGeometricBounds
    Gb(0) = pg.MarginPreferences.IDTop
    ' Only the first intro frame is shortened, when the footer is empty and the first page shows a
    ' page number. Its bottom rises by one body line plus half the header space to leave room for
    ' the number.
    If tfPreviousIntro Is Nothing AndAlso m_CommonDoc.DocPrefs.FooterEmpty AndAlso m_CommonDoc.DocPrefs.ShowPageNumberFirstPage Then
      Gb(2) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom - (m_CommonDoc.DocPrefs.BodyLineSize + m_CommonDoc.DocPrefs.HeaderSpaceBelow / 2)
    Else
      Gb(2) = pg.IDBounds(2) - pg.MarginPreferences.IDBottom
    End If
    '
    ' Now adjust the geometric bounds for left and right margins
    '
    IDUtilities.AdjustGbLeftRightMargins(pg, Gb, m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding)
    tfintro.GeometricBounds = Gb
    tfintro.SendToBack()  ' Found in the help file that this makes the overset text un-show as it abuts the next text frame effectively.

    tfintro.FillColor = m_CommonDoc.IdDoc.Swatches.Item("Paper")
    IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tfintro, "IntroFrame", False, False, False)

    Return tfintro
  End Function
  Private Sub FlowIntroOntoNextPage(ByVal pg As InDesign.Page, ByVal tfIntro As IDTextFrame)
    Dim pgNew As InDesign.Page
    Dim tfNew As IDTextFrame

    ' A page is added when the intro overflows from the last page.
    If pg.Id = m_CommonDoc.IdDoc.Pages.IDLast.Id Then
      pgNew = AddPage()
    Else
      pgNew = m_CommonDoc.IdDoc.Pages.IDNext(pg)
    End If

    ' update tfNew so the next intro frame can be properly linked
    tfNew = AddIntroFrameToPage(pgNew, tfIntro)
    SetupIntroFrame(pgNew, tfNew, tfIntro)


    If Not tfIntro.Overflows Then
      FitIntroFrame(pgNew, tfNew)
    End If
  End Sub

  ''' <summary>
  ''' A method to setup a complete intro frame, and its defaults.
  ''' </summary>
  ''' <param name="pg">intro frame belongs to this page</param>
  ''' <param name="tfintro">for this specific frame</param>
  ''' <param name="tfPreviousIntro">the frame is linked to this frame.</param>
  ''' <remarks></remarks>
  Private Sub SetupIntroFrame(ByVal pg As InDesign.Page, ByVal tfintro As IDTextFrame, ByVal tfPreviousIntro As IDTextFrame)
    tfintro.Label = "intro" & pg.Name ' When dealing with inverted books, these labels will invert themselves and so the reason for naming
    ' these the same will correct-forward to still actually be the same in the end.

    tfintro.TextFramePreferences.TextColumnCount = 1

    ' An existing text wrap is kept. Bounding-box wrap is only set when the frame has none.
    If IDUtilities.MyGetTextWrapType(tfintro) = InDesign.idTextWrapModes.idNone Then
      IDUtilities.MySetTextWrapType(tfintro, "idBoundingBoxTextWrap")
    End If
    tfintro.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign

    SetupOMA(tfintro, m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
    ' The frame is threaded after tfPreviousIntro only when there is one. The first intro frame
    ' stays the head of its story.
    If Not IsNothing(tfPreviousIntro) Then tfintro.PreviousTextFrame = tfPreviousIntro

  End Sub
  ''' <summary>
  ''' There are three cases. A lone frame fits to its content. The last frame in a thread fits its
  ''' bottom to the text. A middle frame is stretched to the bottom margin. Once it is at the
  ''' margin, an empty next frame is deleted and the fit is retried as the last frame. A non-empty
  ''' next frame ends the fit.
  ''' </summary>
  Private Sub FitIntroFrame(ByVal pg As InDesign.Page, ByVal tfintro As IDTextFrame)
    If IsNothing(tfintro.PreviousTextFrame) AndAlso IsNothing(tfintro.NextTextFrame) Then
      tfintro.Fit(InDesign.idFitOptions.idFrameToContent)
    ElseIf IsNothing(tfintro.NextTextFrame) Then
      ' Previous frame exists
      ' This will avoid an infinit loop if no text will ever fit in this frame                
      IDUtilities.FitFrameBottomToText(tfintro, pg, m_CommonDoc.DocPrefs)

    Else
      Dim BottomMarg = pg.IDBounds(2) - pg.MarginPreferences.IDBottom

      'Fudge factor if page is too small, and we get rounding problems
      If MathUtilities.PrettyDarnClose(tfintro.IDGeometricBounds(2), BottomMarg) Then
        If Not IDUtilities.TextFrameIsEmpty(tfintro.IDNextTextFrame(False)) Then Exit Sub

        tfintro.IDNextTextFrame(False).Delete()
        FitIntroFrame(pg, tfintro)
      Else
        Dim Gb = tfintro.IDGeometricBounds
        Gb(2) = BottomMarg
        tfintro.GeometricBounds = Gb
        FitIntroFrame(pg, tfintro)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Returns either a page or a Boolean. A page means an earlier page must be adjusted again, and
  ''' the caller restarts from it. A Boolean is the result for this page. Because pg is ByRef, it
  ''' can come back as the previous page when this page is deleted.
  ''' </summary>
  Private Function DoAdjustPage(ByRef pg As InDesign.Page,
                                ByRef bbpage As ClsBBPage,
                                handleHeaders As Boolean,
                                ByRef colBalanceSuccess As Boolean,
                                doNotShrink As Boolean,
                                ByRef doNotValidatePics As Boolean) As Object

    doNotValidatePics = False

    Dim firstPage As InDesign.Page
    Dim keepGoing As Boolean
    Dim returned As ClsBBPage
    Dim illustrationResult As Object
    Dim success As Boolean

    'Precheck to see if an added illustration might end up dirtying the page
    Dim formerEnd As Integer = GetLastFrameCharacterIndex(bbpage)

    If m_CommonDoc.AdjustmentProps.ImportIllustrations Then
      illustrationResult = bbpage.InsertIllustrations(doNotValidatePics)
      If TypeOf illustrationResult Is InDesign.Page Then Return illustrationResult
      If Not CBool(illustrationResult) Then Return False
    End If

    ' Adjust this page
    keepGoing = False
    success = bbpage.AdjustPage(False, keepGoing, doNotShrink, doNotValidatePics, False)

    If bbpage.Overflows Then AddPage() 'when illus overflow they add pages so perhaps it is best to add them in advance

    ' A failed adjustment still counts as success when the page is empty and nothing overflows
    ' from it.
    If Not success Then
      ' Document problems with page
      If bbpage.PageIsEmpty() AndAlso Not bbpage.Overflows() Then
        success = True
      End If
    Else

      If pg.Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id Then
        If Not bbpage.Overflows Then
          ' Need to go back to see if an earlier page is shy and can take some notes back from this page
          Do While pg.Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id
            firstPage = m_CommonDoc.IdDoc.Pages.IDNext(pg)

            returned = New ClsBBPage
            returned.Init(firstPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
            CheckCancel()
            If returned.PageIsEmpty Then
              firstPage.Delete()
            Else

              Exit Do
            End If
          Loop
        End If
        ' Column balance is only checked here for pages that are not the last page. The last page
        ' is balanced by AdjustPage with its own retry sequence.
        If pg.Id <> m_CommonDoc.IdDoc.Pages.IDLast.Id Then ' Check for column balance
          colBalanceSuccess = m_BBPage.ValidateColumnBalance(False)
          If Not colBalanceSuccess Then
            colBalanceSuccess = m_BBPage.BalanceColumns(Not keepGoing AndAlso (AppSettings.PreferShrinkFirst And Not doNotShrink), True)
          End If
          If colBalanceSuccess Then 'Validate the notes in columns for number columns per page doc pref
            ' If illustrations were added immediately preceeding a column break then all the illustrations of that need to be adjusted again with a future page column balance.
            If m_CommonDoc.AdjustmentProps.ImportIllustrations AndAlso formerEnd < GetLastFrameCharacterIndex(bbpage) Then
              If Not m_BBPage.ValidateImages(False) Then
                ' The whole adjustment is rerun with the same ByRef state when the images fail
                ' validation after the text end has moved. Each pass can balance columns again.
                Return DoAdjustPage(pg, bbpage, handleHeaders, colBalanceSuccess, doNotShrink, doNotValidatePics)
              End If
            End If

            success = m_BBPage.ValidateNotes(True, doNotValidatePics).Item1
          End If
        End If
      End If
    End If

    ' Update headers
    If success Then ClsMarginAnchoredObjects.AnchorMarginalVerses(m_BBPage.BodyFrames, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText.Settings, ClsCommonDocumentProcedures.PageTypeClass.BasicBible, Nothing)
    If handleHeaders Then
      m_CommonDoc.UpdateHeaders(pg, True, True, bbpage)
    End If

    ' If page got adjusted out of existence, fix up pointers and validate notes
    ' for current page
    If bbpage.PageIsEmpty Then
      If pg.Id <> m_CommonDoc.IdDoc.Pages.IDFirst.Id Then


        firstPage = pg
        pg = m_CommonDoc.IdDoc.Pages.IDPrevious(pg)

        Application.DoEvents()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        firstPage.Delete()
        m_BBPage.Init(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
        CheckCancel()
      End If
    Else
      If bbpage.Overflows Then AddPage() 'add a new page to hold the overflowing balance frame.
    End If

    Return success
  End Function

  ''' <summary>
  ''' Finds the last character index in the last body frame
  ''' **Warning** this is only valid for the current page. Last frames of preceding pages may not be complete.
  ''' to evaluate with overflow check frame.nextframe is nothing and for nextframe is not nothing, the index is of the end of the range.
  ''' </summary>
  ''' <param name="bbPage">Basic Bible page which holds the collection of body frames on this page</param>
  ''' <returns>index number</returns>
  ''' <remarks></remarks>
  Private Shared Function GetLastFrameCharacterIndex(bbPage As ClsBBPage) As Integer
    ' Returns -1 when no body frame on the page holds any characters.
    Dim lastBodyFrame = bbPage.BodyFrames.LastOrDefault(Function(f) f.Characters.Count > 0)
    If IsNothing(lastBodyFrame) Then Return -1
    Return lastBodyFrame.Characters.IDLast.Index
  End Function
  Private Sub AdjustIntroFrameIfNecessary(ByVal pg As InDesign.Page, ByVal forceFit As Boolean)
    ' If the intro frame is overflowed, then adjust it plus adjust all the intro frames
    ' that flow from it

    If IsNothing(m_BBPage.M_IntroFrame) Then Return
    ' forceFit refits the intro even when it has not overflowed.
    If Not forceFit AndAlso Not m_BBPage.IntroFrameHasOverflowed() Then Return

    ' if the frame is not empty up to the page bottom margin
    FitIntroFrame(pg, m_BBPage.M_IntroFrame)

    If m_BBPage.IntroFrameHasOverflowed Then
      FlowIntroOntoNextPage(pg, m_BBPage.M_IntroFrame)
    Else
      ' Only the last intro frame in a thread is snapped to the baseline grid, and only when it
      ' has text and vertical justification is off.
      If Not m_CommonDoc.DocPrefs.VerticalJustify AndAlso Not IDUtilities.TextFrameIsEmpty(m_BBPage.M_IntroFrame) AndAlso IsNothing(m_BBPage.M_IntroFrame.NextTextFrame) Then
        IDUtilities.WaitForFrameToSettle(m_BBPage.M_IntroFrame)
        SetFrameBottomToClosestBaselineGrid(m_BBPage.M_IntroFrame, pg, False, False, False, m_CommonDoc.DocPrefs)
        If m_BBPage.M_IntroFrame.Overflows Then

          FitIntroFrame(pg, m_BBPage.M_IntroFrame)
          IDUtilities.WaitForFrameToSettle(m_BBPage.M_IntroFrame)
          SetFrameBottomToClosestBaselineGrid(m_BBPage.M_IntroFrame, pg, True, False, False, m_CommonDoc.DocPrefs)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' This func should only be used when the intro and body text form a single frame or the intro frame is not empty.
  ''' </summary>
  ''' <param name="pg">page to add a new body frame to</param>
  ''' <param name="tfintro">the intro frame whose bottom edge will become the top edge of the frame</param>
  ''' <returns>the IDTextFrame labeled "body1UnderIntro" </returns>
  ''' <remarks></remarks>
  Private Function SetupAppendBodyText(ByVal pg As InDesign.Page, ByVal tfintro As IDTextFrame) As IDTextFrame
    Dim tf As IDTextFrame
    Dim Gb As Double()

    tf = pg.TextFrames.IDAdd
    SetStoryDirection(tf, m_CommonDoc.DocPrefs) ' make the intro frame run same direction as page
    Gb = tf.IDGeometricBounds
    IDUtilities.GetFrameByLabel("note", pg, True)

    Gb(0) = tfintro.IDGeometricBounds(2) ' Top
    Gb(2) = pg.IDBounds(2) - m_CommonDoc.DocPrefs.BottomMargin ' Bottom
    '
    ' Now adjust the geometric bounds for left and right margins
    '
    IDUtilities.AdjustGbLeftRightMargins(pg, Gb, m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding)
    tf.GeometricBounds = Gb
    Dim tfb As IDTextFrame
    Dim cnt As Integer

    ' The frame is named after the first missing body number from 1 to 10. For example, body1 and
    ' body2 present give "body3UnderIntro", and ten present give "body11UnderIntro".
    For cnt = 1 To 10
      tfb = IDUtilities.GetFrameByLabel("body" & CStr(cnt), pg, True)
      If tfb Is Nothing Then Exit For
    Next
    tf.Label = "body" & CStr(cnt) & "UnderIntro"
    tf.TextFramePreferences.TextColumnCount = m_CommonDoc.DocPrefs.NumberOfColumns
    tf.TextFramePreferences.TextColumnGutter = m_CommonDoc.DocPrefs.ColumnGutter
    IDUtilities.MySetTextWrapType(tf, "idBoundingBoxTextWrap")
    ' The wrap offset on top is 1.1 × the descender height. For example, a 2pt descender gives
    ' 2.2pt.
    tf.TextWrapPreferences.TextWrapOffset = New Object() {Str(m_CommonDoc.DocPrefs.DescenderHeight * 1.1), "0", "0", "0"}

    tf.SendToBack()     ' Need to send to back so that any gutter marker frames will be infront of it

    '
    ' Find the next page's first body frame, and align it with tf. It should be called "body1pageprefix"
    '
    Dim pgNext As InDesign.Page = m_CommonDoc.IdDoc.Pages.IDNext(pg)
    Dim nextStoryName As String = pgNext.TextFrames.IDLast.ParentStory.Label
    ' Threading joins this frame to the next page's story. The story label is copied over so the
    ' story keeps that label.
    pgNext.TextFrames.IDLast.PreviousTextFrame = tf
    tf.ParentStory.Label = nextStoryName
    Return tf
  End Function

  Private Sub m_BBPage_CreateMissingNoteFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingNoteFrame
    tf = CreateNoteFrame(pg)
  End Sub

  Private Sub m_BBPage_GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String)) Handles m_BBPage.GetExternalNotes
    ' pass the call intended for the common document procedures
    externalNotes = m_CommonDoc.GetExternalNotes(docName, appendToCollection, externalNotes)
  End Sub

  ''' <summary>
  ''' pass the call intended for the common document procedures
  ''' </summary>
  ''' <param name="previousTextFrame">if a frame then this body frame will be the last on this page</param>
  ''' <param name="existingPage">if a value not Nothing then this is the existing frame to fill</param>
  ''' <remarks></remarks>
  Private Sub m_BBPage_NeedToAddPage(previousTextFrame As IDTextFrame, existingPage As InDesign.Page) Handles m_BBPage.NeedToAddPage
    AddPage(previousTextFrame, existingPage)
  End Sub

  ''' <summary>
  ''' This sub can be precalled by the m_Bbpage.Init via the bbpage.UpdateHeaders routine
  ''' </summary>
  ''' <param name="pg">Page requiring a header frame</param>
  ''' <param name="tf">the new text frame that will hold the header information</param>
  ''' <remarks></remarks>
  Private Sub m_BBPage_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingHeaderFrame
    tf = CreateHeaderFrame(pg)
  End Sub

  Private Sub m_BBPage_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_BBPage.CreateMissingFooterFrame
    tf = CreateFooterFrame(pg)
  End Sub

  ''' <summary>
  ''' Creates a missing header frame when the common document procedures request one.
  ''' </summary>
  ''' <param name="pg">Page requiring a header frame</param>
  ''' <param name="tf">the new text frame that will hold the header information</param>
  ''' <remarks></remarks>
  Private Sub m_commonDoc_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingHeaderFrame
    tf = CreateHeaderFrame(pg)
  End Sub

  Private Sub m_commonDoc_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingFooterFrame
    tf = CreateFooterFrame(pg)
  End Sub

  Private Sub m_commonDoc_CreateMissingNoteFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingNoteFrame
    tf = CreateNoteFrame(pg)
  End Sub

  Private Sub m_commonDoc_NeedToAddPage(previousTextFrame As IDTextFrame, existingPage As InDesign.Page) Handles m_CommonDoc.NeedToAddPage
    AddPage(previousTextFrame, existingPage)
  End Sub
End Class
End Namespace
