Imports InDesign
Imports NetLoc
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.PAForms
Imports PublishingAssistant.Utilities
Imports SIL.Scripture

Namespace PublishingAssistant
Partial Public Class ClsDGPage
	Inherits ClsPageBase

	' This sub aligns parallel passages by adjusting the height of the short column.
	' Returns true if the columns do not need to be balanced.
	' Returns false after a re-alignment has been attempted. Re-alignment operations on text
	' frames with tables and split tables will often fail because the user chooses
	' to ignore InDesign's default options for the table and split table.
	Private Function PerformDiglotAlignment(ByRef extraSpaceParas As List(Of Paragraph)) _
  As Boolean

		' When this check fails nothing is done and False is returned.
		If ValidateNotesActiveCol(False) Then
			If ChaptersNeedToBeBalanced() OrElse VerseParasNeedToBeBalanced() Then
				If extraSpaceParas.Any() Then
					' delete extra space paragraphs inserted by previous rebalancing operation
					For Each para As Paragraph In ListReverse(extraSpaceParas)
						para.Delete()
					Next
				Else
					' Delete any extraneous DiglotExtraSpace para called by a prior PerformDiglotAlignment failure
					RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Primary)
					RemoveDiglotExtraSpaceParagraphs(m_BodyFrame_Secondary)
				End If
				If m_DocPrefs_Primary.DiglotAlignmentOption =
				ClsDocPreferences.DiglotAlignmentOptions.AlignChapters Then
					extraSpaceParas = BalanceChaptersOnPage()
				ElseIf m_DocPrefs_Primary.DiglotAlignmentOption =
				ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs _
			OrElse
				m_DocPrefs_Primary.DiglotAlignmentOption =
				ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads Then
					' calls BalanceParagraphsOnPage
					extraSpaceParas = BalanceParagraphsOnPage()
				ElseIf m_DocPrefs_Primary.DiglotAlignmentOption =
				ClsDocPreferences.DiglotAlignmentOptions.None Then
					' With no alignment chosen the list is emptied and False is still returned.
					extraSpaceParas = New List(Of Paragraph)
				End If
			Else
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' This function returns the total space used on a diglot page (both cols),
	''' the extra body space (extra whitespace beteeen the top of the body frames and
	''' the first line of text in the frames, and the whitespace between the bottom of the 
	''' body frames and the last line of text in the frames), and the extra footnote space
	''' that can be used to push footnotes down the page.
	''' </summary>
	''' <param name="totalBody"></param>
	''' <param name="extraBodySpace"></param>
	''' <param name="totalFootnote"></param>
	''' <param name="extraFootnoteSpace"></param>

	Public Sub CalculateWhiteSpace(ByRef totalBody_Primary As Double, ByRef totalFootnote_Primary _
		As Double, ByRef extraBodySpace_Primary As Double, ByRef extraFootnoteSpace_Primary As _
		Double, ByRef totalBody_Secondary As Double, ByRef totalFootnote_Secondary As Double,
		ByRef extraBodySpace_Secondary As Double, ByRef extraFootnoteSpace_Secondary As Double)
		Dim bottomMarg, p1bodyBottom, p2BodyBottom As Double

		' Index 2 of the bounds is the bottom edge, so this is the bottom margin line.
		bottomMarg = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom

		p1bodyBottom = m_BodyFrame_Primary.GeometricBounds(2)

		p2BodyBottom = m_BodyFrame_Secondary.GeometricBounds(2)

		'Compare the body frames bottom to the bottom of the margins and reset the bottoms with ShortenFrameToLastLine if the frame bottom is at the margin.
		If DoubleEquals(p1bodyBottom, bottomMarg, 0.01) Then
			ShortenFrameToLastLine(m_BodyFrame_Primary)
		Else
			' temporarily set so both columns are not shoretened to last line - see below
			p1bodyBottom = 0
		End If
		If DoubleEquals(p2BodyBottom, bottomMarg, 0.01) Then
			ShortenFrameToLastLine(m_BodyFrame_Secondary)
		Else
			' temporarily set so both columns are not shoretened to last line - see below
			p2BodyBottom = 0
		End If

		' Both columns are measured against the union of the two body frames, so a shorter
		' column's gap below the taller one counts as extra space.
		Dim bodyTop As Double =
			Math.Min(m_BodyFrame_Primary.IDGeometricBounds(0), m_BodyFrame_Secondary.IDGeometricBounds(0))
		Dim bodyBottom As Double =
			Math.Max(m_BodyFrame_Primary.IDGeometricBounds(2), m_BodyFrame_Secondary.IDGeometricBounds(2))

		Dim noteTop As Double
		Dim noteBottom As Double
		'Redefining for if the primary col note frame (bottom frame in col) doesn't get re-centered when appropriate.
		bottomMarg = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom

		' A note frame whose top is below the bottom margin is parked off the page; if both are,
		' the note area has zero height at the margin.
		If m_NoteFrame_Primary.GeometricBounds(0) > bottomMarg Then
			' if both columns are irregular
			If m_NoteFrame_Secondary.GeometricBounds(0) > bottomMarg Then
				noteTop = bottomMarg
				noteBottom = bottomMarg
			Else
				noteTop = m_NoteFrame_Secondary.IDGeometricBounds(0)
				noteBottom = m_NoteFrame_Secondary.IDGeometricBounds(2)
			End If
		Else
			'only secondary col irreg
			If m_NoteFrame_Secondary.GeometricBounds(0) > bottomMarg Then
				noteTop = m_NoteFrame_Primary.IDGeometricBounds(0)
				noteBottom = m_NoteFrame_Primary.IDGeometricBounds(2)
			Else
				noteTop =
					Math.Min(m_NoteFrame_Primary.IDGeometricBounds(0), m_NoteFrame_Secondary.IDGeometricBounds(0))
				noteBottom =
					Math.Max(m_NoteFrame_Primary.IDGeometricBounds(2), m_NoteFrame_Secondary.IDGeometricBounds(2))
			End If
		End If

		' Note space below the bottom margin is never counted.
		noteBottom = Math.Min(noteBottom, bottomMarg)
		' avoid natural col footnotes overlapping a shortened column
		CalculateFrameWhiteSpace(bodyTop, bodyBottom, noteTop, noteBottom, m_BodyFrame_Primary,
			m_NoteFrame_Primary, totalBody_Primary, totalFootnote_Primary, extraBodySpace_Primary,
			extraFootnoteSpace_Primary)

		CalculateFrameWhiteSpace(bodyTop, bodyBottom, noteTop, noteBottom, m_BodyFrame_Secondary,
			m_NoteFrame_Secondary, totalBody_Secondary, totalFootnote_Secondary,
			extraBodySpace_Secondary, extraFootnoteSpace_Secondary)

		If p1bodyBottom > 0 Then
			SetFrameBottom(m_BodyFrame_Primary, p1bodyBottom) ' restore primary col height
		End If

		If p2BodyBottom > 0 Then
			SetFrameBottom(m_BodyFrame_Secondary, p2BodyBottom) ' restore secondary col height
		End If

	End Sub

	Private Sub CalculateFrameWhiteSpace(bodyTop As Double, bodyBottom As Double, noteTop As Double,
			noteBottom As Double, tfbody As IDTextFrame, tfFootnote As IDTextFrame, _
			ByRef totalBody As Double, ByRef totalFootnote As Double,
			ByRef extraBodySpace As Double, ByRef extraFootnoteSpace As Double)

		' These totals are added to, not assigned, so callers must pass zeroed variables.
		totalBody += (bodyBottom - bodyTop)

		CalculateExtraBodySpace(bodyTop, bodyBottom, tfbody, extraBodySpace)

		CalculateExtraFootnoteSpace(noteTop, noteBottom, tfbody, tfFootnote, extraFootnoteSpace,
			totalFootnote)

	End Sub

	Private Sub CalculateExtraBodySpace(bodyTop As Double, bodyBottom As Double, tfbody As _
			IDTextFrame, ByRef extraBodySpace As Double)
		Dim extraSpacePara As Paragraph
		Dim paras As List(Of Paragraph)

		' Example: with a shared body from 100 to 700 and this frame from 120 to 650, 20 + 50 = 70
		' is added.
		extraBodySpace += tfbody.IDGeometricBounds(0) - bodyTop + bodyBottom - tfbody.IDGeometricBounds(2)
		' count any DiglotExtraSpace paras extraBodySpace
		paras = Me.GetParagraphsInFrameByStyleName(tfbody, "DiglotExtraSpace")
		For i As Integer = 0 To paras.Count - 1
			extraSpacePara = paras(i)
			' Leading is in points and is converted to twips, the unit this sum is kept in.
			extraBodySpace =
				extraBodySpace + ConvertUnits(ParaLeading(extraSpacePara), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
		Next
	End Sub

	''' <summary>
	''' Calculate the amount of available footnote space that can be pushed down the page.
	''' </summary>
	''' <param name="noteTop"></param>
	''' <param name="noteBottom"></param>
	''' <param name="tfbody"></param>
	''' <param name="tfFootnote"></param>
	''' <param name="extraFootnoteSpace"></param>
	''' <param name="totalFootnote"></param>
	Private Sub CalculateExtraFootnoteSpace(noteTop As Double, noteBottom As Double,
			tfbody As IDTextFrame, tfFootnote As IDTextFrame, ByRef extraFootnoteSpace As _
			Double, ByRef totalFootnote As Double)

		Dim bottomMarg As Double
		bottomMarg = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom

		Dim p1noteTopActual As Double
		Dim p1noteBottomActual As Double

		'frame all the way off the page (hasn't sized yet)
		If tfFootnote.GeometricBounds(0) > bottomMarg Then
			' An off-page frame adds its whole shared note area as extra space and nothing to
			' totalFootnote.
			extraFootnoteSpace += noteBottom - noteTop
		Else
			p1noteTopActual = tfFootnote.GeometricBounds(0)
			'frame is partially off
			If tfFootnote.GeometricBounds(2) > bottomMarg Then
				p1noteBottomActual = bottomMarg
			Else
				p1noteBottomActual = tfFootnote.GeometricBounds(2)
			End If
			totalFootnote += (p1noteBottomActual - p1noteTopActual)
			' Example: shared note area 600 to 756 and this frame 650 to 740 give 50 + 16 = 66;
			' Max stops a frame reaching past the shared area from subtracting.
			extraFootnoteSpace +=
				Math.Max(p1noteTopActual - noteTop, 0) + Math.Max(noteBottom - p1noteBottomActual, 0)
		End If

	End Sub

	''' <summary>
	''' this function returns an array of InDesign paragraph objects in an InDesign
	''' text frame with the passed in para style.
	''' </summary>
	''' <param name="tf"></param>
	''' <param name="paraStyle"></param>
	Private Function GetParagraphsInFrameByStyleName(tf As IDTextFrame, ByVal paraStyle As String) _
		As List(Of Paragraph)
		' An empty frame gives an empty list without searching.
		If tf.Contents = "" Then
			'There is no text to scan
			Return New List(Of Paragraph)
		Else
			Return MyInDesignSearchForParagraphs(tf, paraStyle, m_IdDoc)
		End If
	End Function

	'This sub moves the footnote frame up to sit directly under the column of text that it belongs
	'to, when the footnote frame starts below the bottom of that column.
	Private Sub SetFnFrameUnderBody()

		' The frame is moved only when the notes story has text.
		If Not String.IsNullOrWhiteSpace(m_NoteFrame_Active.ParentStory.IDContents()) Then

			Dim currNotesBounds As Object = m_NoteFrame_Active.GeometricBounds
			Dim fnHeight As Double = _
				currNotesBounds(2) - currNotesBounds(0)

			' The frame is only ever moved up, and its height is kept.
			If currNotesBounds(0) > m_BodyFrame_Active.GeometricBounds(2) Then
				currNotesBounds(0) = m_BodyFrame_Active.GeometricBounds(2)
				currNotesBounds(2) = currNotesBounds(0) + fnHeight
				m_NoteFrame_Active.GeometricBounds = currNotesBounds
			End If
		End If
	End Sub


	Public Sub SetActiveColumn(ByVal col As ClsDGPage.DGCols)
		'create the relevant pointer variables
		If col = m_ActiveCol Then
			'Already set, just return
			Return
		End If
		' The active fields refer to the same frames, preferences and project as the chosen
		' column, so changes made through them affect that column.
		m_ActiveCol = col
		If col = ClsDGPage.DGCols.DGPrimary Then
			m_BodyFrame_Active = m_BodyFrame_Primary
			m_NoteFrame_Active = m_NoteFrame_Primary
			m_DocPrefs_Active = m_DocPrefs_Primary
			m_ScrActive = m_ScrPrimary
		Else
			m_BodyFrame_Active = m_BodyFrame_Secondary
			m_NoteFrame_Active = m_NoteFrame_Secondary
			m_DocPrefs_Active = m_DocPrefs_Secondary
			m_ScrActive = m_ScrSecondary
		End If
	End Sub

	Private Sub SwapActiveColumn()

		'set the pointer variables to process the other col
		If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
			SetActiveColumn(ClsDGPage.DGCols.DGSecondary)
		Else
			SetActiveColumn(ClsDGPage.DGCols.DGPrimary)
		End If
	End Sub

	Private Property ActiveInlineNotes() As List(Of NoteInfo)
		Get
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				Return m_InlineNotes_Primary
			Else
				Return m_InlineNotes_Secondary
			End If
		End Get
		Set(value As List(Of NoteInfo))
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				m_InlineNotes_Primary = value
			Else
				m_InlineNotes_Secondary = value
			End If
		End Set
	End Property

	Private Property ActiveNotesInNoteFrame() As List(Of NoteInfo)
		Get
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				Return m_NotesInNoteFrame_Primary
			Else
				Return m_NotesInNoteFrame_Secondary
			End If
		End Get

		Set(value As List(Of NoteInfo))
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				m_NotesInNoteFrame_Primary = value
			Else
				m_NotesInNoteFrame_Secondary = value
			End If
		End Set
	End Property

	Private Property ActiveExternalNotes() As Dictionary(Of String, String)
		Get
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				If m_ExternalNotes_Primary Is Nothing Then
					' The handler fills the field through the ByRef argument; if none does, it
					' stays Nothing and the event is raised again on the next read.
					RaiseEvent GetExternalNotes(m_CommonDoc.DocName, False, m_ExternalNotes_Primary, _
						ClsDGPage.DGCols.DGPrimary)
				End If
				Return m_ExternalNotes_Primary
			Else
				If m_ExternalNotes_Secondary Is Nothing Then
					RaiseEvent GetExternalNotes(m_CommonDoc.DocName, False, m_ExternalNotes_Secondary, _
						ClsDGPage.DGCols.DGSecondary)
				End If
				Return m_ExternalNotes_Secondary
			End If
		End Get
		Set(value As Dictionary(Of String, String))
			If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
				m_ExternalNotes_Primary = value
			Else
				m_ExternalNotes_Secondary = value
			End If
		End Set
	End Property

	Private Sub ResetNoteFrame(noteframe As IDTextFrame)
		noteframe.ParentStory.Contents = ""
		' Clearing the story first lets the frame be sized to zero height.
		ResizeNoteFrame(0, noteframe)
		SetNoteFrameErrorStatus(False, noteframe)
	End Sub

	Private Sub ShortenOtherColToMatchActive()
		' determine verses in Active Column
		' match verse on other col.
		' if exact match, is the one that begins? or ends less lines in vp.
		' shorten to match
		Dim LinesThisCol As Integer = 0
		Dim LinesNextCol As Integer = 0
		Dim NextVpNextCol As Boolean = False
		Dim LinesThisColOtherCol As Integer = 0
		Dim LinesNextColOtherCol As Integer = 0
		Dim NextVpNextColOtherCol As Boolean = False

		' With no alignment option neither column is shortened.
		If m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.None Then
			Exit Sub
		End If

		GatherVersePointsOnPage()
		Dim NextVp As DGVersePoint = Nothing
		Dim OtherColNextVp As DGVersePoint = Nothing
		Dim tfbody, otherColTfBody As IDTextFrame
		Dim VpsCurCol, vpsonOtherColPage As List(Of DGVersePoint)
		Dim chapterhiddencharstyle_ActiveCol, chapterhiddencharstyle_OtherCol As String
		Dim CurCol_VersificationDefinition, OtherCol_VersificationDefinition As ScrVers

		If m_ActiveCol = ClsDGPage.DGCols.DGPrimary Then
			tfbody = m_BodyFrame_Primary
			otherColTfBody = m_BodyFrame_Secondary
			VpsCurCol = m_VersePoints_Primary
			vpsonOtherColPage = m_VersePoints_Secondary
			' Each column marks chapters with its own hidden character style, which is used when
			' scanning its next frame.
			chapterhiddencharstyle_ActiveCol = "hiddenChapter"
			chapterhiddencharstyle_OtherCol = "hiddenChapter_Diglot"
			CurCol_VersificationDefinition = m_ScrPrimary.Settings.Versification
			OtherCol_VersificationDefinition = m_ScrSecondary.Settings.Versification
		Else
			tfbody = m_BodyFrame_Secondary
			otherColTfBody = m_BodyFrame_Primary
			VpsCurCol = m_VersePoints_Secondary
			vpsonOtherColPage = m_VersePoints_Primary
			chapterhiddencharstyle_ActiveCol = "hiddenChapter_Diglot"
			chapterhiddencharstyle_OtherCol = "hiddenChapter"
			CurCol_VersificationDefinition = m_ScrSecondary.Settings.Versification
			OtherCol_VersificationDefinition = m_ScrPrimary.Settings.Versification
		End If

		If Not VpsCurCol.Any Then
			If Not vpsonOtherColPage.Any Then
				Exit Sub
			ElseIf Left(tfbody.Paragraphs.LastItem.AppliedParagraphStyle.Name, 1) = "i" Then
				'Active col has Intro text but no verses
				Dim introPara As Paragraph = FindPreviousIntroPara(otherColTfBody, vpsonOtherColPage.First.HiddenText)
				If introPara Is Nothing Then
					' Without an earlier intro paragraph the other column is collapsed to almost
					' no height.
					SetFrameHeight(otherColTfBody, 0.01)
				Else
					SetFrameBottom(otherColTfBody, GetBaseline(introPara.Lines.LastItem) + introPara.Lines.LastItem.descent)
				End If
				Exit Sub
			Else
				' No verse points here and no intro text: the other column is cut at its first
				' verse point's line.
				SetColHeight(otherColTfBody, vpsonOtherColPage.First, 0)
			End If
		Else
			If Not vpsonOtherColPage.Any Then
				Exit Sub
			End If

			Dim VpThisCol As DGVersePoint = VpsCurCol.Last
			LinesToNextVp(VpsCurCol, VpThisCol, NextVp, LinesThisCol, LinesNextCol, _
				chapterhiddencharstyle_ActiveCol, NextVpNextCol, CurCol_VersificationDefinition, _
				OtherCol_VersificationDefinition)
			Dim VpOtherCol As DGVersePoint
			VpOtherCol = FindMatchingVersePoint(VpThisCol, vpsonOtherColPage, NextVp)
			If VpOtherCol Is Nothing Then 'if OtherCol has no overlapping verses in current frame (for instance, a 2-col page with the current
				' column having a chap or verse para for some omitted verses in Psalms 110 and the following verse V1 of Psalms 111 and
				' the next (Other col on page) has all verses from Psalms 110 and going strait into Psalm 111v2 and on.
				Exit Sub
			End If

			LinesToNextVp(vpsonOtherColPage, VpOtherCol, OtherColNextVp, LinesThisColOtherCol, _
				LinesNextColOtherCol, chapterhiddencharstyle_OtherCol, NextVpNextColOtherCol, _
				OtherCol_VersificationDefinition, CurCol_VersificationDefinition)

			' Both next verse points fall on the same side with no lines before them in the next
			' column, and nothing overflows: the columns already line up.
			If NextVpNextCol = NextVpNextColOtherCol AndAlso LinesNextCol = 0 _
			AndAlso LinesNextColOtherCol = 0 AndAlso Not Overflows() Then
				Exit Sub
			End If

			' AndAlso binds tighter than OrElse, so this exits when all three counts agree, or
			' when this is the document's last page and nothing overflows.
			If NextVpNextCol = NextVpNextColOtherCol AndAlso LinesThisCol = LinesThisColOtherCol _
			AndAlso LinesNextCol = LinesNextColOtherCol OrElse m_Pg.Name = m_IdDoc.Pages.LastItem.name _
			AndAlso Not Overflows() Then
				Exit Sub
			End If

			' The other column's next verse point is in its next frame with the same leading line
			' count as this column's, so no change is made.
			If NextVpNextColOtherCol AndAlso LinesNextCol = LinesNextColOtherCol Then Exit Sub

			Dim missingLinesOtherCol As Integer
			'Here we figure out what state we are going to try to put the shortest col in.
			If LinesNextColOtherCol = 0 AndAlso NextVpNextCol Then
				'Up until mid-Nov 2013 an extra space para was always returned as BLine
				'code in SetColHeight always added one line to compensate.
				missingLinesOtherCol = LinesThisColOtherCol - LinesNextCol
			ElseIf LinesNextColOtherCol = 0 Then
				' Example: 5 lines here and 2 in the next column gives 2, one fewer than when the
				' next verse point really sits in the next column.
				missingLinesOtherCol = LinesThisColOtherCol - LinesNextCol - 1
			Else
				' Example: 5 lines here, 1 in the other column's next frame and 2 in this column's
				' next frame gives 4.
				missingLinesOtherCol = LinesThisColOtherCol + LinesNextColOtherCol - LinesNextCol
			End If

			' SetColHeight walks this many lines past the verse point's line, so the count is kept
			' between 0 and the lines that follow it here (a computed 7 with 5 lines becomes 5).
			If missingLinesOtherCol < 0 Then
				missingLinesOtherCol = 0
			ElseIf missingLinesOtherCol > LinesThisColOtherCol Then
				missingLinesOtherCol = LinesThisColOtherCol
			End If

			SetColHeight(otherColTfBody, VpOtherCol, missingLinesOtherCol)
		End If
	End Sub

	Private Sub SetColHeight(tf As IDTextFrame, vp As DGVersePoint, addlLines As Integer)
		If vp Is Nothing Then
			Exit Sub
		End If

		Dim newBound As Double
		Dim ln As Line = DirectCast(vp.HiddenText.Lines.FirstItem, Line)
		newBound = BLine(ln)
		For i As Integer = 1 To addlLines
			ln = DirectCast(IDUtilities.MyParentTextFrame(ln).Lines.NextItem(ln), Line)
			newBound = BLine(ln)
		Next

		' Use leading to size column
		Dim leading As Double
		If ln.Leading = InDesign.idLeading.idAuto Then
			'This is usually the case for Scripture Reference Chapter Heads due to the font size
			leading = ln.PointSize * (ln.AutoLeading / 100)
		Else
			leading = ln.Leading
		End If

		' A difference under one line's leading (less a point) counts as the same height, so the
		' frame is left alone.
		If DoubleEquals(ConvertUnits(newBound, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc), _
			ConvertUnits(BLine(tf.Lines.LastItem), MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc), (leading - 1)) Then
			' Then this column is already at the greater height.
			Exit Sub
		End If

		Dim bnds As Object = tf.GeometricBounds
		' The bottom is set at the target line's baseline plus its descent so that line's
		' descenders stay inside the frame.
		bnds(2) = newBound + ln.Descent
		tf.GeometricBounds = bnds

		' If this column is too short, due to rounding or otherwise and text is overflowing, then add some more space to avoid overflow
		' but change it only plus or minus one interline space for safety.
		For i As Integer = 1 To 2
			If PageValue(m_Pg) < PageValue(m_IdDoc.Pages.IDLast) AndAlso _
					IDUtilities.MyParentPage(IDUtilities.MyParentTextFrame(ln)).Name <> IDUtilities.MyParentPage(tf).Name Then
				bnds(2) = bnds(2) + ConvertUnits(leading, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
				tf.GeometricBounds = bnds
			End If
		Next


		' Frame heights changed, so the verse points are gathered again.
		GatherVersePointsOnPage()
	End Sub

	'For whichever col is shortest, find the closest matching verse point (smaller and not larger) to determine how many lines that col needs to be to match.
	Private Function FindMatchingVersePoint(vpToMatch As DGVersePoint, _
			otherColVersePoints As List(Of DGVersePoint), nextVp As DGVersePoint) As DGVersePoint

		Dim returnVp As DGVersePoint = Nothing
		Dim i As Integer
		' Scanning from the end means the latest matching verse point in the other column wins.
		For i = otherColVersePoints.Count - 1 To 0 Step -1
			Dim vpOther As DGVersePoint = otherColVersePoints(i)
			If m_DocPrefs_Primary.DiglotRespectVersification Then
				' Here the other column's verse points are compared through their mapping to this
				' column's versification.
				If vpToMatch.Chapter = vpOther.ChapterInOtherColVersification Then
					If vpToMatch.LastVerse = vpOther.LastVerseInOtherColVersification Then
						returnVp = vpOther
						Exit For
					ElseIf vpToMatch.LastVerse >= vpOther.FirstVerseInOtherColVersification AndAlso _
							vpToMatch.LastVerse < vpOther.LastVerseInOtherColVersification Then
						returnVp = vpOther
						Exit For
					End If
				End If
			Else
				If vpToMatch.Chapter = vpOther.Chapter Then
					'nextvp check, as matching broke when vptoMatch was last verse of Ps 21:3-Ps21:8
					If vpToMatch.LastVerse < vpOther.LastVerse Then
						If nextVp IsNot Nothing AndAlso nextVp.FirstVerse = 1 Then
							returnVp = vpOther
							Exit For
						End If
					End If

					If vpToMatch.LastVerse = vpOther.LastVerse Then
						returnVp = vpOther
						Exit For
					ElseIf vpToMatch.LastVerse >= vpOther.FirstVerse AndAlso _
							vpToMatch.LastVerse < vpOther.LastVerse Then
						returnVp = vpOther 'this case added for complex chapter/verse sections
						Exit For
					End If
				ElseIf vpToMatch.Chapter = vpOther.Chapter - 1 Then
					If vpOther.FirstVerse = 1 Then
						If i > 0 Then
							' checks first if there is such an earlier vp and
							' returns it or just nothing.
							returnVp = otherColVersePoints(i - 1)
						Else
							Continue For
						End If
					Else
						Continue For
					End If
				End If
			End If
		Next i

		Return returnVp

	End Function

	'Roughly calculate lines in CurrentCol after VP
	Private Function LinesInColAfterVp(vp As DGVersePoint) As Integer

		Dim ln As Line = DirectCast(vp.HiddenText.Lines.FirstItem, Line)

		Dim LastLineIndexThisCol As Integer = _
			IDUtilities.MyParentTextFrame(ln).Lines.LastItem.index

		LinesInColAfterVp = 0

		Do Until ln.Index = LastLineIndexThisCol
			' Keep-with-next lines are not counted, and counting stops before the frame's last
			' line, so a verse point on the last line gives 0.
			If ln.KeepWithNext = 0 Then
				LinesInColAfterVp += 1
			End If
			ln = DirectCast(IDUtilities.MyParentTextFrame(ln).Lines.NextItem(ln), Line)
		Loop

	End Function

	'Roughly calculate lines in other col before VP
	Private Function LinesInColBeforeVp(vp As DGVersePoint) As Integer

		Dim ln As Line = DirectCast(vp.HiddenText.Lines.FirstItem, Line)
		If TypeOf (ln.Parent) Is Cell Then
			' A verse point inside a table cell triggers a warning that split tables balance
			' poorly; counting still goes on.
			WarningForm.ShowWarning("Publishing Assistant does not balance columns well " & _
						"when a table is split onto multiple pages in a diglot. " & _
						"You should manually verify and adjust each page with split tables.", _
					Localizer.Str("Publishing Assistant does not balance columns well " & _
						"when a table is split onto multiple pages in a diglot. " & _
						"You should manually verify and adjust each page with split tables."), _
					Localizer.Str("Diglot Tables"), MessageBoxButtons.OK, m_Job, WarningForm.WarningKey.TablesInDiglots)
		End If

		Dim firstLineIndexOtherCol As Integer = ln.Index
		Dim otherColTF As IDTextFrame = IDUtilities.MyParentTextFrame(ln)

		ln = DirectCast(otherColTF.Lines.FirstItem, Line)


		LinesInColBeforeVp = 0
		' Counts lines from the frame's top up to, but not including, the verse point's line,
		' skipping keep-with-next and DiglotExtraSpace lines.
		Do Until ln.Index >= firstLineIndexOtherCol
			'Because of the way we represent titles with multiple headers and/or footers, don't count an extra space lines.
			If ln.KeepWithNext = 0 AndAlso ln.AppliedParagraphStyle.name <> "DiglotExtraSpace" Then
				LinesInColBeforeVp += 1
			End If
			ln = DirectCast(otherColTF.Lines.NextItem(ln), Line)
		Loop

	End Function

	' Counts the lines from the given verse point to the next verse point, which may be
	' in the next column.
	Private Sub LinesToNextVp(versePoints As List(Of DGVersePoint), vp As DGVersePoint, _
			ByRef nextVp As DGVersePoint, ByRef LinesThisCol As Integer, _
			ByRef LinesNextCol As Integer, ByVal hiddenCharstyle As String, _
			ByRef NextVpNextCol As Boolean, curVrs As ScrVers, othVrs As ScrVers)

		Dim iVp As Integer
		' LinesThisCol is added to in the first branch, so callers start it at 0.
		NextVpNextCol = False
		' The loop stops one short of the end, so the last verse point finds its successor in the
		' next frame instead.
		For iVp = 0 To versePoints.Count - 2
			If vp.Equals(versePoints(iVp)) Then
				nextVp = versePoints(iVp + 1)
			End If
		Next

		If nextVp IsNot Nothing Then
			Dim lines As Lines = IDUtilities.MyParentTextFrame(vp.HiddenText).Lines
			Dim vpLine As Line = CType(vp.HiddenText.Lines.FirstItem, Line)
			Dim index As Int32 = nextVp.HiddenText.Lines.FirstItem.index
			' Only the lines strictly between the two verse points' lines are counted.
			Do While vpLine.Index < index
				vpLine = DirectCast(lines.NextItem(vpLine), Line)
				If vpLine.Index = index Then Exit Do
				If vpLine.KeepWithNext = 0 _
				AndAlso vpLine.AppliedParagraphStyle.name <> "DiglotExtraSpace" _
				Then
					LinesThisCol += 1
				End If
			Loop
		Else
			LinesThisCol = LinesInColAfterVp(vp)
			Dim versePointsNextColPage As List(Of DGVersePoint)
			Dim TfNext As IDTextFrame
			' On the last page no next frame is looked at.
			If PageValue(m_Pg) < PageValue(m_IdDoc.Pages.IDLast) Then
				TfNext = IDUtilities.MyParentTextFrame(vp.HiddenText).IDNextTextFrame(True)
				If TfNext.IsValid Then
					versePointsNextColPage = GatherVersePointsInFrame(TfNext, hiddenCharstyle, curVrs, othVrs)
				Else
					versePointsNextColPage = Nothing
				End If
			Else
				versePointsNextColPage = Nothing
			End If

			If versePointsNextColPage IsNot Nothing AndAlso versePointsNextColPage.Any Then
				nextVp = versePointsNextColPage.First
				NextVpNextCol = True
				LinesNextCol = LinesInColBeforeVp(nextVp)
			Else
				nextVp = Nothing
				NextVpNextCol = False
				LinesNextCol = 0
			End If
		End If

	End Sub

End Class
End Namespace
