' Lays out one concordance page of an InDesign document. It finds the page's labelled frames and
' inserts continuation headings at the top of columns whose text carries on an entry from an
' earlier column. It balances the columns on the last page with a text-wrap frame sent to the
' back, and it fills the header and footer. Init must run first: it stores the page, document and
' preferences, resets the zero point and calls InitFrames, which fills the frame fields that every
' other method reads. AdjustPage strips continuation paragraphs left by an earlier run before
' rebuilding them, and on the last page it undoes its edits and retries with a shorter balance
' frame while text overflows. AdjustGutterRule reuses the balance frame's top edge as the end of
' the gutter rules.
Imports System.Text.RegularExpressions
Imports InDesign
Imports NetLoc
Imports PublishingAssistant.Headers
Imports Paratext.Data
Imports PublishingAssistant.Interfaces
Imports PtxUtils
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions

Namespace PublishingAssistant
Public Class ClsCONCPage : Inherits ClsPageBase

  ''' <summary>
  ''' Raised by InitFrames when no header frame is found; a handler may create one and hand it back
  ''' through the ByRef argument, which writes straight into headerFrame.
  ''' </summary>
  Public Event CreateMissingHeaderFrame(pg As InDesign.Page, ByRef frame As IDTextFrame)
  ''' <summary>
  ''' Raised by InitFrames when no footer frame is found; a handler may assign the new frame through
  ''' the ByRef argument, filling footerFrame.
  ''' </summary>
  Public Event CreateMissingFooterFrame(pg As InDesign.Page, ByRef frame As IDTextFrame)

  ''' <summary>
  ''' Text-wrap frame placed below the last column's text so the columns end level; its top edge
  ''' sets how far text may run, and AdjustGutterRule ends the gutter rules there.
  ''' </summary>
  Private m_ColumnBalanceFrame As IDTextFrame
  ''' <summary>
  ''' Kept in column order, taken from the digit at the fifth character of each label, so "body1"
  ''' comes before "body2".
  ''' </summary>
  Private m_BodyFrames As New List(Of IDTextFrame)
  ''' <summary>
  ''' Graphic lines on this page whose label is exactly "gutter", matched case-sensitively.
  ''' </summary>
  Private m_GutterRules As New List(Of InDesign.GraphicLine)
  Private commonDoc As ClsCommonDocumentProcedures

  Public Overrides ReadOnly Property BodyFrames As List(Of IDTextFrame)
    Get
      Return m_BodyFrames
    End Get
  End Property

  ''' <summary>
  ''' Rebuilds every frame field from the page's items, so it can be called again after frames are
  ''' added or deleted.
  ''' </summary>
  Private Sub InitFrames()

    ' Each page will have
    ' Body frames
    ' Header frame
    ' Footer frame

    ' No notes on these pages
    ' All fonts managed by paragraph styles
    ' Maybe have section heads stradle two columns
    '   1 Column with Gutter rule
    '   2 Columns

    m_BodyFrames = New List(Of IDTextFrame)
    headerFrame = Nothing
    footerFrame = Nothing
    M_IntroFrame = Nothing
    m_ColumnBalanceFrame = Nothing
    m_GutterRules = New List(Of InDesign.GraphicLine)

    Dim nPg As Integer
    Dim frame As IDTextFrame
    Dim numPageitems As Integer = m_Pg.AllPageItems.Count
    ' Walks all page items backwards; wrapping each in IDTextFrame and testing IsValid keeps only
    ' text frames, and labels are compared case-insensitively by prefix.
    For nPg = numPageitems To 1 Step -1
      frame = New IDTextFrame(m_Pg.AllPageItems(nPg), True)
      If frame.IsValid Then
        If LCase(Left(frame.Label, 4)) = "body" Then
          m_BodyFrames.Add(frame)
        ElseIf LCase(Left(frame.Label, 5)) = "intro" Then
          M_IntroFrame = frame
        ElseIf LCase(Left(frame.Label, 9)) = "headerref" Then
          headerFrame = frame
        ElseIf LCase(Left(frame.Label, 9)) = "footer" Then
          footerFrame = frame
        ElseIf LCase(Left(frame.Label, 5)) = "pgnum" Then
          frame.Delete() 'OLD, To be removed
        ElseIf LCase(Left(frame.Label, 13)) = "columnbalance" Then
          m_ColumnBalanceFrame = frame
        End If
      End If
    Next
    ' Only graphic lines directly in the page's GraphicLines collection are gathered here, not
    ' those found through AllPageItems.
    For nPg = 1 To m_Pg.GraphicLines.Count
      If m_Pg.GraphicLines.IDItem(nPg).Label = "gutter" Then m_GutterRules.Add(m_Pg.GraphicLines.IDItem(nPg))
    Next

    ' ReDim gives the array an upper bound equal to the frame count, so slots 1..Count take the
    ' frames by their label digit and slot 0 stays unused; labels "body2","body1" give
    ' bf(1)=body1, bf(2)=body2.
    Dim bf() As IDTextFrame
    ReDim bf(m_BodyFrames.Count)
    For nPg = 0 To m_BodyFrames.Count - 1
      bf(CInt(Mid(m_BodyFrames(nPg).Label, 5, 1))) = m_BodyFrames(nPg)
    Next
    m_BodyFrames = New List(Of IDTextFrame)
    For nPg = 1 To UBound(bf)
      m_BodyFrames.Add(bf(nPg))
    Next


    ' Both events run after the body frames are sorted, so handlers can rely on the page's other
    ' frames already being known.
    If headerFrame Is Nothing Then
      RaiseEvent CreateMissingHeaderFrame(m_Pg, headerFrame)
    End If
    If footerFrame Is Nothing Then
      RaiseEvent CreateMissingFooterFrame(m_Pg, footerFrame)
    End If

    ' A page with no body frame is rejected here, which is why later code such as
    ' OverflowsWithoutNextLink can take m_BodyFrames.Last without an empty check.
    If m_BodyFrames.Count < 1 Then
      Dim msg As String = $"There are no body frames on page {m_Pg.Name}. You may need to create this document again."
      Dim msgLoc As String = String.Format(Localizer.Str("There are no body frames on page {0}. You may need to create this document again."), m_Pg.Name)
      Throw New InvalidPADataException(msg, msgLoc)
    End If
  End Sub


  ''' <summary>
  ''' Field assignments must precede ResetRuler and InitFrames, because both read m_IdDoc and m_Pg.
  ''' </summary>
  Public Overloads Overrides Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As ClsDocPreferences, scr As ScrText,
   adjustmentProps As AdjustmentProperties, parentDoc As ClsDocument, job As Job, commonDocValue As ClsCommonDocumentProcedures,
   Optional docPreferencesSecondary As ClsDocPreferences = Nothing)
    m_Job = job
    m_IdDoc = idDoc
    m_Pg = pg
    m_DocPrefs = docPreferences
    commonDoc = commonDocValue
    ' Setting the zero point to 0,0 before any bounds are read makes the geometric bounds used
    ' later measure from the same origin as the page margins.
    ResetRuler()
    InitFrames()
  End Sub
  ''' <summary>
  ''' Interface overload: casts each argument to its concrete class and delegates; DirectCast fails
  ''' with InvalidCastException if an object is of another class, while Nothing passes through.
  ''' </summary>
  Public Overloads Overrides Sub Init(pg As InDesign.Page, idDoc As InDesign.Document, docPreferences As IDocPreferences, scr As ScrText,
   adjustmentProps As AdjustmentProperties, parentDoc As IDocument, job As Job, commonDocValue As ICommonDocumentProcedures,
   Optional docPreferencesSecondary As IDocPreferences = Nothing)
    Init(pg, idDoc, DirectCast(docPreferences, ClsDocPreferences), scr, adjustmentProps, DirectCast(parentDoc, ClsDocument), job, DirectCast(commonDocValue, ClsCommonDocumentProcedures),
     DirectCast(docPreferencesSecondary, ClsDocPreferences))
  End Sub

  ''' <summary>
  ''' Works on each body frame: after skipping leading lines styled "enableColTopExtraSpace" or with
  ''' names starting "s", a top line in a body style (p, p_first, p_continue) with no keyword ("k")
  ''' and no "xtSeeAlso" text is treated as continuing an entry, so a heading with the keyword,
  ''' continuation character and book name is inserted. Always returns True.
  ''' </summary>
  Public Function AdjustPage() As Boolean

    Dim keyword As String = ""
    ' Counts every document edit made in one pass so Undo can roll exactly that many back when the
    ' pass overflows.
    Dim Iteration As Integer = 0
    Dim LinesToAdd As Integer = 0
    Dim NeedToAdjustColumnBalance As Boolean
    Dim fitOverfull As Boolean = False

    CheckCancel()

    ' Continuation headings from an earlier run are removed first, so the frames are scanned in
    ' their plain state and headings are not duplicated.
    RemoveContinuationParas()

    ' FirstPage is true only when this page is the document's last page and no body frame
    ' overflows yet; only then is a balance frame built and the undo-and-retry loop used.
    Dim FirstPage As Boolean = m_Pg.Name = m_IdDoc.Pages.IDLast.Name And Not Overflows()
    ' Declared outside the loop, so a book name found for one frame stays in use for later frames
    ' unless GetKeyword finds another.
    Dim BookName As String = ""
    Do
      'adjustcolumnbalance
      DeleteColBalanceFrame()
      If FirstPage Then
        CreateColBalanceFrame(LinesToAdd)
        ' Reset after the balance frame is built so that only the text edits, not the frame
        ' creation, are undone on a retry.
        Iteration = 0
      End If
      Dim Bodyframe As IDTextFrame
      For nFrame As Integer = 0 To m_BodyFrames.Count - 1
        Bodyframe = m_BodyFrames(nFrame)
        ' fitOverfull still holds the previous frame's result here; on the last page, once such a
        ' frame is reached and text overflows, the remaining frames are left alone.
        If fitOverfull AndAlso FirstPage AndAlso Overflows() Then Exit For
        If Bodyframe.Lines.Count = 0 Then  ' 3.4.0.2
          fitOverfull = True
        Else
          fitOverfull = False

          Dim firstLine As InDesign.Line = Bodyframe.Lines.IDFirst()
          ' Stops at the frame's last line even if that line also has a skipped style, so
          ' firstLine is never moved past the frame.
          Do Until firstLine.Index = Bodyframe.Lines.IDLast.Index
            If (firstLine.IDAppliedParagraphStyle.Name = "enableColTopExtraSpace" OrElse firstLine.IDAppliedParagraphStyle.Name.StartsWith("s")) Then
              firstLine = Bodyframe.Lines.IDNext(firstLine)
            Else
              Exit Do
            End If
          Loop

          If firstLine.IDAppliedParagraphStyle.Name <> "p" _
          AndAlso firstLine.IDAppliedParagraphStyle.Name <> "p_first" _
          AndAlso firstLine.IDAppliedParagraphStyle.Name <> "p_continue" Then
            fitOverfull = True
          Else
            Dim TSRs As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(firstLine, "k", m_IdDoc)
            If TSRs.Count > 0 Then
              fitOverfull = True
            Else
              If IDUtilities.MyInDesignSearchForTextStyleRanges(firstLine, "xtSeeAlso", m_IdDoc).Count > 0 Then
                fitOverfull = True
              Else
                ' When the top line already has "zpa-xb" text, no book name is inserted, and the
                ' keyword is looked up only if continuation keywords are switched on.
                NeedToAdjustColumnBalance = IDUtilities.MyInDesignSearchForTextStyleRanges(firstLine, "zpa-xb", m_IdDoc).Count > 0

                ' A separate variable is passed because GetKeyword moves its ByRef frame backwards
                ' through the thread; Bodyframe itself must stay on this column.
                Dim ContFrame As IDTextFrame = Bodyframe
                If m_DocPrefs.ConcordanceContinueKeyword OrElse Not NeedToAdjustColumnBalance Then
                  If Not GetKeyword(ContFrame, keyword, BookName) Then
                    MsgBox(Localizer.Str("Problem Finding previous keyword"))
                    fitOverfull = True
                    Continue For
                  End If
                End If

                Dim TheParagraph As InDesign.Paragraph
                Dim TheInsertionPoint As InDesign.InsertionPoint
                If m_DocPrefs.ConcordanceContinueKeyword Then
                  ' The previous insertion point is the end of the paragraph's line before this
                  ' one; Nothing there means there is no earlier line to split from, so processing
                  ' of this page stops.
                  TheParagraph = firstLine.Paragraphs.IDFirst
                  Dim rChar As InDesign.Character
                  TheInsertionPoint = TheParagraph.InsertionPoints.IDPrevious(firstLine.InsertionPoints.IDFirst)
                  If TheInsertionPoint Is Nothing Then
                    MsgBox(Localizer.Str("Problem inserting continue keyword"))
                    Exit For
                  End If
                  ' Removes the character just before this line in the same paragraph, the one
                  ' that the inserted paragraph return replaces.
                  rChar = TheParagraph.Characters.IDPrevious(firstLine.Characters.IDFirst)
                  rChar.Delete()
                  Iteration += 1

                  If m_DocPrefs.ConcordanceContinuationCharBefore Then
                    ' Add Cont. First
                    TheInsertionPoint = firstLine.InsertionPoints.IDFirst
                    ' The leading carriage return ends the preceding text as its own paragraph, so
                    ' the heading starts a new paragraph at the column top, here continuation
                    ' character then keyword.
                    TheInsertionPoint.Contents = vbCr & m_DocPrefs.ConcordanceContinuationChar
                    Iteration += 1
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDItem("continuationCharacter"))
                    Iteration += 1

                    ' Moves to the end of the text just inserted, so each following piece lands
                    ' after it.
                    TheInsertionPoint = TheInsertionPoint.InsertionPoints.IDLast
                    TheInsertionPoint.Contents = " "
                    Iteration += 1
                    ' Resets the separating space to the document's first character style, so it
                    ' carries neither the continuation nor the keyword styling.
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDFirst)
                    Iteration += 1

                    TheInsertionPoint = TheInsertionPoint.InsertionPoints.IDLast
                    TheInsertionPoint.Contents = keyword
                    Iteration += 1
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDItem("k"))
                    Iteration += 1
                  Else
                    TheInsertionPoint = firstLine.InsertionPoints.IDFirst
                    ' Mirror of the other branch: keyword first, then a space, then the
                    ' continuation character.
                    TheInsertionPoint.Contents = vbCr & keyword
                    Iteration += 1
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDItem("k"))
                    Iteration += 1

                    TheInsertionPoint = TheInsertionPoint.InsertionPoints.IDLast
                    TheInsertionPoint.Contents = " "
                    Iteration += 1
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDFirst)
                    Iteration += 1

                    TheInsertionPoint = TheInsertionPoint.InsertionPoints.IDLast
                    TheInsertionPoint.Contents = m_DocPrefs.ConcordanceContinuationChar
                    Iteration += 1
                    IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDItem("continuationCharacter"))
                    Iteration += 1

                  End If
                  TheInsertionPoint = TheInsertionPoint.InsertionPoints.IDLast
                  ' A line feed keeps the heading line and the carried-on text in one paragraph;
                  ' RemoveContinuationParas relies on this shape when it strips the heading again.
                  TheInsertionPoint.Contents = vbLf
                  Iteration += 1
                  IDUtilities.MyApplyCharacterStyle(TheInsertionPoint, m_IdDoc.CharacterStyles.IDFirst)
                  Iteration += 1

                  ' The "p_continue" style is how RemoveContinuationParas later finds these
                  ' paragraphs.
                  IDUtilities.MyApplyParagraphStyle(TheInsertionPoint.Paragraphs.IDFirst, m_IdDoc.ParagraphStyles.IDItem("p_continue"), False)
                  Iteration += 1
                End If

                If (Not NeedToAdjustColumnBalance) AndAlso Len(BookName) > 0 Then
                  ' With a keyword heading inserted, the original top text has moved to the
                  ' frame's second line, so the book name goes there instead.
                  If m_DocPrefs.ConcordanceContinueKeyword Then firstLine = Bodyframe.Lines.IDItem(2)
                  TheInsertionPoint = firstLine.InsertionPoints.IDFirst()
                  TheInsertionPoint.Select(InDesign.idSelectionOptions.idReplaceWith)
                  TheInsertionPoint.Contents = BookName
                  Iteration += 1
                  TheInsertionPoint.Select(InDesign.idSelectionOptions.idReplaceWith)

                  ' The book name is selected and its overrides cleared before applying "zpa-xb",
                  ' so the inserted text takes only that character style.
                  IDO.ClearOverrides(IDApp.IDSelection.FirstItem)
                  Iteration += 1

                  IDUtilities.MyApplyCharacterStyle(IDApp.IDSelection.FirstItem, m_IdDoc.CharacterStyles.IDItem("zpa-xb"))
                  Iteration += 1

                End If

                CheckCancel()
                ' On the last page, stop adding headings as soon as the text no longer fits; the
                ' check after the loop then decides whether to retry.
                If FirstPage AndAlso Overflows() Then Exit For
              End If

            End If
          End If

        End If
      Next

      ' Anything but an overflowing last page is finished after one pass.
      If Not FirstPage OrElse Not Overflows() Then
        Exit Do
      End If
      ' Geometric bounds are top, left, bottom, right; once the balance frame is shorter than one
      ' body line it can give back no more room, so the overflow is left as is.
      If Module1.DoubleArray(m_ColumnBalanceFrame.GeometricBounds)(2) - Module1.DoubleArray(m_ColumnBalanceFrame.GeometricBounds)(0) < m_DocPrefs.BodyLineSize Then
        Exit Do
      End If
      ' Rolls back this pass's edits; the next pass rebuilds the balance frame one line shorter
      ' (its top lower by BodyLineSize × LinesToAdd, e.g. 12 × 2 = 24), giving the text more room.
      Undo(Iteration)
      Iteration = 0
      LinesToAdd += 1
    Loop
    Return True
  End Function

  Public Sub ResetPageToDefaults()
    RemoveContinuationParas()
  End Sub

  ''' <summary>
  ''' Undoes AdjustPage's insertions: each "p_continue" paragraph whose first line is on this page
  ''' and holds keyword text loses that heading line and rejoins the text before it. The sweep over
  ''' all body frames is run twice.
  ''' </summary>
  Private Sub RemoveContinuationParas()

    Dim ln As InDesign.Line, lnNew As InDesign.Line
    Dim IDPF As Integer
    For IDPF = 1 To 2
      For nFrame As Integer = 0 To m_BodyFrames.Count - 1
        With m_BodyFrames(nFrame)
          If Not String.IsNullOrWhiteSpace(.IDContents()) Then
            For Each IDPara As InDesign.Paragraph In IDUtilities.MyInDesignSearchForParagraphs(m_BodyFrames(nFrame), "p_continue", m_IdDoc)
              ln = IDPara.Lines.IDFirst
              ' Paragraphs found through this frame but starting on another page are left for that
              ' page's own call.
              If IDUtilities.MyParentPage(IDUtilities.MyParentTextFrame(ln)).Name = IDUtilities.MyParentPage(m_BodyFrames(nFrame)).Name Then
                Dim TSRs As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(ln, "k", m_IdDoc)
                If TSRs.Count > 0 Then

                  ' A heading at the top of the frame follows the last line of the previous
                  ' threaded frame; otherwise it follows the previous line in this frame.
                  If ln.Index = m_BodyFrames(nFrame).Lines.IDFirst.Index Then
                    lnNew = m_BodyFrames(nFrame).IDPreviousTextFrame(False).Lines.IDLast
                  Else
                    lnNew = m_BodyFrames(nFrame).Lines.IDPrevious(ln)
                  End If
                  ' Replacing the preceding line's last character with a line feed and then
                  ' deleting the heading line joins the two paragraphs again.
                  lnNew.Characters.IDLast.Contents = vbLf
                  ln.Delete()
                End If
              End If
            Next
          End If
        End With
      Next
    Next

  End Sub

  ''' <summary>
  ''' Each Undo is followed by a wait on the body frames, so the next step reads settled text; a
  ''' count of 0 does nothing.
  ''' </summary>
  Private Sub Undo(undoCount As Integer)
    For n = 1 To undoCount
      m_IdDoc.Undo()
      WaitForPageToSettle()
    Next
  End Sub

  ''' <summary>
  ''' Walks back through threaded frames, skipping empty ones, to the nearest frame with keyword
  ''' ("k") text; the last such range is the keyword. Returns False with keyword and bookName
  ''' untouched if the thread has no earlier frame. On success tf is left on the frame where the
  ''' keyword was found.
  ''' </summary>
  Private Function GetKeyword(ByRef tf As IDTextFrame, ByRef keyword As String, ByRef bookName As String) As Boolean
    Dim Result As Boolean = False
    Dim Ip As InDesign.InsertionPoint, IpSavePos As InDesign.InsertionPoint
    IpSavePos = tf.InsertionPoints.IDFirst

    Do
      If tf.PreviousTextFrame Is Nothing Then Return Result
      tf = tf.IDPreviousTextFrame(False)
      If tf.Lines.Count < 1 Then Continue Do
      Dim trs As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(tf, "k", m_IdDoc)
      If trs.Count > 0 Then
        keyword = trs.Last.IDContents
        Ip = trs.Last.InsertionPoints.IDFirst
        Exit Do
      End If
    Loop

    ' Selects from the keyword's start up to the top of the original frame, so the book-name
    ' search covers only text between the keyword and this column.
    Ip.Select(InDesign.idSelectionOptions.idReplaceWith)
    IpSavePos.Select(InDesign.idSelectionOptions.idAddTo)

    ' see what the next pageItem contains.  look for a book name
    Dim bn As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(IDApp.IDSelection.FirstItem, "zpa-xb", m_IdDoc)   ' 3.4.0.1
    ' The last "zpa-xb" range wins; if none is found, bookName keeps whatever the caller passed
    ' in.
    If (bn.Count > 0) Then bookName = bn.Last.IDContents

    Result = True

    Return Result
  End Function

  Public Overrides Function IntroFrameHasOverflowed() As Boolean
    If M_IntroFrame IsNot Nothing Then
      ' Overflow counts only when the intro frame has no next frame to carry the text; whether the
      ' hidden text matters is then left to OverflowTextIsImportant.
      If M_IntroFrame.Overflows AndAlso M_IntroFrame.NextTextFrame Is Nothing Then Return IDUtilities.OverflowTextIsImportant(M_IntroFrame)
    End If
    Return False
  End Function

  Public Overrides Function TableCellOverflows() As Boolean
    Return IDUtilities.TableCellOverflows(m_BodyFrames)
  End Function

  Public Overrides Function PlaceNotes(resetValidationStatus As Boolean, validate As Boolean) As Boolean
    Throw New NotImplementedException()
  End Function

  Public Overrides Sub SaveNoteEdits()

  End Sub

  Public Overrides Sub SetMaxNoteFrameHeight(Optional noteframe As IDTextFrame = Nothing)
    ' do nothing
  End Sub

  Public Overrides Function OverflowsWithoutNextLink() As Boolean
    ' True only when some body frame overflows and the last body frame is not threaded to another
    ' frame.
    If Overflows() AndAlso m_BodyFrames.Last.NextTextFrame Is Nothing Then
      Return True
    End If
    Return False
  End Function

  Public Overrides Function ImageCaptionOverflows() As Boolean
    'Does not apply to Concordance
    Return False
  End Function

  Public Overrides Function ValidateNotes(Optional showStatus As Boolean = False, Optional doNotValidatePics As Boolean = False) As Tuple(Of Boolean, List(Of String))
    'Does not apply to Concordance; return success
    Return New Tuple(Of Boolean, List(Of String))(True, New List(Of String))
  End Function

  Public Overrides Function ValidateColumnBalance(Optional showStatus As Boolean = False) As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Builds the expected header and footer strings, fails if either frame is missing, then checks
  ''' the header before the footer; details receives what CheckMappedHeaderFooter reports.
  ''' </summary>
  Public Overrides Function ValidateHeaderFooter(ByRef details As String) As Boolean
    Dim headerInfo As String = "", footerInfo As String = ""
    PageHeaderFooterStrings(headerInfo, footerInfo)

    If Me.headerFrame Is Nothing OrElse Me.footerFrame Is Nothing Then
      Return False
    End If

    If Not IDUtilities.CheckMappedHeaderFooter(m_Pg, Me.headerFrame, m_Job, headerInfo, True, details) Then
      Return False
    ElseIf Not IDUtilities.CheckMappedHeaderFooter(m_Pg, Me.footerFrame, m_Job, footerInfo, False, details) Then
      Return False
    Else
      Return True
    End If
  End Function

  Public Overrides Sub UpdateHeaderFooter()
    IDUtilities.EnsureCharacterStyleExists("headFootRefText", m_IdDoc, "head")

    Dim headerInfo As String = "", footerInfo As String = ""

    'Do headers first if needed
    PageHeaderFooterStrings(footerInfo, headerInfo)

    Dim GBs As Double()

    If Me.headerFrame Is Nothing Then
      If ErrorUtils.IsFirstTime() Then System.Diagnostics.Trace.Fail("Expected header frame.")
    Else
      IDUtilities.MapAndPlaceHeaderFooter(m_Job, Me.headerFrame, footerInfo, True, m_Pg, "")
    End If

    If Me.footerFrame Is Nothing Then
      If ErrorUtils.IsFirstTime() Then System.Diagnostics.Trace.Fail("Expected footer frame.")
    Else
      IDUtilities.MapAndPlaceHeaderFooter(m_Job, Me.footerFrame, headerInfo, False, m_Pg, "")
    End If

    If Me.headerFrame Is Nothing Then
      Return
    End If

    ' After placing the text, the header's left and right edges are recomputed from the page
    ' margins (mirrored when RTL) and written back only when the left edge has actually moved.
    GBs = Module1.DoubleArray(Me.headerFrame.GeometricBounds)
    IDUtilities.AdjustGbLeftRightMargins(m_Pg, GBs, m_DocPrefs.RTL)

    If Not MathUtilities.PrettyDarnClose(GBs(1), Module1.DoubleArray(Me.headerFrame.GeometricBounds)(1)) Then
      Me.headerFrame.GeometricBounds = GBs
    End If
  End Sub

  ''' <summary>
  ''' Rewrites the page-position codes of all nine header and footer options in m_DocPrefs before
  ''' building the strings, so the change persists in the preferences. On the document's first page
  ''' the header is blank and the footer is either special centred page numbers or, if page numbers
  ''' are hidden there, blank.
  ''' </summary>
  Private Sub PageHeaderFooterStrings(ByRef headerString As String, ByRef footerString As String)
    ' This is here because the TEXT in the headers is created 
    ' at the last minute and assigned a special character style.  
    ' In the future, we could take different strategies for optimizing this.  
    ' But for now, the page numbers/text are applied to the frame each Save.
    With m_DocPrefs
      Dim hdr As HeaderContentsOptions
      hdr = .HeaderOutsideLP : TranslateHeaderFooterCodes(hdr) : .HeaderOutsideLP = hdr
      hdr = .HeaderCenterLP : TranslateHeaderFooterCodes(hdr) : .HeaderCenterLP = hdr
      hdr = .HeaderInsideLP : TranslateHeaderFooterCodes(hdr) : .HeaderInsideLP = hdr
    End With

    ' Assign RIGHT-page header/footer codes
    With m_DocPrefs
      Dim hdr As HeaderContentsOptions
      hdr = .HeaderInsideRP : TranslateHeaderFooterCodes(hdr) : .HeaderInsideRP = hdr
      hdr = .HeaderCenterRP : TranslateHeaderFooterCodes(hdr) : .HeaderCenterRP = hdr
      hdr = .HeaderOutsideRP : TranslateHeaderFooterCodes(hdr) : .HeaderOutsideRP = hdr
    End With

    With m_DocPrefs
      Dim hdr As HeaderContentsOptions
      hdr = .FooterOutside : TranslateHeaderFooterCodes(hdr) : .FooterOutside = hdr
      hdr = .FooterCenter : TranslateHeaderFooterCodes(hdr) : .FooterCenter = hdr
      hdr = .FooterInside : TranslateHeaderFooterCodes(hdr) : .FooterInside = hdr
    End With

    headerString = commonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(True, m_Pg, m_BodyFrames, M_IntroFrame, m_DocPrefs, New OperationOptions())
    footerString = commonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(False, m_Pg, m_BodyFrames, M_IntroFrame, m_DocPrefs, New OperationOptions())
    Dim IsFirstPage As Boolean = (m_Pg.Name = m_IdDoc.Pages.IDFirst.Name)
    If IsFirstPage Then
      If m_DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
        footerString = commonDoc.Gatherer1.CalculateCenteredPageNumberForFrames(m_Pg.Name)
      ElseIf Not m_DocPrefs.ShowPageNumberFirstPage Then
        footerString = ""
      End If
      headerString = ""
    End If
  End Sub

  Protected Shared Sub TranslateHeaderFooterCodes(ByRef header As HeaderContentsOptions)
    Dim oldCodes As String = header.GetCodes
    ' The greedy match keeps the last f, l or r inside a code starting with b, c or v; "<bl>"
    ' becomes "<\k.l>" and "<bfr>" becomes "<\k.r>", the backslash being literal in the
    ' replacement.
    Dim newCodes As String = Regex.Replace(oldCodes, "<[bcv][^>]*([flr])[^>]*>", "<\k.$1>")
    ' Remaining b, c or v codes with no f, l or r become "<\k>", e.g. "<c>"; the already rewritten
    ' codes start with a backslash and are not matched again.
    newCodes = Regex.Replace(newCodes, "<[bcv][^>]*>", "<\k>")
    ' A new options object is built only when some code changed, so unchanged options keep their
    ' original object.
    If oldCodes <> newCodes Then
      header = New HeaderContentsOptions(newCodes)
    End If
  End Sub

  ''' <summary>
  ''' Sets where the gutter rules end: on the first page the header frame's top, if the header
  ''' reaches below the top margin; the balance frame's top, when one exists, takes precedence. Each
  ''' rule's top moves down by the top offset and its bottom becomes that edge plus the bottom
  ''' offset, e.g. edge 500 and offset 4 give 504.
  ''' </summary>
  Public Overrides Sub AdjustGutterRule(Optional alwaysAdjust As Boolean = False)
    Dim iBytRegLines As Double = 0
    If m_DocPrefs.NumberOfColumns <= 1 OrElse Not m_DocPrefs.ColumnGutterRule Then Exit Sub

    Dim bIsFirstgPage As Boolean = m_Pg.Name = m_IdDoc.Pages.IDFirst.Name

    If bIsFirstgPage Then
      ' check to see if there is anything in the FIRST column of the header.  (This page)
      Dim gb As Double() = Module1.DoubleArray(headerFrame.GeometricBounds)
      If gb(2) > CDbl(m_Pg.MarginPreferences.Top) Then
        iBytRegLines = gb(0)
      End If
    End If
    If Not m_ColumnBalanceFrame Is Nothing Then
      iBytRegLines = Module1.DoubleArray(m_ColumnBalanceFrame.GeometricBounds)(0)
    End If

    ' A zero reference, meaning no header or balance frame applies, leaves the rules as they are.
    If iBytRegLines > 0 Then
      Dim gb As Double()
      For Each GL As InDesign.GraphicLine In m_GutterRules
        gb = Module1.DoubleArray(GL.GeometricBounds)
        gb(0) = gb(0) + m_DocPrefs.ColumnGutterRuleTopOffset
        gb(2) = iBytRegLines + m_DocPrefs.ColumnGutterRuleBottomOffset
        GL.GeometricBounds = gb
      Next
    End If
  End Sub

  Public Function Overflows() As Boolean
    For nFrame = 0 To m_BodyFrames.Count - 1
      If m_BodyFrames(nFrame).Overflows Then Return True
    Next
    Return False
  End Function

  Private Sub DeleteColBalanceFrame()
    ' Deleting a column balance frame on pages other than the last page might
    ' ruin other "full" columns of text.  
    If Not Me.m_ColumnBalanceFrame Is Nothing Then
      ' The frame is kept only on the document's last page while nothing overflows; otherwise it
      ' is removed and the field cleared.
      If Overflows() OrElse m_Pg.Name <> m_IdDoc.Pages.IDLast().Name Then
        m_ColumnBalanceFrame.Delete()
        m_ColumnBalanceFrame = Nothing
      End If
    End If
  End Sub
  ''' <summary>
  ''' Builds the balance frame over the whole text area so all text is pushed out, halves its height
  ''' until the text fits, then raises its top one body line at a time until text overflows and
  ''' steps back one line, leaving the columns as level as the lines allow. linesToAdd then lowers
  ''' the top further.
  ''' </summary>
  Private Sub CreateColBalanceFrame(linesToAdd As Integer)
    Dim HaveOverflowed As Boolean = True
    If PageIsEmpty() Then Exit Sub
    If Overflows() Then
      MsgBox(Localizer.Str("It appears that a line will not fit within a column on the last page"))
      Exit Sub
    End If

    If Not m_ColumnBalanceFrame Is Nothing Then m_ColumnBalanceFrame.Delete()

    'Set temporary frame size for text size
    m_ColumnBalanceFrame = m_Pg.TextFrames.IDAdd
    m_ColumnBalanceFrame.ParentStory.AppliedParagraphStyle = m_IdDoc.ParagraphStyles.IDItem("default")
    SetStoryDirection(m_ColumnBalanceFrame, m_DocPrefs)
    ' The label starts with "columnbalance" when lowercased, so InitFrames finds this frame again
    ' on a later load.
    m_ColumnBalanceFrame.Label = "ColumnBalance"
    m_ColumnBalanceFrame.TextFramePreferences.TextColumnCount = 1
    IDUtilities.MySetTextWrapType(m_ColumnBalanceFrame, "idBoundingBoxTextWrap")
    ' Only the top wrap offset is set, 1.1 × descender height, so text above the frame keeps clear
    ' of its top edge.
    m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = New Object() {Str(m_DocPrefs.DescenderHeight * 1.1), "0", "0", "0"}
    m_ColumnBalanceFrame.SendToBack()

    ' The horizontal extent is copied from the header frame; the vertical extent then spans from
    ' the top margin to the page bottom less the bottom margin.
    Dim gb As Double() = Module1.DoubleArray(headerFrame.GeometricBounds)
    gb(0) = CDbl(m_Pg.MarginPreferences.Top)
    gb(2) = Module1.DoubleArray(m_Pg.Bounds)(2) - CDbl(m_Pg.MarginPreferences.Bottom)
    m_ColumnBalanceFrame.GeometricBounds = gb

    While Overflows()
      ' correct balance frame vertical size to reflect text overflow
      ' lock out corrections that need vertical extension beyond visible page

      If gb(0) + IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0) > gb(2) Then

        ' currently bottom offset value placing bottom of column balance frame ABOVE the first masterframe of the frameset, lets trying setting the offset to zeros
        m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = New Object() {"0", "0", "0", "0"}
        ' When even the wrap offset no longer fits, the offsets are cleared and the top is put
        ' just below the bottom, so the frame pushes no text; HaveOverflowed False then skips the
        ' back-off below.
        gb(0) = gb(2) + UnitUtilities.ConvertUnits(0.001, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints, 2, m_IdDoc)
        HaveOverflowed = False

      Else
        ' Moves the top to the midpoint of the frame: top 36 and bottom 756 give 396, then 576,
        ' until the text fits.
        gb(0) = gb(2) - (gb(2) - gb(0)) / 2
      End If

      m_ColumnBalanceFrame.GeometricBounds = gb
    End While

    ' back frame size off until all text fits
    While Not Overflows() And HaveOverflowed   'balance frame has not overflowed
      ' repeat bottom-half sizing and frame testing
      gb(0) = gb(0) - m_DocPrefs.BodyLineSize
      m_ColumnBalanceFrame.GeometricBounds = gb
    End While

    If HaveOverflowed Then
      ' add back one line because frame is too small for text
      gb(0) = gb(0) + m_DocPrefs.BodyLineSize
      m_ColumnBalanceFrame.GeometricBounds = gb
    End If
    If linesToAdd > 0 Then
      ' Retries from AdjustPage shorten the frame by whole body lines from the balanced position.
      gb(0) = gb(0) + (m_DocPrefs.BodyLineSize * linesToAdd)
      m_ColumnBalanceFrame.GeometricBounds = gb
    End If

    IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_ColumnBalanceFrame, "ColumnBalanceFrame", False, False, False)   ' 3.0.68.1


  End Sub

  ''' <summary>
  ''' The page counts as empty only when the intro frame and every body frame are empty.
  ''' </summary>
  Public Function PageIsEmpty() As Boolean
    If Not IDUtilities.TextFrameIsEmpty(M_IntroFrame) Then Return False
    Dim tf As IDTextFrame
    For nFrame As Integer = 0 To m_BodyFrames.Count - 1
      tf = m_BodyFrames(nFrame)
      If Not IDUtilities.TextFrameIsEmpty(tf) Then Return False
    Next
    Return True
  End Function

  Private Sub WaitForPageToSettle()
    ' Waits on the last body frame only.
    IDUtilities.WaitForFrameToSettle(m_BodyFrames.Last)
  End Sub

  Private Sub ResetRuler()
    m_IdDoc.ZeroPoint = New Object() {0, 0}
  End Sub

End Class
End Namespace
