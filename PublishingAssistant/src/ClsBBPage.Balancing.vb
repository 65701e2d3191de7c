' --------------------------------------------------------------------------------------------
#Region "// Option Statements"
#End Region
' --------------------------------------------------------------------------------------------

' --------------------------------------------------------------------------------------------
#Region "// Imports"

Imports System.Collections.Generic
Imports SIL.Extensions
Imports SIL.Linq
Imports System.Windows.Forms.Application
Imports PublishingAssistant.Utilities.IDUtilities
Imports PublishingAssistant.Utilities.MathUtilities
Imports PublishingAssistant.Utilities.UnitUtilities

#End Region
' --------------------------------------------------------------------------------------------

Namespace PublishingAssistant
Partial Public Class ClsBBPage
	Inherits ClsPageBase

#Region "Balance columns without changing notes"
	' ********************************************************************************
	' *                                                                              *
	' *  METHOD      : BalanceColsWithoutChangingNotes                               *
	' *  DATE        : 12/13/2014                                                    *
	' *  DESCRIPTION : Balance columns without changing notes or doing more complex  *
	' *                  adjustments.                                                *
	' *  INPUTS                                                                      *
	' *   Name         Description                                                   *
	' *   col1         Column 1 paragraph collection.                                *
	' *   col2         Column 2 paragraph collection.                                *
	' *   col1Save     Column 1 paragraph collection saved before changes are made.  *
	' *   col2Save     Column 2 paragraph collection saved before changes are made.  *
	' *  RETURNED                                                                    *
	' *   Name         Description                                                   *
	' *    True        Balancing was successful.                                     *
	' *    Otherwise   Either the balance failed or balancing was successful but     *
	' *                  previously unchanged notes have changed.                    *
	' *  MODULES CALLED   GetHighestOnPageOfNoteFrameOrFooterFrameOrFullWidthFigure- *
	' *                     AtPageBottom                                             *
	' *                   DetermineColDepths                                         *
	' *                   TryBalance                                                 *
	' *                   NotesHaveChanged                                           *
	' *                   ReinitColsIfNecessary                                      *
	' *                   BalanceDifferentlyIfPossible                               *
	' ********************************************************************************
	Private Function BalanceColsWithoutChangingNotes(ByRef byShrinking As Boolean, Optional ByVal oneBlankLineOk As Boolean = False, Optional ByRef col1 As PAColumn = Nothing, Optional ByRef col2 As PAColumn = Nothing, Optional ByRef col1Save As PAColumn = Nothing, Optional ByRef col2Save As PAColumn = Nothing, Optional ByRef shrinkAnd1LineWillSucceed As Boolean = False, Optional ByRef expandAnd1LineWillSucceed As Boolean = False) As Boolean
		Dim col1Bottom As Object = Nothing
		Dim col2Bottom As Object = Nothing

		' Success is False until some attempt reports balanced columns; only the final
		' spanned-paragraph check or a failed note verification sets it back to False.
		Dim success As Boolean = False
		Dim neededToRecalculateGutterRule As Boolean
		Dim needToVerifyNotes As Boolean = False
		Dim firstParaSpanned As SpannedPara = Nothing
		Dim pageColumnsBottom As Object
		Dim col1NextParaNum As Integer = -1
		Dim col2NextParaNum As Integer = -1
		Dim firstPgColSpansToColTwo As Boolean = False
		CheckCancel()
		' A page filled by its intro has nothing to balance, so it counts as success and no column
		' object is built or changed.
		If IntroCompletelyFillsPage() Then Return True

		' MAKE SURE THERE ISN''T A PAGE INTRO UNDER THE COLUMNS -->
		If Not (M_IntroFrame Is Nothing) Then If Not IntroFrameAtTop Then Return True

		' Caller-supplied columns are reused as they are. Otherwise col1 is built from the first
		' body frame, and col1Save is a second object over the same frame that keeps the initial
		' state for later restores.
		If col1 Is Nothing Then
			col1 = New PAColumn(m_BodyFrames.First(), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
		End If
		If col1Save Is Nothing Then
			col1Save = New PAColumn(m_BodyFrames.First(), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
			' When the page opens with a paragraph spanning both columns, it is wrapped so that
			' changes to the previous page's column can be detected and undone later.
			If col1Save.FirstParagraphSpansColumns Then firstParaSpanned = New SpannedPara(col1Save.ParasInColumn.First(), m_IdDoc, New BreakingChanges(m_DocPrefs), m_DocPrefs)
		End If

		If col2Save Is Nothing Then
			' With a single body frame, both columns are built over the first frame, so every
			' later column-2 operation acts on the same frame as column 1.
			If m_BodyFrames.Count = 1 Then
				' If the column 1 frame is the only body frame ... -->
				col2 = New PAColumn(m_BodyFrames.First(), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
				col2Save = New PAColumn(m_BodyFrames.First(), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
			Else
				col2 = New PAColumn(m_BodyFrames(1), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
				col2Save = New PAColumn(m_BodyFrames(1), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
			End If
		End If

		Dim skipFirstParaIfItSpans As Boolean = False
		Dim skipToNextLoop As Boolean = False
		Dim skipLastParaIfItSpans As Boolean = False

		'bt & col position is the top of the overflow line if last line is completely below line position.
		pageColumnsBottom = GetHighestOnPageOfNoteFrameOrFooterFrameOrFullWidthFigureAtPageBottom(Nothing)
		' The bottoms are measured once before the loop so the first TryBalance attempt compares
		' the current layout.
		DetermineColDepths(col1Bottom, col2Bottom)
		'this loop needed to insure working with available col depths, which may have changed if col is larger than another.
		Dim loopCount As Integer = CInt(IIf(byShrinking, 3, 1))
		Dim tryShrinkingLongestColFirst As Boolean = False
		For i = 1 To loopCount
			' Later passes start from column 1's initial state. col2 is swapped for the saved
			' object, so the working column-2 object from the failed pass is dropped.
			If i > 1 Then
				col1.ResetToInitialValues()
				col2 = col2Save
				col2.ResetToInitialValues()

				DetermineColDepths(col1Bottom, col2Bottom)

				' Pass 2 keeps shrinking only if column 1's baseline is greater than column 2's.
				' Otherwise byShrinking is cleared, which the caller also sees through ByRef. Pass
				' 3 then either expands after a longest-first pass or exits the loop, because
				' byShrinking is already False.
				If Not byShrinking Then
					Exit For
				ElseIf i = 2 AndAlso GetBaseline(col1Bottom) > GetBaseline(col2Bottom) Then
					tryShrinkingLongestColFirst = True
				Else
					byShrinking = False
				End If
			End If
			' j bounds the inner loop to 11 attempts: the exit test runs before the increment, so
			' the attempt made with j = 10 is the last one.
			Dim j As Integer = 0
			Do
				skipToNextLoop = False
				CheckCancel()

				' A column whose bottom cannot be measured ends balancing as a failure, without
				' restoring values.
				If IsNothing(col1Bottom) Then Return False
				If IsNothing(col2Bottom) Then Return False

				Dim shrinkExpandAtMinMaxLimits = True
				' shrinkExpandAtMinMaxLimits is ByRef and is reset by TryBalance. It comes back
				' True only when the chosen column could not shrink or expand any further.
				success = TryBalance(col1Bottom, col2Bottom, byShrinking, col1, col2, shrinkAnd1LineWillSucceed, expandAnd1LineWillSucceed, pageColumnsBottom, oneBlankLineOk, needToVerifyNotes, skipFirstParaIfItSpans, col1NextParaNum,
						  col2NextParaNum, firstParaSpanned, skipLastParaIfItSpans, shrinkExpandAtMinMaxLimits, tryShrinkingLongestColFirst)

				'try the other col if it's longer than what we would make it move to.
				Dim ignoreLimit = True
				' If the longer column could not be balanced, the other column is tried with
				' normal selection. ignoreLimit serves as that call's limit flag, so it stays True
				' only when the second call is skipped or also hits its limit.
				If Not success AndAlso tryShrinkingLongestColFirst Then
					success = TryBalance(col1Bottom, col2Bottom, byShrinking, col1, col2, shrinkAnd1LineWillSucceed, expandAnd1LineWillSucceed, pageColumnsBottom, oneBlankLineOk, needToVerifyNotes, skipFirstParaIfItSpans, col1NextParaNum,
							col2NextParaNum, firstParaSpanned, skipLastParaIfItSpans, ignoreLimit, False)
				End If

				' When both attempts are at their limits, the longest-first mode is dropped once
				' for a retry with normal selection. Without that mode there is nothing further to
				' vary, so the loop ends.
				If shrinkExpandAtMinMaxLimits AndAlso ignoreLimit Then
					'we've reached the max limit we can change para over notes.
					If tryShrinkingLongestColFirst Then
						tryShrinkingLongestColFirst = False
					Else
						Exit Do
					End If
				End If

				CheckCancel()
				If needToVerifyNotes Then
					Dim nothingLeftToTry As Boolean = False
					' Any mismatch in the note count cancels the success even if the columns
					' balanced, because balancing must not push notes off the page.
					If NotesHaveChanged(col2, nothingLeftToTry, col1Save, col2Save, firstParaSpanned, skipLastParaIfItSpans, skipFirstParaIfItSpans, skipToNextLoop, neededToRecalculateGutterRule, needToVerifyNotes) Then success = False
					' NotesHaveChanged has already restored both saved columns, so further
					' attempts would start from the original layout again.
					If nothingLeftToTry Then
						Exit Do
					End If
				End If

				If success Then Exit Do

				' Before the next attempt, the column objects are refreshed where needed and the
				' bottoms are measured again, so TryBalance works from the layout left by this
				' attempt.
				ReinitColsIfNecessary(col1, col2)

				DetermineColDepths(col1Bottom, col2Bottom)
				If j > 9 Then Exit Do
				j += 1
			Loop
			If success Then
				Exit For
			End If

		Next

		CheckCancel()
		' Even a balanced result is rejected when the spanning first paragraph has disturbed the
		' previous page's column. That paragraph is restored, and the outcome is left to
		' BalanceDifferentlyIfPossible.
		If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
			If firstParaSpanned.PrevPgColHasChanged() Then
				firstParaSpanned.ResetToInitialValues()
				success = False
			End If
		End If


		If Not success Then success = BalanceDifferentlyIfPossible(col1Bottom, col2Bottom, col1, col2, byShrinking, neededToRecalculateGutterRule, col1Save, col2Save, shrinkAnd1LineWillSucceed,
													expandAnd1LineWillSucceed, oneBlankLineOk, success)

		CheckCancel()
		' neededToRecalculateGutterRule is set here only by NotesHaveChanged after it has restored
		' both saved columns. Otherwise the successful state is committed, including changes that
		' span into the previous page.
		If Not neededToRecalculateGutterRule Then
			'only update previous page if we aren't shrinking/expanding col 1.
			'  restore the column 1 paragraphs to their initial values if
			'  the column balance failed.

			If (m_DocPrefs.NumberOfColumns = 2 AndAlso m_BodyFrames.Count = 2 AndAlso
				Not (String.IsNullOrWhiteSpace(m_BodyFrames.First.IDContents)) AndAlso Not (String.IsNullOrWhiteSpace(m_BodyFrames(1).IDContents))) Then

				' firstPgColSpansToColTwo is True when column 1's last paragraph is the same
				' paragraph as column 2's first, meaning it runs on across the gutter, and either
				' side of it changed. Both columns receive it so the shared paragraph is committed
				' consistently.
				If col2.FirstParagraph Is Nothing Then
					firstPgColSpansToColTwo = False
				Else
					firstPgColSpansToColTwo = (col1.LastParagraph.Index = col2.FirstParagraph.Index AndAlso (col1.LastParagraphChanged OrElse col2.FirstParagraphChanged))
					col2.ResetToSuccessfulValues(firstPgColSpansToColTwo)
				End If
			End If


			col1.ResetToSuccessfulValues(False, firstPgColSpansToColTwo)
		Else
			'first page cols had grown and changed, but they fill the absolute page bottom.
			If (m_DocPrefs.NumberOfColumns = 2 AndAlso m_BodyFrames.Count = 2 AndAlso
				Not (String.IsNullOrWhiteSpace(m_BodyFrames.First.IDContents)) AndAlso Not (String.IsNullOrWhiteSpace(m_BodyFrames(1).IDContents))) Then
				' In this branch, no flag about a shared paragraph is passed to either column.
				col2.ResetToSuccessfulValues()
			End If
			col1.ResetToSuccessfulValues()
		End If

		' A changed first hidden chapter is not stored in the saved columns, so the previous
		' page's header or footer is refreshed after success. This happens only when verses are
		' shown on this page's side.
		If success AndAlso AppSettings.UpdateHeaderOnValidate Then

			'not saving the initial first chp of page in col, this isn't copied with the save function.
			'So after a failed attempt, need to always do a forced update of initial first chp of page in col.
			If m_DocPrefs.ShowingHeaderFooterVerses(True, m_Pg.Side) AndAlso Not firstParaSpanned Is Nothing AndAlso firstParaSpanned.FirstHiddenChapterOnPageHasChanged Then _
					UpdateHeaderFooterPrevPage()
		End If


		Return success
	End Function
	''' <summary>
	''' Returns True when the number of notes gathered from the page differs from
	''' m_NotesReferencedInBodyFrames. Each call takes at most one recovery step, chosen in order:
	''' restore the spanning first paragraph, then restore column 2 and skip its spanning last
	''' paragraph, then restore both columns and report that nothing is left to try.
	''' </summary>
	Private Function NotesHaveChanged(col2 As PAColumn, ByRef nothingLeftToTry As Boolean, col1Save As PAColumn, col2Save As PAColumn,
								firstParaSpanned As SpannedPara, ByRef skipLastParaIfItSpans As Boolean, ByRef skipFirstParaIfItSpans As Boolean,
								ByRef skipToNextLoop As Boolean, ByRef colsWereReset As Boolean, ByRef needToVerifyNotes As Boolean) As Boolean
		Dim currentPageNotes As List(Of NoteInfo) = Nothing
		GatherNotesOnPage(currentPageNotes, "")

		'now need to make sure notes haven't lost any onscreen information.
		If m_NotesReferencedInBodyFrames.Count <> currentPageNotes.Count Then
			SetNoteFrameErrorStatus(True)
			' Application.DoEvents lets pending window messages run, so the error status can be
			' shown while balancing continues.
			Application.DoEvents()

			If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
				' Undoing the spanning first paragraph is tried first, and only when it affected
				' the previous page or holds notes itself. Setting skipFirstParaIfItSpans keeps
				' later Shrink and Expand calls from adjusting it again.
				If firstParaSpanned.PrevPgColHasChanged OrElse ParaContainsNotes(firstParaSpanned.FirstParagraph.Par) Then
					'try again, the first para type has changed to see if it would fix problem.
					firstParaSpanned.ResetToInitialValues()
					skipFirstParaIfItSpans = True
					skipToNextLoop = True
				End If
			End If

			' Only with two body frames is column 2's changed spanning last paragraph a candidate.
			' Restoring col2Save and skipping that paragraph clears the error status, because the
			' next attempt starts over.
			If Not skipToNextLoop AndAlso m_BodyFrames.Count > 1 Then
				'   Fixing these errors happens in a cascading fashion.  The first case is when the last para is spanned and changed
				'  and the column depths are not equal when an overflow error appears.
				If col2.LastParagraphSpansColumns AndAlso col2.LastParagraphChanged AndAlso Not skipLastParaIfItSpans Then

					col2Save.ResetToInitialValues()
					skipLastParaIfItSpans = True
					SetNoteFrameErrorStatus(False)
					skipToNextLoop = True
				End If
			End If

			If Not skipToNextLoop Then
				' As the last step, both saved columns are restored. colsWereReset tells the
				' caller to commit the saved values without the shared-paragraph handling.
				col1Save.ResetToInitialValues()
				col2Save.ResetToInitialValues()
				colsWereReset = True
				SetNoteFrameErrorStatus(False)
                nothingLeftToTry = True
            End If

			Return True
		End If
        ' Matching counts mean the notes are intact, so no further check is needed until another
        ' change sets the flag again.
        needToVerifyNotes = False
        Return False
    End Function
    Private Function BalanceDifferentlyIfPossible(col1Bottom As Object, col2Bottom As Object, ByRef col1 As PAColumn, ByRef col2 As PAColumn, byShrinking As Boolean, ByRef colsWereReset As Boolean, ByRef col1Save As PAColumn, ByRef col2Save As PAColumn,
										   ByRef shrinkAnd1LineWillSucceed As Boolean, ByRef expandAnd1LineWillSucceed As Boolean, oneBlankLineOK As Boolean, success As Boolean) As Boolean

        Return False

    End Function
	Private Function TryBalance(col1Bottom As Object, col2Bottom As Object, byShrinking As Boolean, col1 As PAColumn, col2 As PAColumn, ByRef shrinkAnd1LineWillSucceed As Boolean, ByRef expandAnd1LineWillSucceed As Boolean, pageColumnsBottom As Object, oneBlankLineOK As Boolean,
								ByRef needToVerifyNotes As Boolean, ByRef skipFirstParaIfItSpans As Boolean, ByRef col1NextParaNum As Integer, ByRef col2NextParaNum As Integer, firstParaSpanned As SpannedPara, skipLastParaIfItSpans As Boolean,
								ByRef shrinkExpandAtMinMaxLimits As Boolean, tryShrinkingLongestColFirst As Boolean) As Boolean
		' In a two-column layout where the baselines differ by a full line or more, these
		' tolerances and wrapOffset keep their zero defaults for the later balance test.
		Dim lineTolerance, wrapOffset As Double
		Dim balanced As Boolean = False
		Dim oneLineTolerance As Double = 0
		shrinkExpandAtMinMaxLimits = False
		Dim lowerColBottom As Object
		' With one column, the page is balanced when a column-balance frame exists or less than
		' one body line remains between column 1's last baseline and the top of the bottom object
		' minus its wrap offset.
		If m_DocPrefs.NumberOfColumns = 1 Then
			wrapOffset = IDUtilities.MyTextWrapOffset(pageColumnsBottom.TextWrapPreferences.TextWrapOffset)(0)
			lineTolerance = m_DocPrefs.BodyLineSize
			If Not m_ColumnBalanceFrame Is Nothing OrElse Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0) - wrapOffset - GetBaseline(col1Bottom) < m_DocPrefs.BodyLineSize Then balanced = True
		Else
			' Two columns count only if their last baselines lie within 0.98 of a body line. Only
			' then is the lower column compared with the bottom limit.
			If DoubleEquals(GetBaseline(col1Bottom), GetBaseline(col2Bottom), m_DocPrefs.BodyLineSize * 0.98) Then
				' Example with a 12 pt line: baselines at 500 and 510 are within 11.76, so 510 is
				' compared with the limit. A limit of 520 is within 12 and counts as balanced. A
				' limit of 527 fails the 12 pt test but passes the 18 pt one, so the matching
				' one-line flag is set.
				If oneBlankLineOK Then
					lineTolerance = m_DocPrefs.BodyLineSize * 1.5
				Else
					lineTolerance = m_DocPrefs.BodyLineSize
					oneLineTolerance = m_DocPrefs.BodyLineSize * 1.5
				End If
				If GetBaseline(col1Bottom) < GetBaseline(col2Bottom) Then
					lowerColBottom = col2Bottom
				Else
					lowerColBottom = col1Bottom
				End If
				wrapOffset = IDUtilities.MyTextWrapOffset(pageColumnsBottom.TextWrapPreferences.TextWrapOffset)(0)
				If Not m_ColumnBalanceFrame Is Nothing OrElse DoubleEquals(GetBaseline(lowerColBottom), Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0) - wrapOffset, lineTolerance) Then balanced = True
				If oneLineTolerance > 0 AndAlso Not balanced Then
					If Not m_ColumnBalanceFrame Is Nothing OrElse DoubleEquals(GetBaseline(lowerColBottom), Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0) - wrapOffset, oneLineTolerance) Then
						If byShrinking Then
							shrinkAnd1LineWillSucceed = True
						Else
							expandAnd1LineWillSucceed = True
						End If
					End If
				End If
			End If
		End If

		' Each unbalanced attempt marks the notes for verification, because the Shrink and Expand
		' calls below change the text flow.
		If Not balanced Then
			needToRecalculateGutterRule = True
			needToVerifyNotes = True
			Dim col2Frame As IDTextFrame = Nothing
			If m_BodyFrames.Count > 1 Then col2Frame = m_BodyFrames(1)
			' Empty body frames, or a single column whose next line would already pass the limit,
			' are reported as balanced because no adjustment can help.
			If (TextFrameIsEmpty(m_BodyFrames.First()) AndAlso TextFrameIsEmpty(col2Frame)) OrElse
				(m_DocPrefs.NumberOfColumns = 1 AndAlso GetBaseline(m_BodyFrames.First().Lines.LastItem()) + m_DocPrefs.BodyLineSize > Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0)) Then Return True

			' Column 1 is adjusted when it is no lower than column 2, allowing 0.01 pt in ruler
			' units. It is also adjusted when it is the lower column and shrinking with a balance
			' frame present, or when no balance frame exists and two more body lines fit above the
			' limit.
			Dim adjustCol1 As Boolean = GetBaseline(col1Bottom) <= GetBaseline(col2Bottom) + ConvertUnits(0.01, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc) OrElse
				(byShrinking AndAlso Not m_ColumnBalanceFrame Is Nothing AndAlso GetBaseline(col1Bottom) > GetBaseline(col2Bottom)) OrElse
				(m_ColumnBalanceFrame Is Nothing AndAlso GetBaseline(col1Bottom) + m_DocPrefs.BodyLineSize * 2 < Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0))
			Dim colChanged As Boolean = False
			' The XOR with tryShrinkingLongestColFirst switches to the other column. In that mode
			' only shrinking is done; with expansion, neither column is touched.
			If (adjustCol1 AndAlso Not tryShrinkingLongestColFirst) OrElse (Not adjustCol1 AndAlso tryShrinkingLongestColFirst) Then
				If byShrinking Then
					If Not col1.Shrink(skipFirstParaIfItSpans, False, False) Then
						shrinkExpandAtMinMaxLimits = True
					Else
						colChanged = True
					End If
				ElseIf Not tryShrinkingLongestColFirst Then
					If Not col1.Expand(skipFirstParaIfItSpans, True, False, False) Then
						shrinkExpandAtMinMaxLimits = True
					Else
						colChanged = True
					End If
				End If
			ElseIf (Not adjustCol1 AndAlso Not tryShrinkingLongestColFirst) OrElse (adjustCol1 AndAlso tryShrinkingLongestColFirst) Then
				If byShrinking Then
					' When shrinking column 2, its first Shrink argument is True whenever it holds
					' more than one paragraph. Column 1 passes skipFirstParaIfItSpans in that
					' position.
					If Not col2.Shrink(col2.ParagraphCount() > 1, False, False) Then
						shrinkExpandAtMinMaxLimits = True
					Else
						colChanged = True
					End If
				ElseIf Not tryShrinkingLongestColFirst Then
					If Not col2.Expand(False, True, skipLastParaIfItSpans, False) Then
						shrinkExpandAtMinMaxLimits = True
					Else
						colChanged = True
					End If
				End If
			End If

			' Bottoms are measured again only when a column changed. The ByRef parameters are
			' local to this call, so the caller measures them itself afterwards.
			If colChanged Then DetermineColDepths(col1Bottom, col2Bottom)
			' After an adjustment a tighter test of 0.9 line is used. For a 12 pt line, baselines
			' must be within 10.8, and the lower one must be less than lineTolerance above the
			' limit.
			If DoubleEquals(GetBaseline(col1Bottom), GetBaseline(col2Bottom), m_DocPrefs.BodyLineSize * 0.9) Then
				If GetBaseline(col1Bottom) < GetBaseline(col2Bottom) Then
					lowerColBottom = col2Bottom
				Else
					lowerColBottom = col1Bottom
				End If
				If Not m_ColumnBalanceFrame Is Nothing OrElse Module1.DoubleArray(pageColumnsBottom.GeometricBounds)(0) - wrapOffset - GetBaseline(lowerColBottom) < lineTolerance Then balanced = True
			End If

			' If this attempt affected the previous page through the spanning first paragraph,
			' that paragraph is restored and skipped from now on.
			If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
				If firstParaSpanned.PrevPgColHasChanged() Then
					firstParaSpanned.ResetToInitialValues()
					skipFirstParaIfItSpans = True
				End If
			End If
		End If

		Return balanced
	End Function
	''' <summary>
	''' Balances a single frame against its own bottom limit. The column counts as filled when its
	''' last baseline lies within a tenth of a body line of the last possible baseline above that
	''' limit. If shrinking fails, the column is restored and the method calls itself once to
	''' expand.
	''' </summary>
	Private Function BalanceOneColWithoutChangingNotes(byShrinking As Boolean, idCol As IDTextFrame, ByRef colSave As PAColumn, noteFrameIsInThisCol As Boolean) As Boolean
		Dim success As Boolean
		Dim colBottom As Object = Nothing
		Dim currentPageNotes As List(Of NoteInfo) = Nothing
		Dim needToVerifyNotes As Boolean = False
		Dim skipFirstParaIfItSpans, colsWereReset As Boolean
		Dim firstParaSpanned As SpannedPara = Nothing
		Dim colNextParaNum As Integer = -1
		Dim wrapOffset As Double = 0
		CheckCancel()
		If IntroCompletelyFillsPage() Then Return True

		success = False
		If Not (M_IntroFrame Is Nothing) Then If Not IntroFrameAtTop Then Return True

		Dim skipToNextLoop As Boolean
		Dim bottomLimit As Object
		' A new working column is built on every call. colSave is built only when the caller
		' passes Nothing, so the recursive expand call reuses the same snapshot.
		Dim col As PAColumn = New PAColumn(idCol, m_AdjustmentProps, m_DocPrefs.IsCJKJob)
		If colSave Is Nothing Then
			colSave = New PAColumn(idCol, m_AdjustmentProps, m_DocPrefs.IsCJKJob)
			If colSave.FirstParagraphSpansColumns Then firstParaSpanned = New SpannedPara(colSave.ParasInColumn.First(), m_IdDoc, New BreakingChanges(m_DocPrefs), m_DocPrefs)
		End If
		colsWereReset = False
		skipFirstParaIfItSpans = False

		' The note frame's top edge, at index 0 of the bounds, is the limit when it lies in this
		' column. The exception is an empty note frame on the document's first page, where the
		' footer top or the frame's own bottom edge (index 2) is used instead.
		If noteFrameIsInThisCol AndAlso Not (m_NoteFrame.Contents = "" AndAlso m_Pg.Name = m_IdDoc.Pages.FirstItem().name) Then
			bottomLimit = m_NoteFrame.GeometricBounds(0)
			wrapOffset = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)(0)
		Else
			If Not M_IntroFrame Is Nothing AndAlso IntroFrameFirstAtTop Then
				bottomLimit = footerFrame.GeometricBounds(0)
			Else
				bottomLimit = idCol.GeometricBounds(2)
			End If
		End If
		' A column-balance frame becomes the limit when its top, less its wrap offset, is higher
		' than the current limit less its wrap offset.
		If Not m_ColumnBalanceFrame Is Nothing AndAlso m_ColumnBalanceFrame.GeometricBounds(0) - IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0) < bottomLimit - wrapOffset Then
			bottomLimit = m_ColumnBalanceFrame.GeometricBounds(0)
			wrapOffset = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0)
		End If

		DetermineColDepth(idCol, colBottom)
		Do
			skipToNextLoop = False
			CheckCancel()

			If IsNothing(colBottom) Then Return success

			' Example with a 12 pt line: a last baseline within 1.2 pt of the last possible
			' baseline is treated as full.
			If Not success AndAlso DoubleEquals(GetBaseline(idCol.Lines.LastItem()), LastPossibleBaselineAboveLocation(CDbl(bottomLimit - wrapOffset), idCol), m_DocPrefs.BodyLineSize * 0.1) Then success = True

			If Not success Then
				needToRecalculateGutterRule = True
				needToVerifyNotes = True
				If DoubleEquals(GetBaseline(idCol.Lines.LastItem()), LastPossibleBaselineAboveLocation(CDbl(bottomLimit - wrapOffset), idCol), m_DocPrefs.BodyLineSize * 0.1) Then Return True
				If byShrinking Then
					' A False result from Shrink or Expand means the column is at its limit, so
					' the loop ends without success.
					If Not col.Shrink(skipFirstParaIfItSpans, False, False) Then
						Exit Do
					End If
				Else
					If Not col.Expand(skipFirstParaIfItSpans, True, False, False) Then
						Exit Do
					End If
				End If
				If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
					If firstParaSpanned.PrevPgColHasChanged() Then
						firstParaSpanned.ResetToInitialValues()
						skipFirstParaIfItSpans = True
					End If
				End If
			End If

			CheckCancel()
			If needToVerifyNotes Then
				' A note-count mismatch first undoes the spanning first paragraph and tries again.
				' If that is not available, the saved column is restored and the loop stops.
				GatherNotesOnPage(currentPageNotes, "")
				'now need to make sure notes haven't lost any onscreen information.
				If m_NotesReferencedInBodyFrames.Count <> currentPageNotes.Count Then
					success = False
					SetNoteFrameErrorStatus(True)
					If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
						If firstParaSpanned.PrevPgColHasChanged() Then
							firstParaSpanned.ResetToInitialValues()
							skipFirstParaIfItSpans = True
							skipToNextLoop = True
						End If
					End If
					If Not skipToNextLoop Then
						colSave.ResetToInitialValues()
						colsWereReset = True
						SetNoteFrameErrorStatus(False)
						Exit Do
					End If
				Else
					needToVerifyNotes = False
				End If
			End If

			If success Then Exit Do

			' The first column is passed as both columns; any other is rebuilt from its own frame.
			If idCol.Id = m_BodyFrames.First.Id Then
				' ReinitColsIfNecessary takes two columns, so the same object is passed for both.
				ReinitColsIfNecessary(col, col)
			Else
				ReinitColIfNecessary(col, idCol)
			End If
			DetermineColDepth(idCol, colBottom)
		Loop

		CheckCancel()
		If Not firstParaSpanned Is Nothing AndAlso Not skipFirstParaIfItSpans Then
			If firstParaSpanned.PrevPgColHasChanged() Then firstParaSpanned.ResetToInitialValues()
		End If

		' A failed shrink is followed by one expand attempt from restored values. colsWereReset is
		' then set so this call does not commit its own working column over the result.
		If Not success Then
			If byShrinking Then
				If Not colsWereReset Then
					col.ResetToInitialValues()
					col = colSave
				End If
				success = BalanceOneColWithoutChangingNotes(False, idCol, colSave, noteFrameIsInThisCol)
				colsWereReset = True
			Else
				' A failed expand is still accepted when the column already reaches the limit
				' within a tenth of a line.
				If DoubleEquals(GetBaseline(idCol.Lines.LastItem()), LastPossibleBaselineAboveLocation(CDbl(bottomLimit - wrapOffset), idCol), m_DocPrefs.BodyLineSize * 0.1) Then Return True
			End If
		End If

		CheckCancel()
		' Successful values are committed only when nothing was restored and no recursive call
		' took over.
		If Not colsWereReset Then col.ResetToSuccessfulValues()

		Return success
	End Function

	''' <summary>
	''' Leaves the column alone while its first and last paragraphs are still in the frame.
	''' Otherwise it rebuilds the column from the frame and carries over the old objects for
	''' paragraphs found in both. The ByRef parameter replaces the caller's column.
	''' </summary>
	Private Sub ReinitColIfNecessary(ByRef col As PAColumn, idCol As IDTextFrame)
		If col.FirstParagraphStillInColumn AndAlso col.LastParagraphStillInColumn Then Exit Sub
		Dim colSave As PAColumn = col
		col = New PAColumn(idCol, m_AdjustmentProps, m_DocPrefs.IsCJKJob)
		For rowIndx As Integer = 0 To col.ParagraphCount - 1
			' A negative position means the paragraph is new to the column, so its freshly built
			' object is kept.
			Dim myPos As Integer = colSave.ParagraphExistsInColumn(col.ParasInColumn()(rowIndx))
			If myPos >= 0 Then col.ReplaceParagraph(colSave.ParasInColumn()(myPos))
		Next
	End Sub

#End Region
End Class
End Namespace
