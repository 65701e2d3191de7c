Option Strict Off
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Interaction
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports InDesign
Imports NetLoc
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.PAForms

Namespace PublishingAssistant
Partial Public Class ClsBBPage
    Inherits ClsPageBase

    ''' <summary>
    ''' This ensures that the rule next to the text is long enough even though sometimes the text frames
    ''' enlarge their bottom margin to accommodate a long word.
    ''' </summary>
    Public Overrides Sub AdjustGutterRule(Optional ByVal alwaysAdjust As Boolean = False)

        Dim picGB() As Double
        Dim picGBo() As Double
        Dim gbInt(3) As Double
        Dim gbInto(3) As Double
        Dim gbOverlap() As Double

        Dim fFigGroup As InDesign.Group

        If m_docPrefs.NumberOfColumns <= 1 OrElse m_docPrefs.ColumnGutterRule = False Then Return 'we can bail in this case

        If alwaysAdjust = True Then
            'We're going to reconsider all these, e.g., when the user has just added an intro picture
            NeedToRecalculateGutterRule = True
        Else
            'If too many pictures, we will have to redo the gutter rules, though. Otherwise some of the pictures don't fit next to gutter rules
            If m_gutterRules.Any Then
                ' A rebuild is forced only when the last rule already ends at the bottom margin;
                ' otherwise existing rules are kept.
                Dim curRule = m_gutterRules.Last
                If PrettyDarnClose(curRule.GeometricBounds(2), m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom) Then NeedToRecalculateGutterRule = True
            End If
        End If

        Dim bodyFrmsHaveText As Boolean = False
        For Each bFrm In BodyFrames
            If TextIsVisible(bFrm.Characters) Then
                bodyFrmsHaveText = True
                Exit For
            End If
        Next

        ' With no forced rebuild, rules are left alone unless there are none yet and the body
        ' frames show text.
        If NeedToRecalculateGutterRule = False Then
            If m_gutterRules.Any = False AndAlso bodyFrmsHaveText Then
                NeedToRecalculateGutterRule = True
            Else
                Exit Sub 'we're done here
            End If
        End If

        'If we are here we are going to delete all the gutter rules and then create new ones
        For Each gutterRule In m_gutterRules
            gutterRule.Delete()
        Next
        m_gutterRules = New List(Of GraphicLine)

        ' True when the body story has no tables; with no visible text either, the page ends up
        ' with no rules.
        Dim TableInBody As Boolean = BodyFrames.First.ParentStory.Tables.Count = 0
        If Not NeedToRecalculateGutterRule OrElse (TableInBody AndAlso bodyFrmsHaveText = False) Then Exit Sub

        Dim LowestFig = HighestObjectOnBalancedPage()

        ' The first rule ends just above the highest object on the page, less its top wrap offset.
        ' For example, an object top of 500 with a wrap offset of 6 gives 494. It is clamped to
        ' the bottom margin below.
        Dim FStartingRuleBottom As Double = IDO.GeometricBounds(LowestFig)(0) - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(LowestFig).TextWrapOffset)(0) 'the rule we create will leave a little of a gap around graphics and text wrapped objects

        Dim FPageMarginBottom As Double = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom 'rules don't go below the bottom margin
        If FStartingRuleBottom > FPageMarginBottom Then FStartingRuleBottom = FPageMarginBottom

        Dim Fgr = CreateGutterRule(m_Pg, m_IdDoc, m_docPrefs, FStartingRuleBottom, -1)
        m_gutterRules.Add(Fgr)

        picGB = Fgr.IDGeometricBounds()

        ' The rule's box is scaled by 10,000,000 so GbIntersection compares large numbers. Its
        ' left and right are widened by half the stroke weight, so a figure touching the drawn
        ' stroke still counts as overlapping.
        gbInt(2) = ConvertUnits(picGB(2), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 2, m_IDDoc) * 10000000 'we put the gutter rule in tenths of an inch because we need to get the overlap right
        gbInt(1) = (ConvertUnits(picGB(1), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 1, m_IDDoc) - (Fgr.StrokeWeight / 12) / 2) * 10000000
        gbInt(3) = (ConvertUnits(picGB(3), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 1, m_IDDoc) + (Fgr.StrokeWeight / 12) / 2) * 10000000
        gbInt(0) = (ConvertUnits(picGB(0), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 2, m_IDDoc) * 10000000)

        ' The intro frame is cut first. AdjustAndCreateRulesForPic may delete Fgr and, through
        ' ByRef, replace it with a new rule below the picture.
        If IsNothing(m_IntroFrame) = False Then
            AdjustAndCreateRulesForPic(m_IntroFrame, Fgr, FStartingRuleBottom)
        End If

        ' Every rule can be deleted as too short, so stop here rather than touch Fgr.
        If m_gutterRules.Any = False Then
            NeedToRecalculateGutterRule = False
            Exit Sub
        End If

        If m_figImages.Any Then

            'We need to handle the pictures from left to right, and if 2 are in overlapping positions
            'then we need the presumably smaller one to go first so the location of the rule doesn't get worse
            SortFigsVertically()
            For Each mPg In m_figImages

                ' The figure's own bounds are not used; the bounds of the group two parents up
                ' are.
                fFigGroup = IDO.Parent(IDO.Parent(mPg))

                picGBo = fFigGroup.IDGeometricBounds
                ' Figure bounds use the same scale as gbInt but are not widened. gbInt still holds
                ' the first rule's span, so every figure is tested against that original rule, not
                ' against the rule pieces made since.
                gbInto(2) = ConvertUnits(picGBo(2), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 2, m_IDDoc) * 10000000 'we put the gutter rule in tenths of an inch because we need to get the overlap right
                gbInto(1) = (ConvertUnits(picGBo(1), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 1, m_IDDoc)) * 10000000
                gbInto(3) = (ConvertUnits(picGBo(3), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 1, m_IDDoc)) * 10000000
                gbInto(0) = (ConvertUnits(picGBo(0), MeasuringUnits.MuPoints, MeasuringUnits.MuInches, 2, m_IDDoc) * 10000000)

                gbOverlap = GeometryUtilities.GbIntersection(gbInt, gbInto)
                If IsNothing(gbOverlap) = False Then
                    AdjustAndCreateRulesForPic(fFigGroup, Fgr, FStartingRuleBottom)
                End If
            Next

            If m_gutterRules.Any = False Then
                NeedToRecalculateGutterRule = False
                Exit Sub
            End If
        End If

        Dim limitedLines = LimitedBaseLines(FPageMarginBottom)

        picGB = Fgr.IDGeometricBounds
        ' Only a rule bottom still at the starting position is pulled up, and only if it lies
        ' within 1.5 body lines of the lowest baseline. For example, baseline 400 and line size 12
        ' give a limit of 418.
        If DoubleEquals(picGB(2), FStartingRuleBottom, 0.0000001) AndAlso picGB(2) < limitedLines.Item1 + m_docPrefs.BodyLineSize * 1.5 Then
            picGB(2) = limitedLines.Item1 + m_docPrefs.DescenderHeight + m_docPrefs.ColumnGutterRuleBottomOffset
        End If

        ' A rule no taller than one body line, or upside down, is removed; Fgr is the last item in
        ' the list.
        If (picGB(2) - picGB(0)) <= m_docPrefs.BodyLineSize OrElse picGB(0) > picGB(2) Then
            Fgr.Delete()
            m_gutterRules.Remove(m_gutterRules.Last)
        Else
            Fgr.GeometricBounds = picGB
        End If

        'If body frame pushed down to accommodate intro frame, deal with that:

        If m_BodyUnderIntro IsNot Nothing AndAlso m_IntroFrame IsNot Nothing Then
            ' This second rule starts below the intro frame plus its bottom wrap offset and ends
            ' just under the last line of the body frame pushed down by it.
            Fgr = CreateGutterRule(m_Pg, m_IdDoc, m_docPrefs, FStartingRuleBottom, m_IntroFrame.IDGeometricBounds(2) + IDUtilities.MyTextWrapOffset(m_IntroFrame.TextWrapPreferences.TextWrapOffset)(2)) 'bug 282 Dec06
            picGB = Fgr.IDGeometricBounds()
            picGB(2) = GetBaseline(GetLastLineInTf(m_BodyUnderIntro)) + m_docPrefs.DescenderHeight + m_docPrefs.ColumnGutterRuleBottomOffset
            If picGB(2) - picGB(0) <= m_docPrefs.BodyLineSize OrElse picGB(0) > picGB(2) Then
                Fgr.Delete()
            Else
                Fgr.GeometricBounds = picGB
                m_gutterRules.Add(Fgr)
            End If
        End If

        NeedToRecalculateGutterRule = False

    End Sub


    ''' <summary>
    ''' Returns the lowest and next-lowest per-frame baselines, ignoring lines below limitLocation.
    ''' Each value is -1 when no frame gave a line.
    ''' </summary>
    Private Function LimitedBaseLines(ByVal limitLocation As Double) As Tuple(Of Double, Double)
        'For creation of accurate rules, it's probably best not to consider any lines whose baseline is 
        'below the bottom margin of the page--or, more likely, than the bottom of the body flow.

        Dim maxBaseLine As Double = -1
        Dim secondToMaxBaseLine As Double = -1


        For Each bodyFrame In BodyFrames
            Dim outermostTable As Table = Nothing
            Dim gotLine As Boolean = False
            Dim baseLineMax As Double = -1

            Dim lineCount As Integer
            Dim lastLineNo As Integer
            Dim lineNo As Integer

            Dim lineIsTextFootnoteSeparator As Boolean = False

            If bodyFrame.Lines.Count > 0 Then
                lineCount = bodyFrame.Lines.Count
                lastLineNo = lineCount
                For lineNo = 1 To lastLineNo
                    'sometimes there's the error "This method or attribute is not applicable to the object because it does not exist (Error Number -42)"

                    'I'm not sure if the following would being able to catch the error.

                    If Not lineCount = bodyFrame.Lines.Count Then Throw New InvalidPADataException(
                            "It appears that you changed something on this page while Publishing Assistant was still working.",
                            Localizer.Str("It appears that you changed something on this page while Publishing Assistant was still working."))

                    Dim curLine = bodyFrame.Lines.IDItem(lineNo).IDContents.Trim
                    ' A line starting with ChrW(22) sets the separator flag; blank lines leave the
                    ' flag as it was.
                    If curLine.StartsWith(ChrW(22)) Then
                        lineIsTextFootnoteSeparator = True
                    ElseIf curLine.Length > 0 Then
                        lineIsTextFootnoteSeparator = False
                        gotLine = True
                        Dim baseLineLoc = GetBaseline(bodyFrame.Lines.IDItem(lineNo))
                        ' Lines are taken as running top to bottom, so the first baseline past the
                        ' limit ends the scan of this frame.
                        If baseLineLoc > limitLocation AndAlso Not PrettyDarnClose(baseLineLoc, limitLocation) Then
                            Exit For
                        End If
                        If baseLineLoc > baseLineMax Then baseLineMax = baseLineLoc
                    End If
                Next
            End If

            ' A frame with no counted line, or ending on a separator, may hold only a continued
            ' table. Earlier frames are walked back to find the last table.
            If gotLine = False OrElse lineIsTextFootnoteSeparator = True Then
                'if there are no lines, it's possible the frame is the second frame in a table
                If BodyFrames.First.ParentStory.Tables.Count > 0 Then
                    Dim tempIDTf As IDTextFrame = bodyFrame
                    While IsNothing(tempIDTf) = False AndAlso IsNothing(outermostTable)
                        If tempIDTf.Tables.Count > 0 Then outermostTable = tempIDTf.Tables.IDLast
                        tempIDTf = tempIDTf.IDPreviousTextFrame(True)
                        If tempIDTf.IsValid = False Then Exit While 'This is an attempt to catch the object does not exist bug.
                    End While
                End If
            End If

            If IsNothing(outermostTable) = False Then
                For Each LCell As Cell In outermostTable.Cells.IDToList
                    Dim tfOfFirstLineOfFirstCell = LCell.Lines.IDFirst.IDParentTextFrames
                    ' Only cells whose first line sits in this frame are read, and only their
                    ' lines in this frame count.
                    If tfOfFirstLineOfFirstCell.Any AndAlso CBool(tfOfFirstLineOfFirstCell.First.Id = bodyFrame.Id) = True Then

                        For Each line In LCell.Lines.IDToList

                            If line.IDParentTextFrames.Count > 0 AndAlso CBool(line.IDParentTextFrames.First.Id = bodyFrame.Id) = True Then
                                gotLine = True
                                Dim baseLineLoc = GetBaseline(line)
                                If baseLineLoc > limitLocation AndAlso Not PrettyDarnClose(baseLineLoc, limitLocation) Then
                                    Exit For
                                End If
                                If baseLineLoc > baseLineMax Then baseLineMax = baseLineLoc
                            End If

                        Next

                    End If
                Next
            End If

            If gotLine Then
                If baseLineMax > maxBaseLine Then
                    secondToMaxBaseLine = maxBaseLine
                    maxBaseLine = baseLineMax
                Else
                    secondToMaxBaseLine = baseLineMax
                End If
            End If

        Next

        Return New Tuple(Of Double, Double)(maxBaseLine, secondToMaxBaseLine)

    End Function

    ''' <summary>
    ''' Each swap moves a higher figure one slot earlier and restarts the scan. The loop ends when
    ''' the list runs by top from highest to lowest; equal tops keep their order.
    ''' </summary>
    Private Sub SortFigsVertically()
        'Sort figs by their top location. We start at the beginning of the array, and see if there are any figures that are *higher* than the first.
        'If so, rearrange. If rearranged, then start back at the beginning of the array.

        If m_figImages.Count < 2 Then Exit Sub 'nothing to do

        Do

            For FCnt As Integer = 0 To m_figImages.Count - 2
                Dim image1 As Object = m_figImages(FCnt)
                Dim image2 As Object = m_figImages(FCnt + 1)
                If IDO.GeometricBounds(image2)(0) < IDO.GeometricBounds(image1)(0) Then
                    'rearrange
                    m_figImages.RemoveAt(FCnt + 1)
                    m_figImages.Insert(FCnt, image2)
                    Continue Do
                End If
            Next
            Exit Do

        Loop

    End Sub

    Private Sub AdjustAndCreateRulesForPic(ByVal curPic As Object, ByRef curRule As InDesign.GraphicLine, ByVal ruleBottom As Double)

        Dim picGB() = IDO.GeometricBounds(curPic)
        Dim gbInt = Module1.DoubleArray(curRule.GeometricBounds)
        Dim offset As Double 'Progress #5
        Dim limitedLines As Tuple(Of Double, Double) = LimitedBaseLines(picGB(0))

        gbInt(2) = picGB(0) - IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(curPic).TextWrapOffset)(0) 'the rule we create will leave a little of a gap around graphics and text wrapped objects

        ' If the cut lands less than one body line below a baseline, the rule ends at that
        ' baseline plus descender and offset. The next-lowest baseline is tried before the lowest.
        If gbInt(2) > limitedLines.Item2 AndAlso gbInt(2) < limitedLines.Item2 + m_docPrefs.BodyLineSize Then
            gbInt(2) = limitedLines.Item2 + m_docPrefs.DescenderHeight + m_docPrefs.ColumnGutterRuleBottomOffset

        ElseIf gbInt(2) > limitedLines.Item1 AndAlso gbInt(2) < limitedLines.Item1 + m_docPrefs.BodyLineSize Then
            gbInt(2) = limitedLines.Item1 + m_docPrefs.DescenderHeight + m_docPrefs.ColumnGutterRuleBottomOffset
        End If

        curRule.GeometricBounds = gbInt
        ' A rule left shorter than one body line is deleted and dropped from the list.
        If gbInt(2) - gbInt(0) < m_docPrefs.BodyLineSize Then
            curRule.Delete()
            m_gutterRules.Remove(m_gutterRules.Last)
        End If

        'If the picture is very near the top of the page then we will often not want a gutter rule next to it.
        If DoubleEquals(IDO.GeometricBounds(curPic)(2), m_NoteFrame.GeometricBounds(0), m_docPrefs.BodyLineSize) Then Exit Sub

        offset = IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(curPic).TextWrapOffset)(2) 'Progress #5
        Dim loc2 As Double = IDO.GeometricBounds(curPic)(2) + offset + m_docPrefs.ColumnGutterRuleTopOffset
        ' The new rule runs from under the picture, past its bottom wrap offset, down to
        ' ruleBottom. ByRef hands it back to the caller.
        curRule = CreateGutterRule(m_Pg, m_IdDoc, m_docPrefs, ruleBottom, loc2)
        m_gutterRules.Add(curRule)
    End Sub


    Private Shared Function AskUserAboutFigure(ByVal localizedMessage As String, ByVal englishMessage As String,
       ByVal caption As String,
       ByRef doNotAskAgain As Boolean, ByVal showCancel As Boolean) As Boolean

        ' With IgnoreProblems set, no dialog is shown and the answer is always yes.
        If IgnoreProblems Then Return True

        Dim result As Boolean

        Using F As New WarningForm
            F.SetStrings(localizedMessage, englishMessage, caption, showCancel, Localizer.Str("Don't ask me again for this picture."), "")
            F.ShowDialog()
            ' The don't-ask choice is passed back whatever button was pressed.
            doNotAskAgain = F.DoNotTellAgain
            If F.UserResponse = DialogResult.Cancel Then
                ' Cancel sets ProgressCancel and calls CheckCancel before any answer is returned.
                ProgressCancel = True : CheckCancel()
            End If
            result = F.UserResponse = DialogResult.Yes
            F.Close()
        End Using
        Return result

    End Function



    Public Function Overflows() As Boolean
        'does any body frame overflow?
        Return BodyFrames.Any(Function(bodyFrame As IDTextFrame) bodyFrame.Overflows)
    End Function

    Public Sub DeleteColBalanceFrame()
        If IsNothing(m_ColumnBalanceFrame) = False Then
            ' The frame is kept only on the document's last page and only while no body frame
            ' overflows.
            If Overflows() OrElse m_Pg.Name <> m_IdDoc.Pages.LastItem.Name Then
                m_ColumnBalanceFrame.Delete() : m_ColumnBalanceFrame = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' This function either shortens the top of the script or notes and text on a page so that they are
    ''' three adjacent short columns at the bottom of the script proper and a short, one column set of notes across the top.
    ''' </summary>
    Public Sub CreateColBalanceFrame()
        Dim Fgb(3) As Double, FOkFrame As Boolean = True

        If PageIsEmpty() Then Exit Sub
        If Overflows() Then
            'We don't want a colbalance text frame if the last page already overflows--we would never be creating too much text
            MsgBox(Localizer.Str("It appears that a line will not fit within a column on the last page"))
            Exit Sub
        End If
        ' The last body frame must not thread on, or text would flow past this page instead of
        ' overflowing here.
        If IsNothing(m_BodyFrames.Last.NextTextFrame) = False Then
            Throw New InvalidPADataException(
                String.Format("The last body frame on page {0} is linked to another textframe. It should not be.", m_Pg.Name),
                String.Format(Localizer.Str("The last body frame on page {0} is linked to another textframe. It should not be."), m_Pg.Name))
        End If

        If IsNothing(m_ColumnBalanceFrame) = False Then m_ColumnBalanceFrame.Delete()

        m_ColumnBalanceFrame = m_Pg.TextFrames.IDAdd
        m_ColumnBalanceFrame.ParentStory.AppliedParagraphStyle = m_IdDoc.ParagraphStyles.IDItem("default")
        SetStoryDirection(m_ColumnBalanceFrame, m_docPrefs)
        m_ColumnBalanceFrame.Label = "ColumnBalance"
        m_ColumnBalanceFrame.TextFramePreferences.TextColumnCount = 1
        IDUtilities.MySetTextWrapType(m_ColumnBalanceFrame, "idBoundingBoxTextWrap") 'Progress #5
        ' The top wrap offset keeps body text a little more than one descender clear of the frame.
        m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = New Object() {Str(m_docPrefs.DescenderHeight * 1.1), "0", "0", "0"} 'bug #176
        m_ColumnBalanceFrame.SendToBack()

        ' The frame spans the margins from the top margin down to the bottom margin or to the note
        ' frame top.
        If NoteFrameIsNotPageWide(m_docPrefs) Then
            Fgb(2) = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom 'the drop shadow looks a little silly in ID if we go all the way to the bottom of the page
        Else
            Fgb(2) = m_NoteFrame.IDGeometricBounds(0)
        End If

        Fgb(0) = m_Pg.MarginPreferences.Top
        AdjustGbLeftRightMargins(m_Pg, Fgb, m_docPrefs.RTL)

        m_ColumnBalanceFrame.GeometricBounds = Fgb

        While Overflows()

            If FOkFrame = False Then Throw New InvalidPADataException(
                  String.Format("There's something strange with page {0}. You could try deleting this page or creating the entire document again.", m_Pg.Name),
                  String.Format(Localizer.Str("There's something strange with page {0}. You could try deleting this page or creating the entire document again."), m_Pg.Name))


            ' The top wrap offset has pushed past the bottom, so the wrap is zeroed and the frame
            ' reduced to 0.001 inch tall. Any further overflow raises the error above.
            If Fgb(0) + IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0) > Fgb(2) Then
                'This value can't go this low for some reason so we have to shorten the NoteFrame
                m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = New Object() {"0", "0", "0", "0"} 'There seems to be a strange glitch where the TextWrapOffset must be set to zero in order to be set to the original value. If not, then there is an error
                Fgb(0) = Fgb(2) + ConvertUnits(0.001, MeasuringUnits.MuInches, MeasuringUnits.MuPoints, 2, m_CommonDoc.IdDoc)
                FOkFrame = False

            Else

                ' Each pass halves the frame's height from the top. For example, a top of 36 and a
                ' bottom of 600 become 318, then 459.
                Fgb(0) = Fgb(2) - (Fgb(2) - Fgb(0)) / 2
            End If
            m_ColumnBalanceFrame.GeometricBounds = Fgb

        End While

        If FOkFrame Then 'Overflow on text that's on its own page--better to leave it like this. Just making the NoteFrame bigger.
            ' The frame then grows upward one body line at a time until text overflows or the top
            ' passes 0. It then steps back one line to the last fit.
            While Overflows() = False AndAlso Fgb(0) >= 0
                Fgb(0) = Fgb(0) - m_docPrefs.BodyLineSize
                m_ColumnBalanceFrame.GeometricBounds = Fgb
            End While
            Fgb(0) = Fgb(0) + m_docPrefs.BodyLineSize
        End If
        m_ColumnBalanceFrame.GeometricBounds = Fgb

        ApplyObjectStyleToObject(m_IdDoc, m_ColumnBalanceFrame, "ColumnBalanceFrame", False, False, False)
        ' Shifting the columns moves where text ends, so the rules must be rebuilt.
        NeedToRecalculateGutterRule = True 'overflow sometimes pushes down the next gutter rule. 

    End Sub


    Public Function PageIsEmpty() As Boolean
        If TextFrameIsEmpty(M_IntroFrame) = False Then Return False

        ' The page counts as empty only if the intro, every body frame and the figure list are all
        ' empty.
        If BodyFrames.Any(Function(bodyFrame As IDTextFrame) TextFrameIsEmpty(bodyFrame) = False) Then Return False

        If m_figImages.Any Then Return False 'we're ignoring textframes that are empty on this page for our purposes of evaluation
        Return True
    End Function

    Private Function IntroCompletelyFillsPage() As Boolean

        If IsNothing(M_IntroFrame) Then Return False

        For Each bodyFrame In BodyFrames
            ' A body frame holding only a single vbCr still counts as empty; a missing body frame
            ' makes this False.
            If IsNothing(bodyFrame) OrElse
                (Len(bodyFrame.Contents) > 0 AndAlso CBool(bodyFrame.Contents <> vbCr) = True) Then Return False
        Next

        Return True
    End Function


End Class
End Namespace
