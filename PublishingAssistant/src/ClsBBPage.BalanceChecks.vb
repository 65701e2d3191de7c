Imports InDesign
Imports PtxUtils
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Partial Public Class ClsBBPage
	Inherits ClsPageBase
#Region "Figure-specific code"
	Private Function ImageInDocument(figImageLabel As String)
		'Check to, possibly, see if image has already been placed in document.
		Dim FigCount As Integer = m_IdDoc.AllGraphics.Count
		' AllGraphics is indexed from 1. The first graphic with a matching label wins, and Nothing
		' means none matched.
		For i As Integer = 1 To FigCount
			Dim IdFig = m_IdDoc.AllGraphics.Item(i)
			If IdFig.label = figImageLabel Then
				Return IdFig
			End If
		Next
		Return Nothing
	End Function
#End Region
#Region "Framework for overriding, so Intro/Body pages will work using ClsPageBase methods."
	Private Sub ResetRuler()
		m_IdDoc.ZeroPoint = New Object() {0, 0}
	End Sub

	Private Function ColumnsAreBalanced() As Boolean
		If NoteFrameIsNotPageWide(m_DocPrefs) Then   ' Footnote/xref page
			If Not IsNothing(m_ColumnBalanceFrame) Then
				If IsNothing(m_NoteFrame) OrElse m_NoteFrame.Contents = "" Then
					Return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace)
				ElseIf m_ColumnBalanceFrame.GeometricBounds(0) + IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0) < m_NoteFrame.GeometricBounds(0) + IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)(0) Then
					Return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace)
				Else
					' Both body columns must pass.
					Return ColumnsAreBalanced_SingleColNoteFrames(m_BodyFrames.First) _
						AndAlso ColumnsAreBalanced_SingleColNoteFrames(m_BodyFrames(1))
				End If
			ElseIf Not IsNothing(m_NoteFrame) AndAlso
			   m_NoteFrame.Contents <> "" Then
				Return ColumnsAreBalanced_SingleColNoteFrames(m_BodyFrames.First) _
					AndAlso ColumnsAreBalanced_SingleColNoteFrames(m_BodyFrames(1))
			Else
				Return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace)
			End If
		Else
			Return ColumnsAreBalanced_FullPageNoteFrames(AvailableBlankSpace)
		End If
	End Function
	Private Function ColumnsAreBalanced_SingleColNoteFrames(
		idCol As IDTextFrame) As Boolean
		' Use bottom of right body frame to determine if last line should be in Column 1
		Dim rightBodyBaseline As Object = Nothing
		Dim allowedBlankSpace As Object

		'___________________________________________
		'  In reality, were computing the baseline of the last line that should go in the left column.  This is the distance 
		'  between the bottom of the left side of the note frame and this baseline is what should be 
		' returned by LastPossibleBaselineAboveLocation()
		Dim footnoteOffset As Double = 0
		' Bounds index 1 is the left edge, so near-equal edges mean the notes start under this
		' column.
		Dim footnotesStartInSameColumn As Boolean = MathUtilities.PrettyDarnClose(CDbl(m_NoteFrame.GeometricBounds(1)), CDbl(idCol.GeometricBounds(1)))
		Dim allowFootnotesToRunHalfWayDownPage As Boolean = False

		PAGlobal.CheckCancel()
		If IntroCompletelyFillsPage() Then
			Return True
		End If
		' Body completely fills left column
		If M_IntroFrame IsNot Nothing AndAlso Not IntroFrameAtTop Then
			Return True
		End If
		If BodyFrames.All(Function(b) b.Lines.Count = 0) Then
			Return True  ' nothing to balance yet.  Happens when Body Frame(s) and Note Frame(s) are left of ColBalanceFrame (like SB, Liturgy...)
		End If
		If m_ColumnBalanceFrame IsNot Nothing Then
			' Index 0 is the top, so a larger value means the balance frame starts lower than the
			' notes.
			allowFootnotesToRunHalfWayDownPage = m_ColumnBalanceFrame.GeometricBounds(0) > m_NoteFrame.GeometricBounds(0)
		End If
		If m_ColumnBalanceFrame IsNot Nothing AndAlso allowFootnotesToRunHalfWayDownPage Then
			' A last baseline within a tenth of a line of the lowest possible one counts as full.
			If MathUtilities.DoubleEquals(IDUtilities.GetBaseline(idCol.Lines.LastItem()), LastPossibleBaselineAboveLocation(m_NoteFrame.GeometricBounds(0) - footnoteOffset, idCol),
			 m_DocPrefs.BodyLineSize * 0.1) Then
				Return True
			End If
		End If

		'___________________________________________
		'  Now just figure out what's Boss:  Either the left corner of the ColBalanceFrame or, 
		'  if no ColBalanceFrame, be either the left corner of the noteFrame if blank or the corresponding location in 2 column
		'   body text frames if that's a tie.
		Dim actualLeftBodyBaseline As Double
		If m_ColumnBalanceFrame IsNot Nothing Then
			If allowFootnotesToRunHalfWayDownPage Then
				If footnotesStartInSameColumn Then
					allowedBlankSpace = m_NoteFrame.GeometricBounds(0)
					footnoteOffset = IDUtilities.MyTextWrapOffset(m_NoteFrame.TextWrapPreferences.TextWrapOffset)(0)
				Else
					allowedBlankSpace = m_ColumnBalanceFrame.GeometricBounds(0)
					footnoteOffset = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0)
				End If
			Else
				allowedBlankSpace = m_ColumnBalanceFrame.GeometricBounds(0)
				footnoteOffset = IDUtilities.MyTextWrapOffset(m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset)(0)
			End If
		Else
			Dim highestObject = GetHighestOnPageOfNoteFrameOrFooterFrame(idCol)
			If highestObject IsNot Nothing Then
				allowedBlankSpace = highestObject.GeometricBounds(0)
				footnoteOffset = IDUtilities.MyTextWrapOffset(highestObject.TextWrapPreferences.textWrapOffset)(0)
			Else
				If Not testRonsHypothesis Then
					' The flag keeps this trace from repeating.
					testRonsHypothesis = True
					If ErrorUtils.IsFirstTime() Then
						Trace.Fail("ClsBBPage 2538")
					End If
				End If
				' With no note or footer frame the column's own bottom edge is the limit.
				allowedBlankSpace = idCol.GeometricBounds(2)  'No footnotes or footnote text frames on page
			End If
		End If
		DetermineColDepth(idCol, rightBodyBaseline)
		actualLeftBodyBaseline = IDUtilities.GetBaseline(rightBodyBaseline, True)

		Return actualLeftBodyBaseline > allowedBlankSpace - footnoteOffset - m_DocPrefs.BodyLineSize
	End Function
	Private Function AvailableBlankSpace() As Double
		Dim FNLUB As Double = GetHighestOnPageOfNoteFrameOrFooterFrameOrFullWidthFigureAtPageBottom(Nothing).geometricbounds(0)
		' The gap is floored at one body line. E.g. notes top 700 and last possible baseline 695
		' give 5, which becomes a 12-point line.
		Dim blankSpace As Double = FNLUB - LastPossibleBaselineAboveLocation(FNLUB, Nothing)
		If blankSpace < m_DocPrefs.BodyLineSize Then blankSpace = m_DocPrefs.BodyLineSize
		Return blankSpace
	End Function
	Private Function ColumnsAreBalanced_FullPageNoteFrames(Optional allowedBlankSpace As Double = 0) As Boolean
		' Use bottom of right body frame to determine if last line should be in Column 1
		Dim rightBodyBaseline As Object = Nothing
		Dim leftBodyBaseline As Object = Nothing
		' Zero means no gap was passed. The default is 1.5 lines plus descender, e.g. 12 * 1.5 + 3
		' = 21.
		If allowedBlankSpace = 0 Then
			allowedBlankSpace = m_DocPrefs.BodyLineSize * 1.5 + m_DocPrefs.DescenderHeight
		End If

		PAGlobal.CheckCancel()
		If IntroCompletelyFillsPage() Then
			Return True
		End If
		' Body completely fills left column
		If M_IntroFrame IsNot Nothing AndAlso Not IntroFrameAtTop Then
			Return True
		End If
		If BodyFrames.All(Function(b) b.IDContents.Trim = "") Then
			Return True  ' nothing to balance yet.  Happens when Body Frame(s) and Note Frame(s) are left of ColBalanceFrame (like SB, Liturgy...)
		End If
		Dim highestObject = HighestObjectOnBalancedPage()

		' For LEFT column side of page figure the highest object on the page.
		DetermineColDepths(rightBodyBaseline, leftBodyBaseline)

		If m_DocPrefs.NumberOfColumns = 1 Then
			' With one column, a balance frame alone passes. Otherwise the last baseline must
			' match the highest object's wrapped top within the allowed gap.
			If m_ColumnBalanceFrame IsNot Nothing OrElse MathUtilities.DoubleEquals(IDUtilities.GetBaseline(rightBodyBaseline), Module1.DoubleArray(highestObject.GeometricBounds)(0) - IDUtilities.MyTextWrapOffset(highestObject.TextWrapPreferences.textWrapOffset)(0), allowedBlankSpace) Then
				Return True
			Else
				If BodyFrames.Count = 1 Then
					' A following frame whose first paragraph has a forced start position could
					' not pull text up, so the gap is accepted.
					Dim tf As IDTextFrame = BodyFrames.First.IDNextTextFrame(True)
					If tf.IsValid AndAlso tf.Paragraphs.Count > 0 Then
						Dim firstPara = tf.Paragraphs.IDFirst
						If Not firstPara.StartParagraph = idStartParagraph.idAnywhere Then
							Return True
						End If
					End If
				End If
			End If
		Else
			Dim RightBodyBL As Double = IDUtilities.GetBaseline(rightBodyBaseline, False)
			Dim LeftBodyBL As Double = IDUtilities.GetBaseline(leftBodyBaseline, False)
			Dim highestBaseline As Double
			' Column ends within 0.9 of a line count as level. When the shorter column ends in a
			' Group, the other form of its baseline is used with a full line of tolerance.
			If RightBodyBL > LeftBodyBL Then
				If TypeOf leftBodyBaseline Is InDesign.Group Then
					If RightBodyBL > IDUtilities.GetBaseline(leftBodyBaseline, True) + m_DocPrefs.BodyLineSize Then '  body left > right by a body line 
						Return False
					End If
				Else
					If RightBodyBL > LeftBodyBL + m_DocPrefs.BodyLineSize * 0.9 Then
						Return False
					End If
				End If
				highestBaseline = RightBodyBL

			Else
				If TypeOf rightBodyBaseline Is InDesign.Group Then
					If LeftBodyBL > IDUtilities.GetBaseline(rightBodyBaseline, True) + m_DocPrefs.BodyLineSize Then
						Return False
					End If
				Else
					If LeftBodyBL > RightBodyBL + m_DocPrefs.BodyLineSize * 0.9 Then
						Return False
					End If
				End If
				highestBaseline = LeftBodyBL
			End If

			'  We're ok if we have a column balance frame or the highest object on the page lines up with the highestbaseline.
			If m_ColumnBalanceFrame IsNot Nothing Then Return True
			Return MathUtilities.DoubleEquals(highestBaseline, Module1.DoubleArray(highestObject.GeometricBounds)(0) - IDUtilities.MyTextWrapOffset(highestObject.TextWrapPreferences.textWrapOffset)(0), allowedBlankSpace)

		End If

		' Reached only for one column that failed every test above.
		Return False
	End Function

	Private Function HighestObjectOnBalancedPage() As Object
		Dim highestObject As Object
		If m_ColumnBalanceFrame Is Nothing Then
			highestObject = GetHighestOnPageOfNoteFrameOrFooterFrame(Nothing)
		Else
			highestObject = m_ColumnBalanceFrame
		End If
		Return highestObject
	End Function
	Private Function PageIsEmptyExceptForTables() As Boolean
		If M_IntroFrame IsNot Nothing Then
			' Intro text means the page is not table-only. An intro with no text yet not empty is
			' treated as table-only.
			If Len(M_IntroFrame.Contents) > 0 Then Return False
			If Not IDUtilities.TextFrameIsEmpty(M_IntroFrame) Then
				Return True
			End If
		End If
		' A page with no body frames counts as table-only.
		If m_BodyFrames.Count = 0 Then
			Return True
		Else
			' Any body frame with no text that is still not empty makes the page table-only.
			Return BodyFrames.Any(Function(tf) Len(tf.Contents) = 0 AndAlso Not IDUtilities.TextFrameIsEmpty(tf))
		End If
	End Function
#End Region
End Class
End Namespace
