Imports InDesign
Imports InDesign.idTextOrientation
Imports NetLoc
Imports PublishingAssistant.ClsDGPage
Imports PublishingAssistant.ClsPageBase
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports SIL.Core
Imports SIL.Scripture

Namespace PublishingAssistant
Partial Public Class ClsDGPage
    Inherits ClsPageBase
#Region "Set up the page for the active column"

#Region "Gather the verse points on the current page"
    ''' Finds the VersePoint in a text frame
    ''' <param name="tf">the text frame to search</param>
    ''' <param name="paraStyle">the paragraph style being searched for</param>
    Private Function findChapterParaStyle(ByVal tf As IDTextFrame,ByVal versePoints As List(Of DGVersePoint), ByVal paraStyle As String) As List(Of DGVersePoint)
        Dim vps As New List(Of DGVersePoint)
        ' One verse point is made per paragraph in the style, with its chapter taken from
        ' versePoints.
        Dim tsrs As List (Of Paragraph) = MyInDesignSearchForParagraphs (tf, paraStyle, m_IdDoc)
        For Each ch As Paragraph In tsrs
            Dim vp As New DGVersePoint 
            vp.HiddenText = ch.Characters.IDFirst.TextStyleRanges.IDFirst
            vp.Chapter = GetChapNumber(ch,versePoints) 
            vps.Add (vp)
        Next
        Return vps
    End Function
    
    Private Shared Function GetChapNumber(ByVal item As Object, ByVal versePoints As List(Of DGVersePoint)) As String
        For Each vp as DGVersePoint In versePoints
            ' This depends on versePoints being in page order. It returns the chapter of the first
            ' point whose baseline is at or below the item's, or Nothing when none is.
            If IDUtilities.GetBaseline(vp.HiddenText.Characters.FirstItem) >= IDUtilities.GetBaseline(item.Characters.FirstItem) Then
                Return vp.Chapter.ToString 
            End If
        Next
        Return Nothing
    End Function
    
    Private Shared Function findChapterCharStyle(ByVal versePoints As List(Of DGVersePoint)) As List(Of DGVersePoint)
        Dim chapStarts As New List(of DGVersePoint)
        For Each vp As DGVersePoint In versePoints
            ' A verse point whose first verse is 1 marks the start of a chapter.
            If vp.FirstVerse = 1 Then
                chapStarts.Add (vp)
            End If
        Next
        Return chapStarts
    End Function
    
    Private Shared Function findVerseParas(ByVal versePoints As List(Of DGVersePoint)) As List(Of DGVersePoint)
        Dim verseParas As New List(Of DGVersePoint)
        For vpCtr As Integer = 0 To versePoints.Count - 1
            Dim vp As DGVersePoint = DirectCast(versePoints(vpCtr),DGVersePoint)
            If vp.FirstVerse = 1 Then
                verseParas.Add (vp)
            Else
                Dim para As Paragraph = DirectCast(vp.HiddenText.Paragraphs.FirstItem, Paragraph)
                ' Only the first verse point of each paragraph is kept, which relies on
                ' versePoints being in text order.
                If verseParas.Count  > 0 AndAlso para.Index = verseParas.Last.HiddenText.Paragraphs.FirstItem.Index Then
                    Continue For 'This isn't the first verse point in this paragraph, so we already have it
                End If
                Dim ctr As Integer = 1
                ' Leading whitespace and characters in any style whose name starts with "v" are
                ' skipped, to find the first real character of the paragraph.
                Do While String.IsNullOrWhiteSpace (para.Characters(ctr).Contents) OrElse para.Characters(ctr).AppliedCharacterStyle.Name.Startswith ("v")
                    ctr += 1
                Loop
                If ctr >= para.Characters.Count - vp.HiddenText.Characters.Count OrElse para.Characters(ctr).Index <> vp.HiddenText.Characters(1).Index Then
                    Continue For 'This verse number is part of the chapter number, not a verse number (so ignore it).
                End If
                verseParas.Add (vp)
            End If
        Next
        Return verseParas
    End Function
    
    ''' <summary>
    ''' collects the versepoints on the page and puts the information in the VerseInfo array
    ''' This is ONLY done for the ACTIVE COLUMN
    ''' </summary>
    Private Sub GatherVersePointsOnPage ()
        ' Each column's verse points are mapped into the other column's versification.
        m_VersePoints_Primary = GatherVersePointsInFrame (m_BodyFrame_Primary, "hiddenChapter", m_ScrPrimary.Settings.Versification, m_ScrSecondary.Settings.Versification)
        m_VersePoints_Secondary = GatherVersePointsInFrame (m_BodyFrame_Secondary, "hiddenChapter_Diglot", m_ScrSecondary.Settings.Versification, m_ScrPrimary.Settings.Versification)
    End Sub
    
    Private Function GatherVersePointsInFrame(ByVal tf As IDTextFrame, ByVal charstyle As String, ByVal curVrs As ScrVers, ByVal othVrs As ScrVers) As List(Of DGVersePoint)
        Dim verseInfo As New List(Of DGVersePoint)
        ' A missing or empty frame gives an empty list.
        If tf Is Nothing OrElse tf.Contents = "" Then
            Return verseInfo
        End If
        Dim srch As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges (tf, charstyle, m_IdDoc)
        For Each item As TextStyleRange In srch
            AddTsrToVersePoints (verseInfo,item,srch,curVrs,othVrs) 
        Next 
        Return verseInfo
    End Function
    
    Private Sub AddTsrToVersePoints(ByVal versePoints As List(Of DGVersePoint), ByVal item As TextStyleRange, ByVal srch As List(Of TextStyleRange), ByVal curVrs As ScrVers, ByVal othVrs As ScrVers)
        Dim vp As New DGVersePoint 
        Dim hc As DGVersePoint = Nothing
        Dim c As New HiddenChapter (item, m_Pg.Name) 
        vp.Chapter = c.Chapter 
        vp.FirstVerse = c.FirstVerse
        vp.LastVerse = c.LastVerse
        vp.HiddenText = item
        ' Only the first point found for a given chapter and first verse is kept. Later duplicates
        ' are dropped.
        If versePoints.Any (Function (x) x.Chapter = vp.Chapter AndAlso x.FirstVerse = vp.FirstVerse) Then Return
        If vp.FirstVerse = 1 Then
            If versePoints.Count = 1 Then
                ' The one entry already in the list came from the first search hit. Clearing it
                ' leaves this chapter start as the first point.
                If srch.Count > 1 AndAlso item.Index = srch(1).Index Then
                    ' The 2nd verse point in a chapter is preceded on the page by a paragraph starting with
                    ' the verse number, in which case this paragraph will appear in the verse point list and have
                    ' atual first word of 2, and we'd prefer to record that as such
                    versePoints.RemoveAll (Function(ByVal s As DGVersePoint) True) 'clear the list
                End If
            End If
        End If
        If m_DocPrefs_Primary.DiglotRespectVersification Then
            Dim bookNum As Integer = Canon.BookIdToNumber (c.Book, True)
            ' BookIdToNumber gives 0 for an unrecognised book id, and in that case no mapping is
            ' recorded.
            If bookNum > 0 Then 
                ' A chapter of -1 is given the value 1 only while the VerseRef is built and
                ' mapped. It is then put back, and the other-column chapter stays -1.
                Dim hadNoChapterAsItAllContinuedFromLastPage As Boolean = (c.Chapter = -1)
                If hadNoChapterAsItAllContinuedFromLastPage Then
                    c.Chapter = 1
                End If
                Dim vRefInOtherColVersification As New VerseRef (c.ToString(),curVrs)
                ' A verse range needs the range-aware conversion so that both ends are mapped into
                ' the other versification.
                If vRefInOtherColVersification.Verse.IndexOf ("-", System.StringComparison.Ordinal) <> -1 Then
                    vRefInOtherColVersification.ChangeVersificationWithRanges (othVrs)
                Else
                    vRefInOtherColVersification.ChangeVersification (othVrs)
                End If
                If hadNoChapterAsItAllContinuedFromLastPage Then
                    c.Chapter = -1
                    vp.ChapterInOtherColVersification = -1
                Else
                    vp.ChapterInOtherColVersification = vRefInOtherColVersification.ChapterNum
                End If
                vp.FirstVerseInOtherColVersification = vRefInOtherColVersification.VerseNum
                vp.LastVerseInOtherColVersification = vRefInOtherColVersification.LastVerse
            End If
        End If 
        'If there's no versification for one column position it to start before the other column
        If vp.ChapterInOtherColVersification = Nothing Then 'If the versification hasn't been recorded after the checks above then there isn't any in the other column, so pretend it starts before the other column verse point.
            vp.ChapterInOtherColVersification = vp.Chapter
            vp.FirstVerseInOtherColVersification = vp.FirstVerse
            vp.LastVerseInOtherColVersification = vp.LastVerse
        End If
        versePoints.Add (vp)
    End Sub
    
#End Region

    Public Overrides Sub SaveNoteEdits()
        'Do nothing for diglot.
    End Sub

    Public Function Overflows() As Boolean
        ' Frames that are Nothing are skipped. Any one frame overflowing makes the page overflow.
        If m_BodyFrame_Primary IsNot Nothing Then
            If m_BodyFrame_Primary.Overflows Then Return True
        end if 
        If m_BodyFrame_Secondary  IsNot Nothing  Then
            If m_BodyFrame_Secondary.Overflows Then Return True
        end IF
        If m_NoteFrame_Primary  IsNot Nothing  Then
            If m_NoteFrame_Primary.Overflows Then Return True
        End If
        If m_NoteFrame_Secondary  IsNot Nothing  Then
            If m_NoteFrame_Secondary.Overflows Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Is both columns on the page empty?
    ''' </summary>
    ''' <returns>yes if the page is empty</returns>
    Public Function PageIsEmpty() As Boolean
        Dim IsEmpty As Boolean = False
        ' The page is empty only when both body frames are empty.
        If Not TextFrameIsEmpty (m_BodyFrame_Primary) Then Return False
        If Not TextFrameIsEmpty (m_BodyFrame_Secondary) Then Return False
        IsEmpty = True
        Return IsEmpty 
    End Function

    Public Sub ActiveColSetMaxNoteFrameHeight()
        SetMaxNoteFrameHeight (m_NoteFrame_Active)
    End Sub
    Public Overrides Sub SetMaxNoteFrameHeight(Optional ByVal noteframe As IDTextFrame = Nothing)
        If noteframe Is Nothing Then Exit Sub
        IDUtilities.MySetTextWrapType (noteframe, "idNone")
        ' Wrap is off, the top is raised to the margin and the bottom set on the bottom margin (a note
        ' frame Create Documents made ends below it, past LimitFrameToPage's tolerance) so the frame
        ' can grow to its full content height. Wrap is restored at the end.
        noteframe.GeometricBounds = (New Object() {m_DocPrefs_Primary.TopMargin, noteframe.GeometricBounds(1), m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom, noteframe.GeometricBounds(3)})
        FixPotentialNoBreakProblemInActiveNoteframe()
        
        If String.IsNullOrWhiteSpace (noteframe.ParentStory.IDContents) Then
            ' A whitespace-only story is emptied and the frame collapsed to zero height.
            noteframe.ParentStory.Contents = "" 
            ResizeNoteFrame (0, noteframe)
        Else
            ApplyObjectStyleToObject (m_IdDoc, noteframe, noteframe.AppliedObjectStyle, Not m_DocPrefs_Primary.NoteFrameBottomInsetSpacingDefault, False, False) 
            noteframe.Fit (idFitOptions.idFrameToContent) 'fitting twice because if it was previously overset and ther end of the file moved to this frame it'll only grow to accomodate one more line if we only do it once.
            noteframe.Fit (idFitOptions.idFrameToContent) ' Some times even this is not sufficient for extreme cases (eg. when the first character fell off the end and got put here). so now doing it three times.
            noteframe.Fit (idFitOptions.idFrameToContent) ' If it's only doing 1 then you need to figure out why (no good just doing it a third time).
        End If
        ' A non-zero length counts as True here.
        If Len (noteframe.Contents) Then LimitFrameToPage (noteframe) 
        PositionActiveNoteFrameAtBottom
        IDUtilities.MySetTextWrapType (noteframe, "idBoundingBoxTextWrap")
    End Sub
#End Region

    Private Sub GatherNotesInActiveCol()
        ActiveInlineNotes = GatherNotesInActiveBodyFrame
    End Sub

    Private Function GatherNotesInActiveBodyFrame(Optional noteType As String = "") As List(Of NoteInfo)
        If Len(m_BodyFrame_Active.Contents) = 0 Then Return New List(Of NoteInfo)
        ' The notes are found as the program marks them in the text (hidden note entries, "f0001"
        ' or "x0001", keyed by the story label). Only the types being typeset are gathered, and
        ' only noteType when one is given.
        Dim types As New List(Of String)
        If m_DocPrefs_Active.TypesetFNotes AndAlso (noteType = "" OrElse noteType = "f") Then types.Add("f")
        If m_DocPrefs_Active.TypesetXRefs AndAlso (noteType = "" OrElse noteType = "x") Then types.Add("x")
        If types.Count = 0 Then Return New List(Of NoteInfo)
        Return NoteUtilities.GatherNotesInObject(m_BodyFrame_Active, m_IdDoc, m_DocPrefs_Active, types.ToArray())
    End Function

    Private Function GetNotesInObject(ByVal inDesignObject As Object) As List(Of TextStyleRange)
        WaitForActiveColToSettle()
        ' Each column uses its own note character style, so only the active column's notes are
        ' found.
        Dim tag As String = CStr(IIf(m_ActiveCol = DGCols.DGPrimary, "noteText", "noteText_Diglot"))
        Return IDUtilities.MyInDesignSearchForTextStyleRanges(inDesignObject, tag, m_IdDoc)
    End Function

    Private Sub GatherNoteIdsInActiveNoteFrame()
        ActiveNotesInNoteFrame = New List(Of NoteInfo)
        Dim tsrs As TextStyleRanges = m_NoteFrame_Active.ParentStory.TextStyleRanges
        Dim ts As TextStyleRange
        Dim nt As NoteInfo
        Dim ctr As Integer
        For ctr = 1 To tsrs.Count
            ts = DirectCast(tsrs(ctr), TextStyleRange)
            If ts.AppliedCharacterStyle.Name = "noteId" Then
                nt = New NoteInfo
                nt.NoteId = CType(ts.Contents, String)
                If nt.NoteId.Length < 7 Then
                    Dim msg As String = $"The note identifiers are corrupted in the frame named ""{m_NoteFrame_Active.Label}"" on page ""{m_NoteFrame_Active.ParentPage.Name}"". You could try placing notes again on this page or creating the document again."
                    Dim msgLoc As String = String.Format(Localizer.Str("The note identifiers are corrupted in the frame named ""{0}"" on page ""{1}"". You could try placing notes again on this page or creating the document again."), m_NoteFrame_Active.Label, m_NoteFrame_Active.ParentPage.Name)
                    Throw New InvalidPADataException(msg, msgLoc)
                End If
                ' For an id built as five label characters, "_" and the note code, index 6 is the
                ' f or x. The length check above keeps Substring in range, but a shorter label
                ' prefix would shift this position.
                nt.NoteType = nt.NoteId.Substring(6, 1)
                ActiveNotesInNoteFrame.Add(nt)
            End If
        Next
    End Sub

    Private Sub CreateNotePlaceFileActiveCol(ByVal inlineNotesToPlace As List(Of NoteInfo))

        ' The file is overwritten on each call. The Unicode encoding is UTF-16 little-endian,
        ' which matches the <UNICODE-WIN> header written first.
        m_NotesPlaceFile = IO.Path.Combine(PAGlobal.IDApp.ActiveDocument.FilePath, "temp.txt")
        Using sw As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(m_NotesPlaceFile, False, System.Text.Encoding.Unicode)

            Dim NotePrefix As String
            Dim AddedAfterFnote As Boolean
            Dim x As Boolean
            Dim activeFrameNoteText As String
            With sw
                .Write("<UNICODE-WIN>" & vbCrLf)
                'Set note frame rule if needed
                NotePrefix = AppendDiglotNameIfDiglotCol
                ' With DiglotRules off, both columns share the unsuffixed rule styles.
                If Not m_AdjustmentProps.DiglotRules Then NotePrefix = ""
                ' The ruled style is used only when the preference is on and there is at least one
                ' note to place.
                If m_DocPrefs_Primary.NoteRule AndAlso inlineNotesToPlace.Any Then
                    .Write("<ParaStyle:note frame rule" & NotePrefix & "> " & vbCr)
                Else
                    .Write("<ParaStyle:note frame without rule" & NotePrefix & "> " & vbCr)
                End If


                'f footNotes go first
                'Set a flag to track whether an Fnote has gone in and initialyze to false
                AddedAfterFnote = False

                ' All footnotes are written before any cross-references, whatever the input order.
                For Each panote As NoteInfo In inlineNotesToPlace
                    If panote.NoteType = "f" Then
                        ' With separate lines, every footnote starts its own paragraph with a
                        ' return between them. Otherwise all footnotes share one paragraph.
                        If m_DocPrefs_Primary.FootnotesOnSeparateLines Then
                            If AddedAfterFnote Then
                                .Write(vbCr)
                            End If
                            .Write("<ParaStyle:f" & AppendDiglotNameIfDiglotCol() & ">")
                        Else
                            If Not AddedAfterFnote Then
                                .Write("<ParaStyle:f" & AppendDiglotNameIfDiglotCol() & ">")
                            Else
                                'don't add another <ParaStyle> 
                            End If
                        End If
                        activeFrameNoteText = GetNoteTextActiveCol(panote)
                        .Write("<CharStyle:noteId>" & panote.NoteId & "<CharStyle:>")
                        ' Mid$ is 1-based, so starting at Len(NoteId) - 4 drops the first
                        ' Len(NoteId) - 5 characters of the note text. For an 11-character id such
                        ' as five label characters, "_" and "f0012", the text is kept from
                        ' character 7 onward.
                        .Write(Trim$(RemoveEscapeChars((Mid$(activeFrameNoteText, Len(panote.NoteId) - 4)), True)))
                        AddedAfterFnote = True

                    End If
                Next
                'Now add xref notes
                x = False 'If the xref style hasn't gone in yet, this will be false
                For Each panote As NoteInfo In inlineNotesToPlace
                    If panote.NoteType = "x" Then
                        'Need to add xref style if not previously applied
                        If Not x Then
                            ' A return is needed before the x paragraph only if a footnote
                            ' paragraph was written.
                            If AddedAfterFnote Then 'Add a return
                                .Write(vbCr)
                            End If
                            .Write("<ParaStyle:x" & AppendDiglotNameIfDiglotCol() & ">")
                            x = True
                        End If
                        activeFrameNoteText = GetNoteTextActiveCol(panote)
                        .Write("<CharStyle:noteId>" & panote.NoteId & "<CharStyle:>")
                        .Write(Trim$(RemoveEscapeChars((Mid$(activeFrameNoteText, Len(panote.NoteId) - 4)), True)))
                        AddedAfterFnote = True
                    End If
                Next

                .Close()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Adds the constant DiglotName to the end of a paragraph style name for the secondary (right hand) column, but returns nothing for the primary column
    ''' </summary>
    ''' <returns>the style name and DiglotName if in a diglot column</returns>
    Private Function AppendDiglotNameIfDiglotCol() As String
        AppendDiglotNameIfDiglotCol = ""
        If m_ActiveCol = DGCols.DGSecondary Then
            AppendDiglotNameIfDiglotCol = "_Diglot"
        End If
    End Function
    Private Function PositionActiveNoteFrameAtBottom() As Boolean
        Dim PositionWasChanged As Boolean = False
        Dim nfbnds = m_NoteFrame_Active.GeometricBounds 
        ' The clone keeps the original edges for the comparison below, even when nfbnds is edited
        ' in place.
        Dim startingBounds = nfbnds.clone
        
        If String.IsNullOrWhiteSpace (m_NoteFrame_Active.ParentStory.Contents) Then
            ' The note frame may be empty because it's being used for its lines above the notes or below them,
            ' but we don't want the height of the notes to influence the distance from the lines, so we temporarily
            ' shrink the note frame here.
            m_NoteFrame_Active.ParentStory.Contents = "" 
            ResizeNoteFrame(0, m_NoteFrame_Active)
            nfbnds = m_NoteFrame_Active.GeometricBounds 
            PositionWasChanged = (Not PrettyDarnClose (nfbnds(0), startingBounds(0)) OrElse Not PrettyDarnClose (nfbnds(2), startingBounds(2)))
        Else
            Dim depthOfNoteFrame As Double = nfbnds(2) - nfbnds(0)
            ' On the first page with special footer page numbers, the frame ends at the top of the
            ' footer frame instead of the bottom margin.
            If m_Pg.ID = m_IdDoc.Pages.FirstItem.ID AndAlso m_DocPrefs_Primary.NeedSpecialFirstPageFooterPageNumbers Then
                nfbnds(2) = footerFrame.GeometricBounds(0)
            Else
                ' 0.101 pica is about 1.21 points, so the frame bottom sits just below the bottom
                ' margin.
                nfbnds(2) = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom + ConvertUnits(0.101, MeasuringUnits.MuPicas, MeasuringUnits.MuPoints, 2, m_IdDoc)
            End If
            ' The depth is kept, so the frame moves down without changing height.
            nfbnds(0) = nfbnds(2) - depthOfNoteFrame
            ' Bounds are written only when either edge moves beyond the tolerance. The return
            ' value reports whether the frame moved.
            If Not PrettyDarnClose (nfbnds(0), startingBounds(0)) OrElse Not PrettyDarnClose (nfbnds(2), startingBounds(2)) Then
                m_NoteFrame_Active.GeometricBounds = nfbnds
                PositionWasChanged = True
            End If
        End If
        Return PositionWasChanged
    End Function

End Class
End Namespace
