' Checks and repairs the layout of a diglot page, where primary and secondary text sit in two
' columns, each with its own body frame and note frame. The note-repair path works on whichever
' column is active: it validates, refills and sizes the note frame, trims notes back to the last
' caller on the page, optionally tries shrinking, then expands paragraphs to push a caller off the
' page, recursing at most once with shrinking disabled. ValidatePage chains note validation for
' both columns, an overset-text scan and a column-position check. Header and footer text is built
' from both body frames and styled by page side and the running-header source preferences. Column
' edges and the gutter rule are rebuilt from the master page.
#If TRACE Then
Imports System.Diagnostics
#End If
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports Newtonsoft.Json
Imports PtxUtils
Imports NetLoc

Namespace PublishingAssistant
''' <summary>
''' <see cref="ClsPageBase"/> implementation for Diglot text pages (Primary and Secondary)
''' </summary>
Partial Public Class ClsDGPage : Inherits ClsPageBase
    ''' <summary>
    ''' Runs the inner adjustment. If it returns a note that could not be placed, the notes are
    ''' trimmed again to the last caller on the page and the active body frame is cut short. The
    ''' result is the status-reporting validation of the active note column, and noteWasPushed
    ''' reports whether a caller was pushed off.
    ''' </summary>
    Private Function AdjustNotesActiveCol(ByRef noteWasPushed As Boolean, _
        Optional ByVal doNotShrink As Boolean = False) As Boolean

        Dim pushedNote As NoteInfo = AdjustNotesActiveColInner(noteWasPushed, doNotShrink)

        If pushedNote IsNot Nothing Then
            GatherNoteIdsInActiveNoteFrame()
            pushedNote = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage()
            If pushedNote IsNot Nothing Then
                ' Takes the body line just before the first line of the leftover note's text. The
                ' frame bottom is set to that line's baseline plus its descent, so that line
                ' becomes the last one the frame holds.
                Dim cutLine As InDesign.Line = m_BodyFrame_Active.Lines.IDPrevious(pushedNote.NoteText.StartOffset.Lines.IDFirst)
                SetFrameBottom(m_BodyFrame_Active, GetBaseline(cutLine) + cutLine.Descent)
            End If
        End If
        ' Validation runs with showStatus True before the body frame bottom is recomputed. Verse
        ' points are regathered afterwards because they depend on the final frame geometry.
        Dim noteColOk As Boolean = ValidateNotesActiveCol(True)
        SetActiveBodyFrameBottom()
        GatherVersePointsOnPage()
        Return noteColOk
    End Function
    ''' <summary>
    ''' Returns Nothing when the column is already valid, when it becomes valid, or when no inline
    ''' notes remain. Otherwise it returns the last note kept by the trimming step, or the note from
    ''' the single recursive retry.
    ''' </summary>
    Private Function AdjustNotesActiveColInner(ByRef noteWasPushed As Boolean, _
        ByVal doNotShrink As Boolean) As NoteInfo

        Dim wasEmptied As Boolean
        Dim lastNote As NoteInfo = Nothing
        Dim callerIsInLastLine As Boolean
        noteWasPushed = False
        callerIsInLastLine = False

        ' An empty note story collapses its frame to zero height and is parked at the bottom.
        ' Verse points are regathered only if either step reports a move, since they are position
        ' based.
        If m_NoteFrame_Active.ParentStory.Contents = "" Then
            Dim moveHappened As Boolean = ResizeNoteFrame(0, m_NoteFrame_Active)
            moveHappened = moveHappened OrElse PositionActiveNoteFrameAtBottom()
            If moveHappened Then GatherVersePointsOnPage()
        End If
        CheckCancel()
        If ValidateNotesActiveCol(False) Then
            SetNoteFrameErrorStatus(False, m_NoteFrame_Active)
            Return Nothing  'Everything's already OK, no need to do anything.
        End If
        CheckCancel()
        FillAndSizeActiveNoteFrame(False)
        CheckCancel()
        ' If filling leaves no inline notes, the frame is zeroed and its story cleared. The Else
        ' branch below then returns Nothing.
        If Not ActiveInlineNotes.Any Then
            ResizeNoteFrame(0, m_NoteFrame_Active)
            m_NoteFrame_Active.ParentStory.Contents = ""
            wasEmptied = True
        End If
        If Not wasEmptied Then
            GatherNoteIdsInActiveNoteFrame()
            CheckCancel()
            lastNote = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage()
            CheckCancel()
            ' Shrinking is tried first only when the preference asks for it and the caller has not
            ' disabled it. The recursive retry always disables it.
            If Not doNotShrink AndAlso AppSettings.PreferShrinkFirst AndAlso lastNote IsNot Nothing Then
                TryShrinkingToAdjustNotesActiveCol(lastNote)
            End If
            CheckCancel()
            If lastNote IsNot Nothing Then
                Dim origNoteCount As Integer = ActiveInlineNotes.Count
                ' Paragraphs are expanded until the note's caller moves. If the caller is still in
                ' the last line, it was not pushed.
                ExpandParasUntilCallerPushedActiveCol(lastNote.NoteText, callerIsInLastLine)
                noteWasPushed = Not callerIsInLastLine
                If noteWasPushed Then
                    GatherNotesInActiveCol()
                    GatherNoteIdsInActiveNoteFrame()
                    ' A drop of more than one note means more than the pushed note left the
                    ' column, so the note frame is refilled. Example: with 5 notes before, a count
                    ' of 3 triggers a refill because 3 < 4, while a count of 4 does not.
                    If ActiveInlineNotes.Count < origNoteCount - 1 Then
                        FillAndSizeActiveNoteFrame(True)
                    End If
                End If
            End If
            CheckCancel()
            ' If the column is still invalid and shrink-first applies, the page is reset and the
            ' whole routine runs once more with shrinking off. Otherwise the notes are placed and
            ' the frame is set to its maximum height, after which a successful validation is
            ' unexpected and is traced only the first time.
            If Not ValidateNotesActiveCol(False) Then
                If Not doNotShrink AndAlso AppSettings.PreferShrinkFirst Then
                    ResetPageToDefaults(True)
                    lastNote = AdjustNotesActiveColInner(noteWasPushed, True)
                Else
                    PlaceNotesActiveCol()
                    SetActiveNoteFrameInsets()

                    SetMaxNoteFrameHeight(m_NoteFrame_Active)
                    If ValidateNotesActiveCol(False) Then
                        If PtxUtils.ErrorUtils.IsFirstTime Then
                            Trace.Fail("Validate should not have succeeded.")
                        End If
                    End If

                End If
            Else 'OnpageColBal succeeded
                ' Success clears the note so AdjustNotesActiveCol does not cut the body frame.
                lastNote = Nothing
            End If
            Return lastNote
        Else
            CheckCancel()
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Only frames that overflow with no next linked frame, and whose overflow text counts as
    ''' important, can fail the page. The scan stops at the first failure.
    ''' </summary>
    Private Function ValidateOverflows(ByVal showStatus As Boolean) As Boolean
        Dim rslt As Boolean = True
        Dim tf As IDTextFrame
        For i As Integer = 1 To m_Pg.TextFrames.Count
            tf = IDCollectionExtensions.IDItem(m_Pg.TextFrames, i)
            If tf.Overflows AndAlso tf.NextTextFrame Is Nothing Then
                If OverflowTextIsImportant(tf) Then
                    ' Frames labelled "body…" (case-insensitive) always fail the page, and are
                    ' selected and reported when showStatus is set. Any other overset frame fails
                    ' the page only when this is the document's last page.
                    If tf.Label.ToLowerInvariant.StartsWith("body") Then
                        If showStatus Then
                            tf.Select()
                            Dim msg As String = Localizer.Str("Selected textframe has overset text!") + "-" + tf.Label
                            ' The message box uses right-to-left reading when the UI is
                            ' right-to-left.
                            MsgBox(msg, vbOKOnly Or IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), Nothing)
                        End If
                        rslt = False
                        Exit For
                    ElseIf m_Pg.Name = m_IdDoc.Pages.LastItem.Name Then
                        rslt = False
                        Exit For
                    End If
                End If
            End If
        Next
        Return rslt
    End Function
    Public Overrides Function OverflowsWithoutNextLink() As Boolean
        Dim rslt As Boolean = True
        ' Returns True only when the page overflows and at least one of the two body frames has no
        ' next linked frame.
        If Overflows() AndAlso (m_BodyFrame_Primary.NextTextFrame Is Nothing OrElse m_BodyFrame_Secondary.NextTextFrame Is Nothing) Then
            'ok
        Else
            rslt = False
        End If
        Return rslt
    End Function

    ''' <summary>
    ''' Checks short-circuit in order: notes, then overset frames, then column placement. Each later
    ''' check runs only if the earlier ones passed.
    ''' </summary>
    Public Function ValidatePage(Optional ByVal showStatus As Boolean = False, Optional ByVal doNotValidatePics As Boolean = False) As Boolean
        Dim rslt As Boolean = ValidateNotes(showStatus, doNotValidatePics).Item1
        If rslt Then rslt = ValidateOverflows(showStatus)
        If rslt Then rslt = Not ColsAreSwapped()
        Return rslt
    End Function


    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' This performs a quick check of note area balance.  It is safe to use at onPageColBal time.
    ''' </summary>
    ''' -----------------------------------------------------------------------------------------------------------
    Public Overrides Function ValidateNotes(Optional ByVal showStatus As Boolean = False, Optional ByVal doNotValidatePics As Boolean = False) As Tuple(Of Boolean, List(Of String))
        ' Each column is made active in turn because ValidateNotesActiveCol works on the active
        ' column. Both columns are always checked, so status can be shown for each, and the
        ' original active column is then restored.
        Dim noteColOK As Boolean
        Dim rslt As Boolean 'Combined result for both cols
        Dim origActiveCol As DGCols = m_ActiveCol

        SetActiveColumn(DGCols.DGPrimary)
        noteColOK = ValidateNotesActiveCol(showStatus)
        rslt = noteColOK

        SetActiveColumn(DGCols.DGSecondary)
        noteColOK = ValidateNotesActiveCol(showStatus)
        rslt = If(rslt, noteColOK, False)

        SetActiveColumn(origActiveCol)

        ' The list in the result is always empty for diglot pages.
        Return New Tuple(Of Boolean, List(Of String))(rslt, New List(Of String))
    End Function

    Public Overrides Function ValidateColumnBalance(Optional ByVal showStatus As Boolean = False) As Boolean
        ' Column balance is always reported as valid for diglot pages.
        Return True
    End Function

    ''' <summary>
    ''' Builds header and footer strings from both body frames through the gatherer, passing the
    ''' direction flag for each. The first page is identified by comparing names with the document's
    ''' first page.
    ''' </summary>
    Private Sub PageHeaderFooterData(ByRef headerString As String, ByRef footerString As String, _
                                     ByVal headerRTL As Boolean, ByVal footerRTL As Boolean)

        Dim bodyFrames1 As New List(Of IDTextFrame)
        Dim bodyFrames2 As New List(Of IDTextFrame)
        bodyFrames1.Add(m_BodyFrame_Primary)
        bodyFrames2.Add(m_BodyFrame_Secondary)

        headerString = m_CommonDoc.Gatherer1.CalculateHeaderFooterDataForDiglotFrames(True, m_Pg, bodyFrames1, _
                    m_DocPrefs_Primary, bodyFrames2, _
                    m_DocPrefs_Secondary, headerRTL, New OperationOptions())

        footerString = m_CommonDoc.Gatherer1.CalculateHeaderFooterDataForDiglotFrames(False, m_Pg, bodyFrames1, _
                    m_DocPrefs_Primary, bodyFrames2, _
                    m_DocPrefs_Secondary, footerRTL, New OperationOptions())
        'This would be so much simpler if I just did the entire page at once, like the intro page.
        Dim firstPg As Boolean = (m_Pg.Name = m_IdDoc.Pages.FirstItem.Name)
        ' On the first page the header is cleared. The footer becomes a centered page number when
        ' the primary prefs require it, is cleared when page numbers are hidden on the first page,
        ' and is otherwise kept.
        If firstPg Then
            If m_DocPrefs_Primary.NeedSpecialFirstPageFooterPageNumbers Then
                'We aren't concered here with whether the PRIMARY's running header source corresponds to the side of the secondary.
                footerString = Headers.HeaderFooterDataGatherer.CalculateCenteredPageNumberForDiglotFrames(m_DocPrefs_Primary, _
                     m_DocPrefs_Secondary, m_Pg.Name, m_Pg.Side = InDesign.idPageSideOptions.idLeftHand)
            ElseIf Not m_DocPrefs_Primary.ShowPageNumberFirstPage Then
                footerString = ""
            End If
            headerString = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies the left and right edges (GeometricBounds indices 1 and 3, with 0 and 2 being top and
    ''' bottom) from the master primary and secondary body frames onto each column's body and note
    ''' frames. Each frame keeps its own top and bottom. The gutter rule is then always rebuilt, and
    ''' the header is refreshed when requested.
    ''' </summary>
    Public Sub SwapLRPageColPositions(Optional ByVal includeHeader As Boolean = True)
        'For a variety of reasons, the two columns need to be of identical width.
        'I had the idea in git bug 182 of instead moving gutters to make the space
        'inside the columns consistent.  But the space on the outside of the page
        'is different depending on which side (L or R) the page is on, so instead
        'we switch the whole text frames.

        Dim masterBody As Object = GetMasterPageItem(m_Pg, "body", False)
        Dim masterSecondaryBody As Object = GetMasterPageItem(m_Pg, "body_DiglotSecondaryText", False)
        ' Both master items are required, and a missing one throws a data exception with a
        ' localized message.
        If masterBody Is Nothing OrElse masterSecondaryBody Is Nothing Then Throw New InvalidPADataException("The master page in this book is corrupted.", Localizer.Str("The master page in this book is corrupted."))
        Dim primaryGB As Object = masterBody.GeometricBounds
        Dim secondaryGB As Object = masterSecondaryBody.GeometricBounds

        With m_BodyFrame_Primary
            Dim thisGB As Object = .GeometricBounds
            thisGB(1) = primaryGB(1)
            thisGB(3) = primaryGB(3)
            .GeometricBounds = thisGB
        End With
        With m_NoteFrame_Primary
            Dim thisGB As Object = .GeometricBounds
            thisGB(1) = primaryGB(1)
            thisGB(3) = primaryGB(3)
            .GeometricBounds = thisGB
        End With
        With m_BodyFrame_Secondary
            Dim thisGB As Object = .GeometricBounds
            thisGB(1) = secondaryGB(1)
            thisGB(3) = secondaryGB(3)
            .GeometricBounds = thisGB
        End With
        With m_NoteFrame_Secondary
            Dim thisGB As Object = .GeometricBounds
            thisGB(1) = secondaryGB(1)
            thisGB(3) = secondaryGB(3)
            .GeometricBounds = thisGB
        End With
        AdjustGutterRule(True)

        If includeHeader Then UpdateHeaderFooter()
    End Sub
    ''' <summary>
    ''' Only the PrimaryTextInOutsideColumn layout can report swapped columns; other layouts always
    ''' return False.
    ''' </summary>
    Public Function ColsAreSwapped() As Boolean
        With m_DocPrefs_Primary
            If .DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    ' On a left-hand page, the primary frame's left edge is compared with the
                    ' Right margin value.
                    Return Not PrettyDarnClose(m_BodyFrame_Primary.GeometricBounds(1), m_Pg.MarginPreferences.Right)
                Else
                    ' On a right-hand page, the right edge is compared with page width (Bounds(3)
                    ' minus Bounds(1)) minus the Right margin. For example, a 432-wide page with a
                    ' margin of 36 expects 396; a mismatch outside PrettyDarnClose means swapped.
                    Return Not PrettyDarnClose(m_BodyFrame_Primary.GeometricBounds(3), m_Pg.Bounds(3) - m_Pg.Bounds(1) - m_Pg.MarginPreferences.Right)
                End If
            Else
                Return False
            End If
        End With
    End Function

    'Diglot pages are only allowed to have this overflow when created on the intros page.
    Public Overrides Function IntroFrameHasOverflowed() As Boolean
        Return False
    End Function

    'Notes are ignored here because of extra spaces (because they have different starting line numbers and because
    'you would have to do column balance.  Use the ValidateNotes Function for those. See onPageColBal.
    Public Overrides Function TableCellOverflows() As Boolean
        Return IDUtilities.TableCellOverflows(BodyFrames())
    End Function

    ''' <summary>
    ''' Checks the text of the header/footer that has just been pushed to the page.
    ''' </summary>
    ''' <remarks>Note: since the running header is inserted by PA on diglot pages and both frames are easily available,
    ''' it should be possible to compare the output to an independent (from the doc prefs) string to check that it is correct.</remarks>
    Public Overrides Function ValidateHeaderFooter(ByRef details As String) As Boolean
        ' IgnoreProblems bypasses the check. Direction comes from each frame's first paragraph and
        ' defaults to left-to-right when a frame is missing or empty. The expected strings are
        ' then recomputed and compared, and a missing frame fails.
        If IgnoreProblems Then Return True
        Dim hdrFooterString As String = ""
        Dim footerString As String = ""
        Dim hdrRTL As Boolean = False
        Dim footRTL As Boolean = False
        If headerFrame IsNot Nothing AndAlso headerFrame.Paragraphs.Count > 0 Then hdrRTL = IDCollectionExtensions.IDFirst(headerFrame.Paragraphs).ParagraphDirection = InDesign.idParagraphDirectionOptions.idRightToLeftDirection
        If footerFrame IsNot Nothing AndAlso footerFrame.Paragraphs.Count > 0 Then footRTL = IDCollectionExtensions.IDFirst(footerFrame.Paragraphs).ParagraphDirection = InDesign.idParagraphDirectionOptions.idRightToLeftDirection
        PageHeaderFooterData(hdrFooterString, footerString, hdrRTL, footRTL)
        If headerFrame Is Nothing OrElse footerFrame Is Nothing Then Return False
        If Not CheckMappedHeaderFooter(m_Pg, Me.headerFrame, m_Job, hdrFooterString, True, details) Then Return False
        If Not CheckMappedHeaderFooter(m_Pg, Me.footerFrame, m_Job, footerString, False, details) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Styles are set up and frames repositioned first. The header and footer paragraph styles are
    ''' then chosen by page side and source preference, and each style's direction drives how its
    ''' text is computed before the text is mapped into its frame.
    ''' </summary>
    Public Overrides Sub UpdateHeaderFooter()
        Dim hdrFooterString As String = ""
        Dim footerString As String = ""
        SetupLRHeaderStyles()
        SetupLRFooterStyles()
        SetupHeadFootRefCharStyles()
        FixHeaderFooterLRPositions()

        Dim hdrStyle As InDesign.ParagraphStyle
        Select Case m_DocPrefs_Primary.DiglotRunningHeaderSource
            Case DiglotRunningHeaderSources.PrimaryText
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    hdrStyle = m_IdDoc.ParagraphStyles("head LeftPg")
                Else
                    hdrStyle = m_IdDoc.ParagraphStyles("head RightPg")
                End If
            Case DiglotRunningHeaderSources.SecondaryText
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    hdrStyle = m_IdDoc.ParagraphStyles("head LeftPg_Diglot")
                Else
                    hdrStyle = m_IdDoc.ParagraphStyles("head RightPg_Diglot")
                End If
            ' Left-hand pages use the primary style. Right-hand pages use it only when the primary
            ' text is in the outside column, and use the _Diglot style otherwise.
            Case DiglotRunningHeaderSources.TextInPageOutsideColumn
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    hdrStyle = m_IdDoc.ParagraphStyles("head LeftPg")
                Else
                    If m_DocPrefs_Primary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
                        hdrStyle = m_IdDoc.ParagraphStyles("head RightPg")
                    Else
                        hdrStyle = m_IdDoc.ParagraphStyles("head RightPg_Diglot")
                    End If
                End If
            Case Else
                Throw New NotImplementedException("Unknown diglot type.")
        End Select
        Dim ftrStyle As InDesign.ParagraphStyle
        ' The footer uses the page-number source preference with the same selection rules as the
        ' header.
        Select Case m_DocPrefs_Primary.DiglotPgNumSource
            Case DiglotRunningHeaderSources.PrimaryText
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    ftrStyle = m_IdDoc.ParagraphStyles("foot LeftPg")
                Else
                    ftrStyle = m_IdDoc.ParagraphStyles("foot RightPg")
                End If
            Case DiglotRunningHeaderSources.SecondaryText
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    ftrStyle = m_IdDoc.ParagraphStyles("foot LeftPg_Diglot")
                Else
                    ftrStyle = m_IdDoc.ParagraphStyles("foot RightPg_Diglot")
                End If
            Case DiglotRunningHeaderSources.TextInPageOutsideColumn
                If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
                    ftrStyle = m_IdDoc.ParagraphStyles("foot LeftPg")
                Else
                    If m_DocPrefs_Primary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
                        ftrStyle = m_IdDoc.ParagraphStyles("foot RightPg")
                    Else
                        ftrStyle = m_IdDoc.ParagraphStyles("foot RightPg_Diglot")
                    End If
                End If
            Case Else
                Throw New NotImplementedException("Unknown diglot type.")
        End Select

        Dim hdrRTL As Boolean = (hdrStyle.ParagraphDirection = InDesign.idParagraphDirectionOptions.idRightToLeftDirection)
        Dim footRTL As Boolean = (ftrStyle.ParagraphDirection = InDesign.idParagraphDirectionOptions.idRightToLeftDirection)
        PageHeaderFooterData(hdrFooterString, footerString, hdrRTL, footRTL)

        If Me.headerFrame Is Nothing Then
            If ErrorUtils.IsFirstTime Then
                Trace.Fail("Expected header frame.")
            End If
        Else
            MapAndPlaceHeaderFooter(m_Job, headerFrame, hdrFooterString, True, m_Pg, hdrStyle.Name)
        End If
        If Me.footerFrame Is Nothing Then
            If ErrorUtils.IsFirstTime Then
                Trace.Fail("Expected footer frame.")
            End If
        Else
            MapAndPlaceHeaderFooter(m_Job, footerFrame, footerString, False, m_Pg, ftrStyle.Name)
        End If

        If headerFrame Is Nothing Then
            Return
        End If

        ' The header bounds are adjusted again, this time with the RequiresIDME-and-RTLPageBinding
        ' flag rather than the RTL flag used earlier. They are written back only when the left
        ' edge changes beyond tolerance.
        Dim hdrGB() As Double = Module1.DoubleArray(headerFrame.GeometricBounds)
        AdjustGbLeftRightMargins(m_Pg, hdrGB, (m_DocPrefs_Primary.RequiresIDME AndAlso m_DocPrefs_Primary.RTLPageBinding))
        If Not PrettyDarnClose(hdrGB(1), headerFrame.GeometricBounds(1)) Then headerFrame.GeometricBounds = hdrGB
    End Sub
    ''' <summary>
    ''' Recomputes the left and right bounds of the header and footer using the primary RTL flag,
    ''' and always writes them back when the frame exists.
    ''' </summary>
    Private Sub FixHeaderFooterLRPositions()
        If Me.headerFrame IsNot Nothing Then
            Dim hdrGB() As Double = Module1.DoubleArray(headerFrame.GeometricBounds)
            AdjustGbLeftRightMargins(m_Pg, hdrGB, m_DocPrefs_Primary.RTL)
            headerFrame.GeometricBounds = hdrGB
        End If
        If Me.footerFrame IsNot Nothing Then
            Dim footGB() As Double = Module1.DoubleArray(footerFrame.GeometricBounds)
            AdjustGbLeftRightMargins(m_Pg, footGB, m_DocPrefs_Primary.RTL)
            footerFrame.GeometricBounds = footGB
        End If

    End Sub


    ''' <summary>
    ''' (See diagrams in Docs dir.)
    ''' </summary>
    Public Overrides Sub AdjustGutterRule(Optional ByVal alwaysAdjust As Boolean = False)
        ' Does nothing unless the gutter-rule preference is on. The rule is rebuilt when
        ' alwaysAdjust is set, when the last rule ends at the bottom margin, or when no rule
        ' exists and some body frame shows text. Rebuilding deletes every tracked rule and adds
        ' one new rule.
        If Not m_DocPrefs_Primary.ColumnGutterRule Then Exit Sub
        Dim needRule As Boolean
        If alwaysAdjust Then
            needRule = True
        Else
            If m_GutterRules.Any Then
                Dim rule As InDesign.GraphicLine = m_GutterRules.Last
                ' The bottom margin line is the page's bottom bound minus the bottom margin.
                If PrettyDarnClose(rule.GeometricBounds(2), m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom) Then
                    needRule = True
                End If
            End If
        End If
        'So far most often we want to extend a rule to the bottom of the page, so do that.
        Dim hasText As Boolean = False
        For Each bodyFrame As IDTextFrame In BodyFrames()
            If TextIsVisible(bodyFrame.Characters) Then hasText = True : Exit For
        Next
        If needRule OrElse (Not m_GutterRules.Any AndAlso hasText) Then
            For Each rule As InDesign.GraphicLine In m_GutterRules
                rule.Delete()
            Next
            m_GutterRules.RemoveAll(Function(x) True)

            Dim newRule As InDesign.GraphicLine = CreateDGGutterRule(m_Pg, m_IdDoc)
            m_GutterRules.Add(newRule)
        End If
    End Sub
    ''' <summary>
    ''' Scans characters in order, skipping whitespace. The first non-whitespace character whose
    ''' fill swatch is not "None" makes the result True.
    ''' </summary>
    Private Function TextIsVisible(ByVal characters As InDesign.Characters) As Boolean
        Dim rslt As Boolean = False
        Dim thisChar As InDesign.Character
        For i As Integer = 1 To characters.Count
            thisChar = characters(i)
            If String.IsNullOrWhiteSpace(thisChar.IDContents) Then Continue For
            Try
                ' Reading HorizontalOffset is used only as a probe. COM error 30615 ends the scan
                ' with False, and any other COM error propagates.
                Dim thisHO As Object = thisChar.HorizontalOffset
            Catch ex As System.Runtime.InteropServices.COMException
                If ex.ErrorCode <> 30615 Then Throw
                rslt = False 'the char is no longer valid so no longer visible
                Exit For
            End Try

            If thisChar.FillColor.Name <> m_IdDoc.Swatches("None").Name Then
                rslt = True
                Exit For
            End If
        Next
        Return rslt
    End Function

    ''' <summary>
    ''' Applies only to the AlignChapters option. Chapter points are found by paragraph style when
    ''' both columns center chapter numbers, and by character style otherwise.
    ''' </summary>
    Private Function ChaptersNeedToBeBalanced() As Boolean
        ' Chapter balancing applies only to the AlignChapters option.
        If m_DocPrefs_Primary.DiglotAlignmentOption <> ClsDocPreferences.DiglotAlignmentOptions.AlignChapters Then
            Return False
        End If
        GatherVersePointsOnPage()
        Dim primVCs As List(Of DGVersePoint)
        Dim secVCs As List(Of DGVersePoint)
        If (BothColsHaveCenteredChapters()) Then
            primVCs = FindChapterParaStyle(m_BodyFrame_Primary, m_VersePoints_Primary, "c")
            secVCs = FindChapterParaStyle(m_BodyFrame_Secondary, m_VersePoints_Secondary, "c_Diglot")
        Else
            primVCs = FindChapterCharStyle(m_VersePoints_Primary)
            secVCs = FindChapterCharStyle(m_VersePoints_Secondary)
        End If
        ' If either column has no chapter points, nothing is balanced. Differing counts always
        ' need balancing.
        If primVCs.Count = 0 OrElse secVCs.Count = 0 Then
            Return False
        End If
        If primVCs.Count <> secVCs.Count Then
            Return True
        End If
        ' Baselines are compared pairwise from last to first, with 2 points converted to ruler
        ' units passed as the tolerance. For example, baselines 3 points apart fail and need
        ' balancing.
        For i As Integer = secVCs.Count - 1 To 0 Step -1
            If Not DoubleEquals(BLine(primVCs(i).HiddenText), BLine(secVCs(i).HiddenText), ConvertUnits(2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then Return True
        Next
        Return False
    End Function
    Private Function VerseParasNeedToBeBalanced() As Boolean
        ' Applies only to the two options that align verse paragraphs or section heads.
        If Not {ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs, ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads}.Contains(m_DocPrefs_Primary.DiglotAlignmentOption) Then
            Return False
        End If
        GatherVersePointsOnPage()
        Dim vpPrim As List(Of DGVersePoint) = FindVerseParas(m_VersePoints_Primary)
        Dim vpSec As List(Of DGVersePoint) = FindVerseParas(m_VersePoints_Secondary)
        ' Both lists are passed to MatchCommonVerseParas before they are counted, and the same
        ' count and baseline rules as for chapters follow.
        MatchCommonVerseParas(vpPrim, vpSec)
        If vpPrim.Count = 0 OrElse vpSec.Count = 0 Then
            Return False
        End If
        If vpPrim.Count <> vpSec.Count Then
            Return True
        End If
        For i As Integer = vpPrim.Count - 1 To 0 Step -1
            If Not DoubleEquals(BLine(vpPrim(i).HiddenText), BLine(vpSec(i).HiddenText), ConvertUnits(2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then Return True
        Next
        Return False
    End Function

    Private Function BothColsHaveCenteredChapters() As Boolean
        Dim rslt As Boolean = False
        ' For document names beginning with "19", the Psalms chapter-number setting must be
        ' "Centered" in both prefs. If it is not, the general ChapterNumber setting of both prefs
        ' is checked instead.
        If StringUtilities.Left(m_IdDoc.Name, 2) = "19" AndAlso m_DocPrefs_Primary.PsalmsChapterNumber = "Centered" AndAlso m_DocPrefs_Secondary.PsalmsChapterNumber = "Centered" Then
            rslt = True
        Else
            If m_DocPrefs_Primary.ChapterNumber = "Centered" AndAlso m_DocPrefs_Secondary.ChapterNumber = "Centered" Then
                rslt = True
            End If
        End If
        Return rslt
    End Function


End Class
End Namespace
