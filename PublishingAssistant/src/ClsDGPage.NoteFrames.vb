' Fits a page's notes into the active column's note frame and moves body text so that each note's
' caller and its note stay on the same page. FillAndSizeActiveNoteFrame collapses the frame,
' places the note text, sets the insets and caps the height. ValidateNotesActiveCol then checks
' the frame against the callers found in the body column. When the frame overflows,
' TryShrinkingToAdjustNotesActiveCol alternates between shrinking the body column and removing
' notes from the frame, starting with the highest note number. The expand path grows paragraphs or
' the text wrap until a caller moves to the next page. ActiveInlineNotes and
' ActiveNotesInNoteFrame are only as current as the last GatherNotesInActiveCol and
' GatherNoteIdsInActiveNoteFrame calls, and geometry changes are followed by
' WaitForActiveColToSettle before anything is measured.
Imports PubAsstIDUtilities = PublishingAssistant.Utilities.IDUtilities
Imports PubAsstStringUtilities = PublishingAssistant.Utilities.StringUtilities
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Runtime.InteropServices


Namespace PublishingAssistant
Partial Public Class ClsDGPage
	Inherits ClsPageBase

#Region "Filling and Sizing Active NoteFrame"

	''' <summary>
	''' Returns True only when the top or bottom bound actually moved, so callers can tell whether
	''' the layout changed. Zero lines collapses the frame to a 0.001 pica sliver that starts 0.1
	''' pica below the bottom margin. Otherwise the bottom edge is kept and the top is raised: with
	''' a bottom of 60, a NoteLineSize of 1 and 3 lines, the top becomes 57.
	''' </summary>
	Private Function ResizeNoteFrame(ByVal numLines As Integer, ByVal noteframe As IDTextFrame) As Boolean
		Dim NewBounds As Object = noteframe.GeometricBounds
		' A clone is needed because NewBounds is edited in place and must still be compared with
		' the old values afterwards.
		Dim OldBounds As Object = NewBounds.clone
		If numLines = 0 Then
			noteframe.TextFramePreferences.InsetSpacing = {"0", "0", "0", "0"}
			NewBounds(0) = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom + Utilities.UnitUtilities.ConvertUnits(0.1, InDesign.idMeasurementUnits.idPicas, _
							MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
			NewBounds(2) = NewBounds(0) + Utilities.UnitUtilities.ConvertUnits(0.001, InDesign.idMeasurementUnits.idPicas, _
							MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
		Else
			NewBounds(0) = NewBounds(2) - (numLines * m_DocPrefs_Primary.NoteLineSize)
		End If
		If Not (Utilities.MathUtilities.PrettyDarnClose(NewBounds(0), OldBounds(0)) AndAlso _
												 Utilities.MathUtilities.PrettyDarnClose(NewBounds(2), OldBounds(2))) Then
			noteframe.GeometricBounds = NewBounds
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Succeeds only if the frame does not overflow, the number of callers in the column equals the
	''' number of notes in the frame, and every caller's id is found in the frame. Both lists are
	''' refreshed first, so this can be called at any time.
	''' </summary>
	Public Function ValidateNotesActiveCol(
				Optional ByVal showStatus As Boolean = False) As Boolean
		Dim result As Boolean = False
		If Not m_NoteFrame_Active.Overflows Then
			GatherNotesInActiveCol()
			GatherNoteIdsInActiveNoteFrame()
			If ActiveInlineNotes.Count = ActiveNotesInNoteFrame.Count Then
				For Each note In ActiveInlineNotes
					Dim thisNote As NoteInfo = note
					If (Not (ActiveNotesInNoteFrame.Any(Function(x) x.NoteId = thisNote.NoteId))) Then
						' Jumps past the assignment to True, so a single missing id leaves the
						' result False.
						GoTo LabelExit
					End If
				Next
				result = True
			End If
		End If
LabelExit:
		' Yellow fill marks a failed frame, and no fill clears the mark. Nothing is changed unless
		' showStatus is set.
		If showStatus Then
			If (Not (result)) Then
				SetNoteFrameErrorStatus(True, m_NoteFrame_Active)
			Else
				SetNoteFrameErrorStatus(False, m_NoteFrame_Active)
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' ActiveInlineNotes must hold at least one note on entry, because First throws on an empty
	''' list. When the first note in the column changes after a pass, the expansion is run again
	''' with the first spanning paragraph skipped. The returned flag then reflects only that second
	''' pass.
	''' </summary>
	Private Sub ExpandParasUntilCallerPushedActiveCol(ByVal noteText As TextMetadata, _
												ByRef pageNeverChanged As Boolean)

		Dim bodyCol As PAColumn = New PAColumn(m_BodyFrame_Active, m_AdjustmentProps, m_DocPrefs_Active.IsCJKJob)
		Dim SvActiveColsFirstNote As String = ActiveInlineNotes.First.NoteId
		pageNeverChanged = ExpandParasUntilCallerPushedActiveColInner(noteText, False)
		GatherNotesInActiveCol()
		If ActiveInlineNotes.Count > 0 Then
			If SvActiveColsFirstNote <> ActiveInlineNotes.First.NoteId Then
				'need followup call to handle Bug 1967 else note could appear in the active
				'column but not  be at the start of that column
				bodyCol.ResetToInitialValues()
				pageNeverChanged = ExpandParasUntilCallerPushedActiveColInner(noteText, True)
			End If
		End If
	End Sub

	''' <summary>
	''' Expands the body column one step at a time until the caller's start offset is no longer on
	''' this page, or is on no page at all. When expansion cannot go any further, it tries enlarging
	''' the note frame's wrap instead. Returns True only if neither approach changed anything. The
	''' column is always committed to its last successful state.
	''' </summary>
	Private Function ExpandParasUntilCallerPushedActiveColInner(ByVal noteText As TextMetadata, _
												ByVal skip1stParaIfItSpans As Boolean) As Boolean
		Dim bodyCol As PAColumn = New PAColumn(m_BodyFrame_Active, m_AdjustmentProps, m_DocPrefs_Active.IsCJKJob)
		Dim pageNeverChanged As Boolean = True
		Do
			' Checked on every iteration, so a cancel request can break this otherwise open-ended
			' loop.
			PAGlobal.CheckCancel()
			If bodyCol.Expand(skip1stParaIfItSpans, True, False, True) Then
				pageNeverChanged = False
				'See if we bumped the caller to the next page.
				Dim parentPage As InDesign.Page = Utilities.IDUtilities.MyParentPage _
													(noteText.StartOffset)
				If parentPage IsNot Nothing Then
					If parentPage.Id <> m_Pg.Id Then
						Exit Do
					End If
				Else
					Exit Do
				End If
			Else
				PAGlobal.CheckCancel()
				If TryEnlargingNoteFrameToPushCallerActiveCol(noteText) Then
					pageNeverChanged = False
				End If
				Exit Do
			End If
		Loop
		bodyCol.ResetToSuccessfulValues(False, False)
		Return pageNeverChanged
	End Function

	''' <summary>
	''' Temporarily raises the top text wrap offset of the note frame by one body line, then by a
	''' second line, checking after each step whether the caller moved off this page. If the caller
	''' stays on the page, the original top offset is restored and False is returned. Example:
	''' offset 0 and BodyLineSize 1 try 1, then 2, and go back to 0 on failure.
	''' </summary>
	Private Function TryEnlargingNoteFrameToPushCallerActiveCol(ByVal noteText As TextMetadata) _
												As Boolean
		Dim wrapOffsets As Object = Nothing
		Dim tWrap As Double
		Dim calledForResize As Boolean = False
		'1311
		tWrap = PubAsstIDUtilities.MyTextWrapOffset(m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset)(0)
		For pass = 1 To 2
			wrapOffsets = PubAsstIDUtilities.MyTextWrapOffset(m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset)
			wrapOffsets(0) += m_DocPrefs_Active.BodyLineSize
			m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset = wrapOffsets
			' The wrap change only affects text flow after InDesign recomposes, so the page check
			' has to wait for this.
			WaitForActiveColToSettle()
			If PubAsstIDUtilities.MyParentPage(noteText.StartOffset).Name <> m_Pg.Name Then
				calledForResize = True
				Exit For
			End If
		Next
		If Not calledForResize Then
			wrapOffsets(0) = tWrap
			m_NoteFrame_Active.TextWrapPreferences.TextWrapOffset = wrapOffsets
		End If
		Return calledForResize
	End Function

	''' <summary>
	''' Applies only when the object style leaves general frame options off or the default bottom
	''' inset is requested. An empty story is left untouched.
	''' </summary>
	Private Sub SetActiveNoteFrameInsets()
		If Not m_NoteFrame_Active.AppliedObjectStyle.EnableTextFrameGeneralOptions OrElse m_DocPrefs_Active.NoteFrameBottomInsetSpacingDefault Then
			If m_NoteFrame_Active.ParentStory.Contents <> "" Then
				If m_DocPrefs_Primary.VerticalJustify OrElse String.IsNullOrWhiteSpace(m_NoteFrame_Active.ParentStory.Contents.ToString()) Then
					m_NoteFrame_Active.TextFramePreferences.InsetSpacing = {"0", "0", "0", "0"}
				Else
					'p1130
					Dim ParentLastCharDesc As Double = m_NoteFrame_Active.ParentStory.Characters.LastItem.descent
					Dim ParentLastCharAsc As Double = m_NoteFrame_Active.ParentStory.Characters.LastItem.ascent
					' Scales the bottom inset by the last character's descent-to-ascent ratio.
					' Example: NoteLineSize 12 with a descent of 3 and an ascent of 9 gives an
					' inset of 4.
					Dim bottomInset As String = Str(m_DocPrefs_Active.NoteLineSize * (ParentLastCharDesc / ParentLastCharAsc))
					m_NoteFrame_Active.TextFramePreferences.InsetSpacing = {"0", "0", bottomInset, "0"}
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Loads the external note text for the whole column once, through the GetExternalNotes event
	''' keyed by the first five characters of the note id, and caches it in ActiveExternalNotes for
	''' later notes. A missing id raises InvalidPADataException with both the localized message and
	''' the English message.
	''' </summary>
	Private Function GetNoteTextActiveCol(ByVal note As NoteInfo) As String
		'Populate contentsDict the first time.
		Dim contentsDict As Dictionary(Of String, String) = Nothing
		If (ActiveExternalNotes Is Nothing) Then
			RaiseEvent GetExternalNotes(PubAsstStringUtilities.Left(note.NoteId, 5), False, contentsDict, m_ActiveCol)
			ActiveExternalNotes = contentsDict
		End If

		If Not ActiveExternalNotes.ContainsKey(note.NoteId) Then
			Dim errorMsg As String = String.Format("No text could be found for note id ""{0}"" on page ""{1}"". You could try (1) searching this page for the noteText character style to see if the note id is messed up or (2) creating this document again.", _
							note.NoteId.Substring(6), m_Pg.Name)
			Dim EnglishErrorMsg As String = String.Format(NetLoc.Localizer.Str("No text could be found for note id ""{0}"" on page ""{1}"". You could try (1) searching this page for the noteText character style to see if the note id is messed up or (2) creating this document again.", "", "", ""), _
							note.NoteId.Substring(6), m_Pg.Name)
			Throw New InvalidPADataException(errorMsg, EnglishErrorMsg)
		End If
		Dim result As String = ActiveExternalNotes(note.NoteId)
		' Puts a line break before each fp paragraph-style tag so that every note starts a new
		' paragraph in the placed text.
		Return result.Replace("\<ParaStyle:fp\>", ControlChars.NewLine + "\<ParaStyle:fp\>")
	End Function

	''' <summary>
	''' Pumping messages on both sides of the wait lets pending InDesign updates arrive before and
	''' after the frame settles.
	''' </summary>
	Private Sub WaitForActiveColToSettle()
		Application.DoEvents()
		Utilities.IDUtilities.WaitForFrameToSettle(m_BodyFrame_Active)
		Application.DoEvents()
	End Sub

	''' <summary>
	''' For any type other than a line or a group, the assertion fires and the function returns the
	''' default 0.
	''' </summary>
	Private Function GetBaseline(ByVal o As Object) As Double
		If TypeOf o Is InDesign.Line Then
			Return BLine(o)
		ElseIf TypeOf o Is InDesign.Group Then
			Return o.GeometricBounds(2)
		Else
			Trace.Assert(False, "clsDGPage 2485")
		End If
	End Function

	'this proc Fills Text into the Active NoteFrame and Sizes it.
	Private Sub FillAndSizeActiveNoteFrame(Optional ByVal noResize As Boolean = False)
		' Collapsing first keeps the height of the previous contents from carrying over. The
		' insets are set after placing because they depend on the last placed character.
		If Not noResize Then
			ResizeNoteFrame(0, m_NoteFrame_Active)
		End If
		PlaceNotesActiveCol()
		SetActiveNoteFrameInsets()
		SetMaxNoteFrameHeight(m_NoteFrame_Active)
	End Sub

	Private Sub SetNoteFrameErrorStatus(ByVal showError As Boolean, ByVal noteframe As IDTextFrame)
		If showError Then
			' Names are compared so that a fill which is already correct is not written again.
			If noteframe.FillColor.Name <> m_ColorYellow.Name Then
				noteframe.FillColor = m_ColorYellow
			End If
		Else
			If noteframe.FillColor.Name <> m_IdDoc.Swatches.Item("None").Name Then
				noteframe.FillColor = m_IdDoc.Swatches.Item("None")
			End If
		End If
	End Sub

	''' <summary>
	''' A caller that sits in no text frame is overset text. On the last page this asks for a new
	''' page, then waits with no time limit until the caller is composed into a frame.
	''' </summary>
	Private Sub AddAPageIfMissingCallerIsPastEndOfDoc(ByVal note As NoteInfo)
		If PubAsstIDUtilities.MyParentTextFrame(note.NoteText.StartOffset) Is Nothing Then
			If m_Pg.Name = m_IdDoc.Pages.LastItem.Name Then
				RaiseEvent NeedToAddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary)
			End If
			PubAsstIDUtilities.MySetActivePage(m_Pg)
			Do Until PubAsstIDUtilities.MyParentTextFrame(note.NoteText.StartOffset) IsNot Nothing
				Application.DoEvents()
			Loop
		End If
	End Sub

	Private Function NoteCallerOnPage(ByVal note As NoteInfo) As Boolean
		Dim result As Boolean = False
		If PubAsstIDUtilities.MyParentPage(note.NoteText.StartOffset).Name = m_Pg.Name Then
			result = True
		End If
		Return result
	End Function

	''' <summary>
	''' Notes are visited in descending order of the four characters at offset 7 of their ids. This
	''' is a string comparison, so for example 0012 comes before 0003, and ids must be at least 11
	''' characters long. SortedNotes is a separate list, so regathering inside the loop does not
	''' disturb the iteration. Returns Nothing when a note's caller is already in the column before
	''' its removal. Returns the removed note when its caller appears in the column after the frame
	''' is rebuilt.
	''' </summary>
	Private Function RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage() As NoteInfo
		'This is only called when we know that a NoteFrame overflows.
		'This sub sets noteframe text and may change if a caller falls off the page
		'Then we return that note so the caller can shift it to next page
		GatherNotesInActiveCol()
		Dim AllNotes As List(Of NoteInfo) = ActiveNotesInNoteFrame
		Dim XNote As NoteInfo
		Dim SortedNotes As List(Of NoteInfo) = (From n As NoteInfo In AllNotes Order By n.NoteId.Substring(7, 4) Descending).ToList
		For Each n As NoteInfo In SortedNotes
			PAGlobal.CheckCancel()
			'BUG 1829 requires adding this WaitForActiveColToSettle() or InDesign could crash.
			WaitForActiveColToSettle()
			XNote = ActiveInlineNotes.FirstOrDefault(Function(x) x.NoteId = n.NoteId)
			If Not IsNothing(XNote) Then
				Exit Function
			End If
			RemoveNoteFromActiveNoteFrame(n)
			' Once the final note in the sorted order has been removed, the story is cleared
			' outright.
			If n.NoteId = SortedNotes.Last.NoteId Then
				m_NoteFrame_Active.ParentStory.Contents = ""
			End If
			' An empty frame is collapsed to the sliver. Otherwise the frame is fitted to its
			' contents and held inside the page margins.
			If Len(m_NoteFrame_Active.Contents) = 0 Then
				ResizeNoteFrame(0, m_NoteFrame_Active)
			Else
				m_NoteFrame_Active.Fit(InDesign.idFitOptions.idFrameToContent)
				LimitFrameToPage(m_NoteFrame_Active)
			End If
			PositionActiveNoteFrameAtBottom()
			'1792
			WaitForActiveColToSettle()
			'now see if the caller fell off the page. 
			'We need to have reset the insets and vertical justification of the note
			'Otherwise, untbis code detects that the caller is not in notes just because of vertical justification
			GatherNotesInActiveCol()
			GatherNoteIdsInActiveNoteFrame()
			XNote = ActiveInlineNotes.FirstOrDefault(Function(x) x.NoteId = n.NoteId)
			If (Not IsNothing(XNote)) Then
				Return XNote
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Rebuilds the frame by placing a file made from every other note, rather than deleting text
	''' in place. COM error code 2 from the place call is ignored, and any other COM error is
	''' rethrown.
	''' </summary>
	Private Sub RemoveNoteFromActiveNoteFrame(ByVal note As NoteInfo)
		'This proc does not set story text color
		Dim notesToPlace As List(Of NoteInfo) = (From x As NoteInfo In ActiveNotesInNoteFrame _
								Where x.NoteId <> note.NoteId).ToList
		CreateNotePlaceFileActiveCol(notesToPlace)
		m_NoteFrame_Active.ParentStory.Contents = ""
		Try
			PubAsstIDUtilities.MyTextFramePlace(m_NoteFrame_Active, m_NotesPlaceFile)
		Catch ex As COMException
			If ex.ErrorCode = 2 Then
				'This is the error we expect. Ignore. I see no obvious way of verifying the errorcode (like an enumerated type)
			Else
				Throw
			End If
		End Try
		FixPotentialNoBreakProblemInActiveNoteframe()
	End Sub

	''' <summary>
	''' Shrinks the column until the body frame holds more notes than it did at the start. Example:
	''' 4 notes at first and 5 after a shrink returns True. When no further shrink is possible, the
	''' counts decide the result. col and resumeParaNum are ByRef, so a column restarted here
	''' replaces the caller's.
	''' </summary>
	Private Function TryPullingACallerBackActiveCol(ByRef col As PAColumn, ByRef resumeParaNum As Integer) _
												As Boolean
		Dim bodyColShrunk As Boolean
		Dim couldAcceptCaller As Boolean
		Dim splitPara As SpannedPara = Nothing
		Dim origNotes As List(Of NoteInfo) = GatherNotesInActiveBodyFrame("")
		'Note we will ignore this header paragraph situation and not populate splittara if header para spans. (bug 1668)
		Dim firstParaContaingNotesAdtjusted As Boolean = ParaContainsNotes(m_BodyFrame_Active.Paragraphs.FirstItem) OrElse
					m_DocPrefs_Primary.HeaderIncludeVerseNumber
		' A first paragraph whose first and last lines lie in different frames continues from the
		' previous column, so it is tracked as a spanned paragraph.
		If Not (PubAsstIDUtilities.MyParentTextFrame(m_BodyFrame_Active.Paragraphs.FirstItem.lines.FirstItem).Id = PubAsstIDUtilities.MyParentTextFrame(m_BodyFrame_Active.Paragraphs.FirstItem.lines.LastItem).Id) Then
			splitPara = New SpannedPara(col.ParasInColumn.First, m_IdDoc, New BreakingChanges(m_DocPrefs_Active), m_DocPrefs_Active)
		End If
		Do
			bodyColShrunk = col.Shrink(firstParaContaingNotesAdtjusted, False, False)
			If Not bodyColShrunk Then
				Dim newNotes As List(Of NoteInfo) = GatherNotesInActiveBodyFrame("")
				'we have shrunk to a size where we have no more room to shrink
				couldAcceptCaller = origNotes.Count < newNotes.Count
				Exit Do
			End If

			' Commits the current column and starts a new PAColumn once the last paragraph has
			' changed, so later shrinks work on the new layout.
			If col.LastParagraphIsDifferent Then
				col.ResetToSuccessfulValues(False, False)
				col = New PAColumn(m_BodyFrame_Active, m_AdjustmentProps, m_DocPrefs_Active.IsCJKJob)
				resumeParaNum = -1
			End If
			' If the previous column changed, the split paragraph is reset once. Setting the flag
			' stops this from running again and changes the next Shrink call.
			If splitPara IsNot Nothing AndAlso Not firstParaContaingNotesAdtjusted Then
				If splitPara.PrevPgColHasChanged Then
					splitPara.ResetToInitialValues()
					firstParaContaingNotesAdtjusted = True
				End If
			End If
			Dim newNotes_ As List(Of NoteInfo) = GatherNotesInActiveBodyFrame("")
			If origNotes.Count < newNotes_.Count Then
				couldAcceptCaller = True
				Exit Do
			End If
		Loop
		Return couldAcceptCaller
	End Function

	Private Function ParaContainsNotes(ByVal p As InDesign.Paragraph) As Boolean
		' An empty paragraph is reported as having no notes without being scanned.
		If Len(p.Contents) = 0 Then
			Return False
		Else
			Dim notes As List(Of NoteInfo) = NoteUtilities.GatherNotesInObject(p, m_IdDoc, m_DocPrefs_Active, "f", "x")
			Return notes.Count > 0
		End If
	End Function

	''' <summary>
	''' Each pass refills the frame without collapsing it, tries to pull a caller back, and then
	''' strips notes to find the next note to push. The loop ends when there is nothing left to
	''' push, when a pull fails, or after seven passes.
	''' </summary>
	Private Sub TryShrinkingToAdjustNotesActiveCol(ByRef noteToPush As NoteInfo)
		'This proc tries to shrink the Activecol until the last note falls to the next page. 
		'we pass noteToPush by reference to keep our options open.

		'5204
		Dim shrinkCount As Integer = 0
		Dim bodyCol As PAColumn = New PAColumn(m_BodyFrame_Active, m_AdjustmentProps, m_DocPrefs_Active.IsCJKJob)
		Dim doAgain As Boolean = True 'were we successful in shrinking this time round?
		Dim resumeParaNum As Integer = -1
		Do While noteToPush IsNot Nothing AndAlso doAgain
			FillAndSizeActiveNoteFrame(True)
			GatherNoteIdsInActiveNoteFrame()
			doAgain = TryPullingACallerBackActiveCol(bodyCol, resumeParaNum)
			noteToPush = RemoveNotesFromActiveNoteFrameUntilLastCallerOnPage()
			shrinkCount += 1
			If shrinkCount > 6 Then 'Need 2 at most then need 4 to reduce a para height with 3 cols and that is an infrequent occurence
				Exit Do
			End If
		Loop
		bodyCol.ResetToSuccessfulValues(False, False)
	End Sub

	''' <summary>
	''' Leading is cached per column, with 0 meaning not yet read. A frame whose leading really is 0
	''' is therefore read again on every access.
	''' </summary>
	Private ReadOnly Property DefaultLeadingInRulerUnitsActiveNoteFrame() As Double
		Get
			Dim activeCol As DGCols = DetermineActiveColFromSelection()

			Dim leadingInPoints As Double
			If activeCol = DGCols.DGSecondary Then
				If m_DefaultNotesLeadingInPointsSecondaryNotes = 0 Then
					m_DefaultNotesLeadingInPointsSecondaryNotes = PubAsstIDUtilities.FrameDefaultLeadingInPoints(m_NoteFrame_Secondary)
				End If
				leadingInPoints = m_DefaultNotesLeadingInPointsSecondaryNotes
			Else
				If m_DefaultNotesLeadingInPointsPrimaryNotes = 0 Then
					m_DefaultNotesLeadingInPointsPrimaryNotes = PubAsstIDUtilities.FrameDefaultLeadingInPoints(m_NoteFrame_Primary)
				End If
				leadingInPoints = m_DefaultNotesLeadingInPointsPrimaryNotes
			End If
			Return Utilities.UnitUtilities.ConvertUnits(leadingInPoints, _
							InDesign.idMeasurementUnits.idPoints, MeasuringUnits.MuRulerUnits, _
							2, m_IdDoc)
		End Get
	End Property

	''' <summary>
	''' Works only on an overflowing frame. A bottom-aligned frame is switched to top alignment so
	''' that line positions can be measured from the top, and bottom alignment is restored at the
	''' end.
	''' </summary>
	Private Sub FixPotentialNoBreakProblemInActiveNoteframe()
		If Not m_NoteFrame_Active.Overflows Then Exit Sub
		'This may fail when a frame has been resized but InDesign may not have finished resizing it.
		Dim svVJ As Boolean
		Dim frameheight As Double
		Dim shouldBeLines As Integer
		Dim firstLineSA As Double
		svVJ = (m_NoteFrame_Active.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign)
		If svVJ Then
			m_NoteFrame_Active.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign
		End If
		Do
			If m_NoteFrame_Active.Overflows Then
				frameheight = m_NoteFrame_Active.GeometricBounds(2) - m_NoteFrame_Active.GeometricBounds(0)
				If m_NoteFrame_Active.Lines.Count > 0 Then
					firstLineSA = BLine(m_NoteFrame_Active.Lines.Item(1)) - m_NoteFrame_Active.GeometricBounds(0) + m_NoteFrame_Active.Lines.Item(1).AppliedParagraphStyle.SpaceAfter
				Else
					firstLineSA = 0
				End If
				' Estimates how many lines the frame could hold. Example: a height of 30, a
				' first-line offset of 5 and a NoteLineSize of 5 give Int(25/5+1) = 6. Fewer
				' actual lines than this means a line is blocked from breaking, so a fix is
				' attempted and the check repeats.
				shouldBeLines = Int((frameheight - firstLineSA) / m_DocPrefs_Active.NoteLineSize + 1) 'bug 4409 and instance 7 in 4325
				If shouldBeLines > m_NoteFrame_Active.Lines.Count Then
					Dim fixedProblem As Boolean = Module1.FixLineCausingNoBreakProblem(m_ScrActive, m_NoteFrame_Active, DefaultLeadingInRulerUnitsActiveNoteFrame, m_IdDoc)
					If Not fixedProblem Then
						Exit Do
					End If
				Else
					Exit Do 'p4352
				End If
			Else
				Exit Do
			End If
		Loop
		If svVJ Then
			m_NoteFrame_Active.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign
		End If
	End Sub

	Private Sub ResetRuler()
		'Reset upper left corner to 0 in case StandardHF changed it. We want to measure from the page corner
		m_IdDoc.ZeroPoint = {0, 0}
	End Sub

	''11/21/10 This proc fails if the frame left edge is beyond the page right edge
	Private Sub LimitFrameToPage(ByVal tf As IDTextFrame)
		' The top is compared against the top margin with a tolerance of 0.00001 pica, and the
		' bottom against the bottom margin with a tolerance of 0.102 pica. A frame collapsed by
		' ResizeNoteFrame, whose bottom sits 0.101 pica past the margin, is therefore not treated
		' as out of bounds.
		If tf.GeometricBounds(0) < m_Pg.Bounds(0) + m_Pg.MarginPreferences.Top AndAlso _
			   Not Utilities.MathUtilities.DoubleEquals(tf.GeometricBounds(0), _
							m_Pg.Bounds(0) + m_Pg.MarginPreferences.Top, _
											Utilities.UnitUtilities.ConvertUnits(0.00001, InDesign.idMeasurementUnits.idPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) OrElse _
			   tf.GeometricBounds(2) > m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom AndAlso _
			   Not Utilities.MathUtilities.DoubleEquals(tf.GeometricBounds(2), _
							m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom, _
											Utilities.UnitUtilities.ConvertUnits(0.102, InDesign.idMeasurementUnits.idPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then

			' Keeps the left and right edges and clamps the top to the top margin and the bottom
			' to 0.101 pica past the bottom margin, which matches the position of the collapsed
			' frame.
			tf.GeometricBounds = New Object() {m_Pg.Bounds(0) + m_Pg.MarginPreferences.Top,
							tf.GeometricBounds(1), m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom +
								Utilities.UnitUtilities.ConvertUnits(0.101, InDesign.idMeasurementUnits.idPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc),
							tf.GeometricBounds(3)}
		End If
	End Sub

#End Region 'Filling and Sizing Active NoteFrame

End Class 'ClsDGPage
End Namespace
