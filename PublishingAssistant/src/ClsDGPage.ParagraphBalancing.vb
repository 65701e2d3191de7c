' Aligns the two columns of a diglot page so that matching chapters or verse paragraphs start on
' the same baseline. Each balancing pass first strips earlier spacer paragraphs from both body
' frames and re-gathers verse points. It then pairs primary and secondary points, either by
' chapter or by verse paragraph after MatchCommonVerseParas has trimmed both lists. For each pair
' whose baselines differ, LineUpTSRs puts a spacer paragraph above the higher one (or moves a
' frame edge) and re-gathers points. Frames can also be shortened so that unmatched material flows
' to the next page.
Imports InDesign
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities.IDUtilities
Imports PublishingAssistant.Utilities.MathUtilities
Imports PublishingAssistant.Utilities.StringUtilities
Imports PublishingAssistant.Utilities.ListUtilities
Imports PublishingAssistant.Utilities.UnitUtilities
Imports SIL.Scripture

Namespace PublishingAssistant

Partial Public Class ClsDGPage
    Inherits ClsPageBase

    ''' <summary>
    ''' Returns the spacer paragraphs it inserted. Chapters are found by paragraph style ("c",
    ''' "c_Diglot") when both columns centre them, and by character style otherwise. Processing
    ''' stops at the first chapter that appears in only one column (pushed to the next page) or at
    ''' the first pair with different chapter numbers.
    ''' </summary>
    Private Function BalanceChaptersOnPage() As List(Of Paragraph)
        Dim Result As New List(Of Paragraph)
        Dim r As Integer

        ' Spacers from an earlier pass are removed first so that the baselines measured below
        ' reflect the unadjusted text.
        RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary)
        RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary)

        GatherVersePointsOnPage()

        Dim PrimaryChaptersOnPage As List(Of DGVersePoint)
        Dim SecondaryChaptersOnPage As List(Of DGVersePoint)
        If BothColsHaveCenteredChapters() Then
            PrimaryChaptersOnPage = FindChapterParaStyle(m_BodyFrame_Primary, m_VersePoints_Primary, "c")
            SecondaryChaptersOnPage = FindChapterParaStyle(m_BodyFrame_Secondary, m_VersePoints_Secondary, "c_Diglot")
        Else
            PrimaryChaptersOnPage = FindChapterCharStyle(m_VersePoints_Primary)
            SecondaryChaptersOnPage = FindChapterCharStyle(m_VersePoints_Secondary)
        End If

        ' With no chapter in one column, the only adjustment made is for a column holding no verse
        ' points at all. When the other column ends in a style beginning with "i", the column that
        ' has verses is cut off just below its last "i" paragraph before the first verse. If there
        ' is no such paragraph, its frame height is set to 0.01.
        If PrimaryChaptersOnPage.Count = 0 OrElse SecondaryChaptersOnPage.Count = 0 Then
            'One of the cols is not have any chapters on the page? cannot be page fit
            'more complex algorithm which allows the bodyTextFrames to grow or put space in other direction to make pages fit

            If Not m_VersePoints_Primary.Any AndAlso m_VersePoints_Secondary.Any Then
                'one col or the other is empty
                'if either bodyframe ends with a list item then make sure they end part way down the page.
                If Left(m_BodyFrame_Primary.Paragraphs.LastItem.AppliedParagraphStyle.Name, 1) = "i" Then
                    Dim LastPara As Paragraph = FindPreviousIntroPara(m_BodyFrame_Secondary, m_VersePoints_Secondary.First.HiddenText)
                    If LastPara Is Nothing Then
                        SetFrameHeight(m_BodyFrame_Secondary, 0.01)
                    Else
                        SetFrameBottom(m_BodyFrame_Secondary, GetBaseline(LastPara.Lines.LastItem) + LastPara.Lines.LastItem.descent)
                    End If
                End If

                Return Result
            ElseIf m_VersePoints_Primary.Any AndAlso Not m_VersePoints_Secondary.Any Then
                If Left(m_BodyFrame_Secondary.Paragraphs.LastItem.AppliedParagraphStyle.Name, 1) = "i" Then
                    Dim LastPara As Paragraph = FindPreviousIntroPara(m_BodyFrame_Primary, m_VersePoints_Primary.First.HiddenText)
                    If LastPara Is Nothing Then
                        SetFrameHeight(m_BodyFrame_Primary, 0.01)
                    Else
                        SetFrameBottom(m_BodyFrame_Primary, GetBaseline(LastPara.Lines.LastItem) + LastPara.Lines.LastItem.descent)
                    End If
                End If

                Return Result
            End If

        End If

        ' A chapter found only in the secondary column, while the primary's first verse maps to
        ' that same chapter number, means the primary chapter began earlier. No alignment is
        ' possible, so the method throws.
        If Not PrimaryChaptersOnPage.Any AndAlso SecondaryChaptersOnPage.Any Then
            If m_VersePoints_Primary.Any Then
                If m_VersePoints_Primary.First.ChapterInOtherColVersification = SecondaryChaptersOnPage.First.Chapter Then
                    Throw New InvalidPADataException(String.Format("It appears that primary chapter {0} starts on a previous page. This page cannot be adjusted.", SecondaryChaptersOnPage.First.Chapter),
                                                     String.Format(NetLoc.Localizer.Str("It appears that primary chapter {0} starts on a previous page. This page cannot be adjusted.", "", "", ""),
                                                                   SecondaryChaptersOnPage.First.Chapter))

                End If
            End If
        ElseIf PrimaryChaptersOnPage.Any AndAlso Not SecondaryChaptersOnPage.Any Then
            If m_VersePoints_Secondary.Any Then
                If m_VersePoints_Secondary.First.ChapterInOtherColVersification = PrimaryChaptersOnPage.First.Chapter Then
                    Throw New InvalidPADataException(String.Format("It appears that secondary chapter {0} starts on a previous page. This page cannot be adjusted.", PrimaryChaptersOnPage.First.Chapter),
                                                     String.Format(NetLoc.Localizer.Str("It appears that secondary chapter {0} starts on a previous page. This page cannot be adjusted.", "", "", ""),
                                                                   PrimaryChaptersOnPage.First.Chapter))
                End If
            End If
        End If

        ' Loops up to the larger count. For example, with 3 primary chapters and 2 secondary
        ' chapters, r=2 reaches the branch that pushes primary chapter index 2 to the next page
        ' and returns.
        For r = 0 To CInt(IIf(PrimaryChaptersOnPage.Count > SecondaryChaptersOnPage.Count, PrimaryChaptersOnPage.Count, SecondaryChaptersOnPage.Count)) - 1
            If r >= PrimaryChaptersOnPage.Count Then
                PushChapToNextPage(SecondaryChaptersOnPage(r))
                Return Result
            ElseIf r >= SecondaryChaptersOnPage.Count Then
                PushChapToNextPage(PrimaryChaptersOnPage(r))
                Return Result
            ElseIf PrimaryChaptersOnPage(r).Chapter <> SecondaryChaptersOnPage(r).Chapter Then
                'if this tsr does not line up with the corresponding tsr in the other column,
                'this diglot is hopelessly bassackwards.  Abort!
                Return Result
            ElseIf Not DoubleEquals(UnitUtilities.ConvertUnits(BLine(PrimaryChaptersOnPage(r).HiddenText), MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc),
                                    UnitUtilities.ConvertUnits(BLine(SecondaryChaptersOnPage(r).HiddenText), MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc), 1) Then
                'add space above the paragraph which is too high
                Dim p As Paragraph = LineUpTSRs(PrimaryChaptersOnPage(r).HiddenText, SecondaryChaptersOnPage(r).HiddenText, True)
                ' LineUpTSRs returns Nothing when it moved a frame edge instead of inserting a
                ' paragraph, or when the baselines were already equal.
                If Not IsNothing(p) Then
                    Result.Add(p)
                End If
            End If
        Next

        Return Result
    End Function


    ''' <summary>
    ''' Makes a chapter start on the next page by raising the bottom of its frame above it. If
    ''' headings are kept with the chapter (FindStartOfSection), the bottom goes to the first
    ''' heading's baseline so that the headings move too.
    ''' </summary>
    Private Sub PushChapToNextPage(vpt As DGVersePoint)
        Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(vpt.HiddenText)

        ' A chapter whose text is not in a frame cannot be pushed, so nothing changes.
        If IsNothing(tf) Then Exit Sub


        Dim para As Paragraph = FindStartOfSection(vpt.HiddenText.Paragraphs.FirstItem)
        If Not IsNothing(para) Then
            SetFrameBottom(tf, para.Baseline)
            Exit Sub
        End If

        para = vpt.HiddenText.Paragraphs.FirstItem
        Dim PrevPara As Paragraph = GetPreviousParagraphInFrame(para, tf)

        ' With a previous paragraph, the bottom goes halfway between the two baselines; for
        ' example, 300 and 312 give 306. With none, it goes half the paragraph's leading
        ' (converted from points) above the first baseline.
        Dim bl As Double
        If IsNothing(PrevPara) Then
            bl = GetBaseline(para.Lines.IDFirst) - UnitUtilities.ConvertUnits(ParaLeading(para), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) / 2
        Else
            bl = (GetBaseline(para.Lines.FirstItem) + GetBaseline(PrevPara.Lines.LastItem)) / 2.0
        End If

        SetFrameBottom(tf, bl)

    End Sub

    ''' <summary>
    ''' Verse-paragraph version of BalanceChaptersOnPage. It returns the spacer paragraphs it
    ''' inserted and falls back to chapter balancing when no common verse paragraphs remain.
    ''' </summary>
    Private Function BalanceParagraphsOnPage() As List(Of InDesign.Paragraph)
        Dim Result As New List(Of Paragraph)
        Dim r As Integer

        RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary)
        RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary)

        GatherVersePointsOnPage()

        Dim primaries As List(Of DGVersePoint) = FindVerseParas(m_VersePoints_Primary)
        Dim secondaries As List(Of DGVersePoint) = FindVerseParas(m_VersePoints_Secondary)
        ' After this call both lists have the same length, and entry r of each refers to the same
        ' chapter and first verse in the other column's versification.
        MatchCommonVerseParas(primaries, secondaries)


        ' Because both lists have equal length here, this branch means both are empty. The
        ' empty-column handling matches BalanceChaptersOnPage. When both columns still have verse
        ' points, execution falls through to the n = 0 fallback.
        If primaries.Count = 0 OrElse secondaries.Count = 0 Then
            'One of the cols is not have any chapters on the page? cannot be page fit
            'more complex algorithm which allows the bodyTextFrames to grow or put space in other direction to make pages fit

            If Not m_VersePoints_Primary.Any AndAlso m_VersePoints_Secondary.Any Then
                'one col or the other is empty
                'if either bodyframe ends with a list item then make sure they end part way down the page.
                If Left(m_BodyFrame_Primary.Paragraphs.LastItem.AppliedParagraphStyle.Name, 1) = "i" Then
                    Dim LastPara As Paragraph = FindPreviousIntroPara(m_BodyFrame_Secondary, m_VersePoints_Secondary.First.HiddenText)
                    If LastPara Is Nothing Then
                        SetFrameHeight(m_BodyFrame_Secondary, 0.01)
                    Else
                        SetFrameBottom(m_BodyFrame_Secondary, GetBaseline(LastPara.Lines.LastItem) + LastPara.Lines.LastItem.descent)
                    End If
                End If

                Return Result
            ElseIf m_VersePoints_Primary.Any AndAlso Not m_VersePoints_Secondary.Any Then
                If Left(m_BodyFrame_Secondary.Paragraphs.LastItem.AppliedParagraphStyle.Name, 1) = "i" Then
                    Dim LastPara As Paragraph = FindPreviousIntroPara(m_BodyFrame_Primary, m_VersePoints_Primary.First.HiddenText)
                    If LastPara Is Nothing Then
                        SetFrameHeight(m_BodyFrame_Primary, 0.01)
                    Else
                        SetFrameBottom(m_BodyFrame_Primary, GetBaseline(LastPara.Lines.LastItem) + LastPara.Lines.LastItem.descent)
                    End If
                End If

                Return Result
            End If

        End If

        Dim n As Integer
        If primaries.Count > secondaries.Count Then
            n = primaries.Count
        Else
            n = secondaries.Count
        End If

        ' This runs when both columns contain verse points but no common verse paragraphs remain.
        If n = 0 Then
            'if diglot only has centered chapters then primaries.Count and secondaries.Count will be zero
            Return BalanceChaptersOnPage()
        End If

        For r = 0 To n - 1
            ' Pairs are processed in order, and the first pair that does not correspond ends the
            ' loop. Earlier pairs keep their spacers.
            If primaries(r).FirstVerse <> secondaries(r).FirstVerseInOtherColVersification OrElse
               primaries(r).Chapter <> secondaries(r).ChapterInOtherColVersification Then
                Exit For
            End If
            Dim pg1 As InDesign.Page = IDUtilities.MyParentPage(primaries(r).HiddenText)
            If IsNothing(pg1) Then Return Result
            Dim pg2 As InDesign.Page = IDUtilities.MyParentPage(secondaries(r).HiddenText)
            If IsNothing(pg2) Then Return Result
            ' Pairs whose anchors sit on different pages, or outside any page, end the pass:
            ' spacers inserted so far are returned and no later pair is aligned.
            If pg1.Name <> pg2.Name Then Return Result

            If Not DoubleEquals(UnitUtilities.ConvertUnits(BLine(primaries(r).HiddenText), MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc),
                                    UnitUtilities.ConvertUnits(BLine(secondaries(r).HiddenText), MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc), 1) Then

                'add space above the paragraph which is too high
                Dim p As Paragraph = LineUpTSRs(primaries(r).HiddenText, secondaries(r).HiddenText, True)
                If Not IsNothing(p) Then
                    Result.Add(p)
                End If
            End If
        Next

        Return Result
    End Function


    ''' <summary>
    ''' Trims both lists in place in three stages. First, primaries with no matching secondary (same
    ''' chapter and first verse through the versification mapping) are dropped. Second, secondaries
    ''' with no match among the remaining primaries are dropped. Third, the lists are walked in step
    ''' and out-of-order entries are removed.
    ''' </summary>
    Private Sub MatchCommonVerseParas(dgPrimaryParas As List(Of DGVersePoint), dgSecondaryParas As List(Of DGVersePoint))
        'remove extra paras from both primary and secondary lists until corresponding chapter:verse tsr pairs face each other
        'remove extra from end:
        Dim found As Boolean
        Dim r As Integer

        For Each p In ListReverse(dgPrimaryParas)
            found = False
            For Each s In dgSecondaryParas
                If p.Chapter = s.ChapterInOtherColVersification AndAlso
                   p.FirstVerse = s.FirstVerseInOtherColVersification Then
                    'we will keep this pair so skip over the rest of the match condition
                    If m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads AndAlso
                       (p.FirstVerse <> 1 OrElse s.FirstVerse <> 1) AndAlso
                       (FindStartOfSection(p.HiddenText.Paragraphs.FirstItem) Is Nothing OrElse FindStartOfSection(s.HiddenText.Paragraphs.FirstItem) Is Nothing) Then
                    Else
                        found = True
                        Exit For
                    End If
                End If
            Next
            If found = True Then
                'don't touch this pair
            Else
                dgPrimaryParas.Remove(p)
            End If
        Next

        ' Unlike the first stage, this stage compares against the already-reduced primary list.
        For Each s In ListReverse(dgSecondaryParas)
            found = False
            For Each p In ListReverse(dgPrimaryParas)
                If s.Chapter = p.ChapterInOtherColVersification AndAlso
                   s.FirstVerse = p.FirstVerseInOtherColVersification Then
                    'we will keep this pair so skip over the rest of the match condition
                    If m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads AndAlso
                       (p.FirstVerse <> 1 OrElse s.FirstVerse <> 1) AndAlso
                       (FindStartOfSection(p.HiddenText.Paragraphs.FirstItem) Is Nothing OrElse FindStartOfSection(s.HiddenText.Paragraphs.FirstItem) Is Nothing) Then
                    Else
                        found = True
                        Exit For
                    End If
                End If
            Next
            If found = True Then
                'don't touch this pair
            Else
                dgSecondaryParas.Remove(s)
            End If
        Next

        ' Example: primaries [2:1, 2:5, 2:9] and secondaries [2:1, 2:9, 2:5]. At r=1, 2:5 faces
        ' 2:9. The look-ahead finds 2:9 at primaries(2), so primaries(1) is removed. r then
        ' becomes 2, and the tail trimming cuts secondaries to [2:1, 2:9].
        r = 0
        While r < dgPrimaryParas.Count AndAlso r < dgSecondaryParas.Count
            If dgPrimaryParas(r).FirstVerse = dgSecondaryParas(r).FirstVerseInOtherColVersification AndAlso
                   dgPrimaryParas(r).Chapter = dgSecondaryParas(r).ChapterInOtherColVersification Then
                'mismatched pair has already been sorted out
                r += 1
            Else
                'look ahead for matching pair.
                'if found, remove lines of lineup list until it aligns: otherwise remove the pair from both lineup lists.
                Dim i As Integer = 1
                Dim DoneRemoving As Boolean = False
                ' The search looks i entries ahead in each list for a partner of the other list's
                ' entry r. On success it deletes the i entries in front of that partner, which
                ' leaves index r as a matching pair.
                While i + r < dgPrimaryParas.Count OrElse i + r < dgSecondaryParas.Count
                    If i + r < dgPrimaryParas.Count AndAlso
                       dgPrimaryParas(i + r).FirstVerse = dgSecondaryParas(r).FirstVerseInOtherColVersification AndAlso
                       dgPrimaryParas(i + r).Chapter = dgSecondaryParas(r).ChapterInOtherColVersification Then
                        'found a match: remove all pairs from the punk column in front of the match
                        DoneRemoving = True
                        For j = 0 To i - 1
                            dgPrimaryParas.RemoveAt(r)
                        Next
                        Exit While
                    ElseIf i + r < dgSecondaryParas.Count AndAlso
                           dgPrimaryParas(r).FirstVerse = dgSecondaryParas(i + r).FirstVerseInOtherColVersification AndAlso
                           dgPrimaryParas(r).Chapter = dgSecondaryParas(i + r).ChapterInOtherColVersification Then
                        'found a match: remove all pairs from the punk column in front of the match
                        DoneRemoving = True
                        For j = 0 To i - 1
                            dgSecondaryParas.RemoveAt(r)
                        Next
                        Exit While
                    End If
                    i += 1
                End While
                ' If no partner exists in either list, everything from r onward is discarded by
                ' the trimming loops below.
                If DoneRemoving Then
                    r += 1
                Else
                    'we're done removing mismatched pairs: don't increment r, the index is pointing at the next item up from the one we just removed
                    Exit While
                End If
            End If

        End While


        'remove all extra paras in either list
        While r < dgPrimaryParas.Count
            dgPrimaryParas.RemoveAt(r)
        End While

        While r < dgSecondaryParas.Count
            dgSecondaryParas.RemoveAt(r)
        End While

    End Sub

    ''' <summary>
    ''' Walks backwards from the paragraph holding tsr and returns the nearest earlier paragraph in
    ''' the frame whose style name starts with "i". The tsr's own paragraph is not tested. Returns
    ''' Nothing once the frame's first paragraph is reached.
    ''' </summary>
    Private Shared Function FindPreviousIntroPara(tf As IDTextFrame, tsr As InDesign.TextStyleRange) As Paragraph
        Dim p As Paragraphs = tf.Paragraphs
        Dim pp As Paragraph = tsr.Paragraphs.FirstItem
        While True
            If p.Item(1).Index = pp.Index Then
                'reached top of page without finding an i paragraphstyle
                Return Nothing
            Else
                pp = p.PreviousItem(pp)

                If Left(pp.AppliedParagraphStyle.name, 1) = "i" Then Return pp
            End If
        End While
    End Function

    ''' <summary>
    ''' A larger baseline value is lower on the page, so the paragraph of the other range (the
    ''' higher one) gets space equal to the difference. Equal baselines insert nothing. Verse points
    ''' are always re-gathered because an insertion moves the text below it.
    ''' </summary>
    Private Function LineUpTSRs(ByVal tsr1 As InDesign.TextStyleRange, tsr2 As InDesign.TextStyleRange, useStartOfSection As Boolean) As InDesign.Paragraph
        Dim Result As InDesign.Paragraph = Nothing

        If BLine(tsr1) > BLine(tsr2) Then
            Result = AddSpaceAboveParagraph(tsr2.Paragraphs.FirstItem, (BLine(tsr1) - BLine(tsr2)), useStartOfSection)
        ElseIf BLine(tsr1) < BLine(tsr2) Then
            Result = AddSpaceAboveParagraph(tsr1.Paragraphs.FirstItem, (BLine(tsr2) - BLine(tsr1)), useStartOfSection)
        End If

        GatherVersePointsOnPage()
        Return Result
    End Function

    ''' <summary>
    ''' Adds roughly `amount` ruler units of space above p, or above its heading block when
    ''' useStartOfSection is set. Returns the spacer paragraph, or Nothing when a frame was moved or
    ''' the spacer was deleted.
    ''' </summary>
    Private Function AddSpaceAboveParagraph(p As Paragraph, amount As Double, useStartOfSection As Boolean) As Paragraph

        ' Only top-aligned frames are handled. Other vertical justification settings throw an
        ' exception naming the page.
        If IDUtilities.MyParentTextFrame(p).TextFramePreferences.VerticalJustification <> idVerticalJustification.idTopAlign Then
            Dim PageName As String = IDUtilities.MyParentPage(p).Name
            Throw New InvalidPADataException(String.Format("Page ""{0}"" cannot be aligned because the textFrame is not set to vertically align to the top.", PageName),
                                             String.Format(NetLoc.Localizer.Str("Page ""{0}"" cannot be aligned because the textFrame is not set to vertically align to the top.", "", "", ""), PageName))
        End If

        Dim sipStart As Paragraph = Nothing
        If useStartOfSection Then sipStart = FindStartOfSection(p)
        If sipStart Is Nothing Then sipStart = p
        Dim ip As InDesign.InsertionPoint = sipStart.InsertionPoints.FirstItem
        Dim CurrentBaseLine As Double = IDUtilities.GetBaseline(ip)
        ' When the block already starts at the top of its frame, no spacer is inserted. Instead
        ' the top edge of the last frame holding p is moved down.
        Dim NeedFrameExpander As Boolean = (IDUtilities.MyParentTextFrame(sipStart).Paragraphs.FirstItem.index = sipStart.index)

        If NeedFrameExpander Then
            'end-of-page section with no vertical space to expand
            'check for an unthreaded space after the frame we want to expand. 
            'expand the frame into the available space and redo the lineup
            Dim last As IDTextFrame = p.IDParentTextFrames.Last()

            Dim gb As Object = last.GeometricBounds
            ' In InDesign GeometricBounds, index 0 is the top y value. Adding `amount` lowers the
            ' frame's top edge by that distance.
            gb(0) = gb(0) + amount
            last.GeometricBounds = gb

            Return Nothing

        Else

            ' Inserting a return at the block's first insertion point creates the spacer paragraph
            ' that precedes it. The spacer is given the document's first character style and the
            ' DiglotExtraSpace paragraph style.
            ip.Contents = vbCr
            Dim para As Paragraph = ip.Paragraphs.FirstItem
            IDUtilities.MyApplyCharacterStyle(para, m_IdDoc.CharacterStyles.FirstItem)
            MyApplyParagraphStyle(para, m_IdDoc.ParagraphStyles("DiglotExtraSpace"), True)
            ' Starting leading is half the amount in points, capped at 1; for example, 6 points of
            ' needed space gives 1. The error measured afterwards is then added to this leading.
            Dim aLead As Double = Math.Min(1, UnitUtilities.ConvertUnits(amount, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc) / 2)
            para.Leading = aLead
            Dim ActualAmount As Double = IDUtilities.GetBaseline(sipStart.InsertionPoints.FirstItem)
            ' Error is the target baseline (old baseline plus amount) minus the baseline after
            ' insertion. For example, an old baseline of 100, amount 6, and a new baseline of 104
            ' give an error of 2, which is added to the leading after conversion to points.
            Dim ResultError As Double = amount + CurrentBaseLine - ActualAmount

            If PrettyDarnClose(ResultError, 0) Then
                'good enough.
            ElseIf ResultError < 0 Then

                ' With Align to Grid on in the style, it is switched off for this paragraph only.
                ' A notice is shown once, governed by ErrorUtils.IsFirstTime. The spacer is kept
                ' and the method returns it.
                If sipStart.IDAppliedParagraphStyle.AlignToBaseline Then
                    sipStart.AlignToBaseline = False
                    If PtxUtils.ErrorUtils.IsFirstTime Then
                        Dim msg As String = String.Format("The paragraph style ""{0}"" has Align to Grid set to True. This makes diglot alignment difficult and is being disabled for at least one paragraph on page {1}.", sipStart.IDAppliedParagraphStyle.Name, IDUtilities.MyParentPage(sipStart).Name) & vbCrLf & vbCrLf & "When typesetting a diglot, it is usually better to set Align to Grid to None in all paragraph styles."
                        Dim localizedMsg As String = String.Format(NetLoc.Localizer.Str("The paragraph style ""{0}"" has Align to Grid set to True. This makes diglot alignment difficult and is being disabled for at least one paragraph on page {1}.", "", "", ""), sipStart.IDAppliedParagraphStyle.Name, IDUtilities.MyParentPage(sipStart).Name) & vbCrLf & vbCrLf & NetLoc.Localizer.Str("When typesetting a diglot, it is usually better to set Align to Grid to None in all paragraph styles.", "", "", "")
                        UI.TestableMessageBox(msg, localizedMsg, NetLoc.Localizer.Str("Diglot Alignment", "", "", ""), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
                    End If
                Else
                    ' Otherwise a debug failure is raised the first time this case occurs. The
                    ' spacer is deleted, so the method returns Nothing.
                    If PtxUtils.ErrorUtils.IsFirstTime Then
                        Trace.Fail("clsDGPage 1782")
                    End If
                    para.Delete()
                    para = Nothing
                End If
            Else
                para.Leading = aLead + UnitUtilities.ConvertUnits(ResultError, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc)
            End If

            Return para
        End If


    End Function

    ''' <summary>
    ''' Walks back from p over consecutive earlier paragraphs in the same frame whose style has
    ''' KeepWithNext above zero. It returns the earliest of them, or Nothing when the paragraph just
    ''' before p is not keep-with-next or p is first in its frame.
    ''' </summary>
    Private Shared Function FindStartOfSection(p As Paragraph) As Paragraph
        'find start of section

        Dim Result As Paragraph = Nothing
        Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(p)
        Dim pp As Paragraph = GetPreviousParagraphInFrame(p, tf)
        If IsNothing(pp) Then Return Nothing
        Dim pps As ParagraphStyle
        While Not IsNothing(pp)
            pps = pp.AppliedParagraphStyle
            If pps.KeepWithNext > 0 Then
                'this is a list heading - include it in the lineup
                Result = pp
            Else
                Exit While
            End If
            pp = GetPreviousParagraphInFrame(pp, tf)
        End While

        ' pp is Nothing here only if the walk reached the frame's first paragraph, which means
        ' Result was set at least once. If that paragraph is the first in its story, the next
        ' paragraph in the frame is returned instead.
        If IsNothing(pp) Then
            'top of this frame reached
            If Result.ParentStory.Paragraphs.FirstItem.index = Result.Index Then
                Result = GetNextParagraphInFrame(Result, tf)
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns Nothing at the first paragraph of the frame. Inside a table cell the walk is
    ''' confined to that cell and stops at its first paragraph.
    ''' </summary>
    Private Shared Function GetPreviousParagraphInFrame(para As Paragraph, tf As IDTextFrame) As Paragraph
        If tf.Paragraphs.IDFirst.Index = para.Index Then Return Nothing
        If TypeOf para.Parent Is Cell Then
            Dim c As Cell = para.Parent
            If c.Paragraphs.IDFirst.Index = para.Index Then Return Nothing
            Return c.Paragraphs.PreviousItem(para)
        End If
        Return tf.Paragraphs.PreviousItem(para)
    End Function

    ''' <summary>
    ''' Returns Nothing at the frame's last paragraph, otherwise the next paragraph of the frame.
    ''' </summary>
    Private Shared Function GetNextParagraphInFrame(para As Paragraph, tf As IDTextFrame) As Paragraph
        If tf.Paragraphs.IDLast.Index = para.Index Then Return Nothing
        Return tf.Paragraphs.NextItem(para)
    End Function


End Class
End Namespace
