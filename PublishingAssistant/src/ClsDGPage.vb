' Lays out one diglot page of an InDesign document, where a primary and a secondary scripture
' project each get a body column and a note frame. Init stores the document, the page, the
' preferences of both columns and both Paratext projects, then InitFrames finds the frames by
' their labels and raises events so the host can create any note, header or footer frame that is
' missing. Per-column work such as placing notes reads the _Active fields, so a column must be
' chosen with SetActiveColumn first. AdjustPage drives the layout: it sends overflow to a new
' page, balances chapters or paragraphs across the columns, then swaps the active column back and
' forth to fit notes and align the columns, and finally validates notes and overflows.
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions
Imports SIL.PublishingSolution
Imports NetLoc
Namespace PublishingAssistant
Partial Public Class ClsDGPage
    Inherits ClsPageBase


    ''' <summary>
    ''' Only the lists start filled; every frame, preference and project field stays Nothing until
    ''' Init runs, so Init must come before any other member.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub


    Protected m_VersePoints_Primary As New List(Of DGVersePoint)
    Protected m_VersePoints_Secondary As New List(Of DGVersePoint)
    ''' <summary>
    ''' InitFrames replaces only the primary inline-note and note-frame lists, so the secondary
    ''' lists keep whatever they held before.
    ''' </summary>
    Protected m_InlineNotes_Primary As New List(Of NoteInfo)
    Protected m_InlineNotes_Secondary As New List(Of NoteInfo)
    Protected m_NotesInNoteFrame_Primary As New List(Of NoteInfo)
    Protected m_NotesInNoteFrame_Secondary As New List(Of NoteInfo)
    ''' <summary>
    ''' Rebuilt by InitFrames from the page's graphic lines whose label is exactly "gutter".
    ''' </summary>
    Protected m_GutterRules As New List(Of InDesign.GraphicLine)
    ''' <summary>
    ''' PlaceNotesActiveCol places the file at this path into the active note frame.
    ''' </summary>
    Protected m_NotesPlaceFile As String = ""
    Protected m_DefaultNotesLeadingInPointsPrimaryNotes As Double = 0
    Protected m_DefaultNotesLeadingInPointsSecondaryNotes As Double = 0

    ' The frames, preferences and projects of the two columns; the _Active ones point at the
    ' column that SetActiveColumn chose.
    Protected m_BodyFrame_Primary, m_BodyFrame_Secondary, m_BodyFrame_Active As IDTextFrame
    Protected m_NoteFrame_Primary, m_NoteFrame_Secondary, m_NoteFrame_Active As IDTextFrame
    Protected m_DocPrefs_Primary, m_DocPrefs_Secondary, m_DocPrefs_Active As ClsDocPreferences
    Protected m_ScrPrimary, m_ScrSecondary, m_ScrActive As Paratext.Data.ScrText
    ''' <summary>
    ''' Starts as DGNone, so the _Active fields below are Nothing until a column is chosen.
    ''' </summary>
    Protected m_ActiveCol As DGCols = DGCols.DGNone
    Protected m_ExternalNotes_Primary, m_ExternalNotes_Secondary As Dictionary(Of String, String)
    Protected m_CommonDoc As ClsCommonDocumentProcedures

    ''' <summary>
    ''' Always returns two entries, primary first and then secondary; after Init neither is Nothing,
    ''' because InitFrames throws when either is missing.
    ''' </summary>
    Public Overrides ReadOnly Property BodyFrames As List(Of IDTextFrame)
        Get
            Dim rslt As New List(Of IDTextFrame)
            rslt.Add(m_BodyFrame_Primary)
            rslt.Add(m_BodyFrame_Secondary)
            Return rslt
        End Get
    End Property

    Public Enum DGCols
        DGNone = 0
        DGPrimary = 1
        DGSecondary = 2
    End Enum

    ''' <summary>
    ''' Raised when either body frame overflows; AdjustPage makes this page active again after the
    ''' handler returns.
    ''' </summary>
    Public Event NeedToAddPage(bodyFrame As IDTextFrame, secondaryBodyFrame As IDTextFrame)

    ''' <summary>
    ''' The handlers receive the frame ByRef and fill it in; InitFrames raises these only when the
    ''' frame was not found by its label.
    ''' </summary>
    Public Event CreateMissingHeaderFrame(pgOK As InDesign.Page, ByRef headerFrameOK As IDTextFrame)
    Public Event CreateMissingFooterFrame(pgOK As InDesign.Page, ByRef footerFrameOK As IDTextFrame)
    Public Event CreateMissingNoteFrames(pgOK As InDesign.Page, ByRef noteFramePrimary As IDTextFrame, ByRef noteFrameSecondary As IDTextFrame)

    Public Event GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String), activeCol As DGCols)

    ''' <summary>
    ''' Rebuilds this page's frame references from the labels of its page items, deletes degenerate
    ''' frames and frames whose content is rebuilt elsewhere, and ends with both body frames present
    ''' or an exception.
    ''' </summary>
    Private Sub InitFrames()
        m_NoteFrame_Primary = Nothing
        headerFrame = Nothing
        footerFrame = Nothing
        m_InlineNotes_Primary = New List(Of NoteInfo)
        m_NotesInNoteFrame_Primary = New List(Of NoteInfo)
        m_GutterRules = New List(Of InDesign.GraphicLine)
         With m_Pg
            Dim noOfAllPageItem = .AllPageItems.Count
            Dim idx As Integer
            ' Walks from the last item to the first, so deleting an item never shifts the index of
            ' an item that is still to be visited.
            For idx = noOfAllPageItem To 1 Step -1
                Dim testFrame As IDTextFrame
                If TypeOf (m_Pg.AllPageItems.Item(idx)) Is InDesign.TextFrame Then
                    testFrame = New IDTextFrame(.AllPageItems.Item(idx), False)
                    Dim geoBounds As Double() = Nothing
                    Try
                        geoBounds = Module1.DoubleArray(testFrame.GeometricBounds)
                    Catch ex As System.Runtime.InteropServices.COMException
                        If ex.ErrorCode = 30614 Then
                            'Text frame no longer exists.
                            testFrame.Delete()

                            Continue For
                        Else
                            Throw
                        End If
                    End Try

                    ' GeometricBounds are top, left, bottom, right. A frame whose bottom is above
                    ' its top, or whose right is left of its left, or either pair nearly equal,
                    ' has no area and is deleted; e.g. bounds 10, 5, 10, 40 give zero height.
                    If geoBounds(2) < geoBounds(0) OrElse geoBounds(3) < geoBounds(1) OrElse
                        MathUtilities.PrettyDarnClose(geoBounds(2), geoBounds(0)) OrElse MathUtilities.PrettyDarnClose(geoBounds(3), geoBounds(1)) Then
                        testFrame.Delete()
                    ElseIf testFrame.Label.ToLowerInvariant.StartsWith("body_diglotsecondarytext") Then
                            m_BodyFrame_Secondary = testFrame
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("body") Then
                            m_BodyFrame_Primary = testFrame
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("notedgsecondary") Then
                            m_NoteFrame_Secondary = testFrame
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("notedgprimary") Then
                            m_NoteFrame_Primary = testFrame
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("headerref") Then
                            headerFrame = testFrame
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("footer") Then
                            footerFrame = testFrame         'The footer text is pulled from somewhere else and therefore does not need to be retained.
                        ElseIf testFrame.Label.ToLowerInvariant.StartsWith("pgnum") Then
                            testFrame.Delete()              'The page number text is pulled from booklet data and is not required to be retained in the file.
                    End If
                End If
            Next idx
            ' Unlike the frame labels above, this compare is exact and case-sensitive.
            Dim noOfGraphicLines As Integer = .GraphicLines.Count
            For idx = 1 To noOfGraphicLines
                If .GraphicLines(idx).label = "gutter" Then m_GutterRules.Add(.GraphicLines.IDItem(idx))
            Next idx
        End With

        ' Each message is passed twice: once as plain English and once localized through
        ' Localizer.
        If m_BodyFrame_Primary Is Nothing Then
            Throw New InvalidPADataException("The primary body frame is missing from page " & m_Pg.Name & ". You may need to create this document again.",
                 String.Format(Localizer.Str("The primary body frame is missing from page {0}. You may need to create this document again."), m_Pg.Name))
        End If
        If m_BodyFrame_Secondary Is Nothing Then
            Throw New InvalidPADataException("The secondary body frame is missing from page " & m_Pg.Name & ". You may need to create this document again.",
                    String.Format(Localizer.Str("The secondary body frame is missing from page {0}. You may need to create this document again."), m_Pg.Name))

        End If
        ' Both note frames are passed ByRef whenever either one is missing, so the handler can
        ' supply only the missing one.
        If m_NoteFrame_Primary Is Nothing OrElse m_NoteFrame_Secondary Is Nothing Then
            RaiseEvent CreateMissingNoteFrames(m_Pg, m_NoteFrame_Primary, m_NoteFrame_Secondary)        'DTD-312
        End If

        If headerFrame Is Nothing Then
            RaiseEvent CreateMissingHeaderFrame(m_Pg, headerFrame)
        End If

        If footerFrame Is Nothing Then
            RaiseEvent CreateMissingFooterFrame(m_Pg, footerFrame)

        End If

    End Sub

    ''' <summary>
    ''' The secondary project is looked up by the name stored in the primary preferences, not in
    ''' docprefs_Secondary. ResetRuler runs before InitFrames, and the colour loop keeps the last
    ''' colour named "note error" in any letter case.
    ''' </summary>
    Public Overrides Sub Init(pg As InDesign.Page, iddoc As InDesign.Document, docPrefs As ClsDocPreferences, scr As Paratext.Data.ScrText, adjustmentProps As AdjustmentProperties, parentDoc As ClsDocument, job As Job, commonDoc_ As ClsCommonDocumentProcedures, Optional docprefs_Secondary As ClsDocPreferences = Nothing)
         m_Job = job
        m_IdDoc = iddoc
        m_Pg = pg
        m_CommonDoc = commonDoc_
        m_DocPrefs_Primary = docPrefs
        m_DocPrefs_Secondary = docprefs_Secondary
        m_AdjustmentProps = adjustmentProps

        m_ScrPrimary = scr
        m_ScrSecondary = Paratext.Data.ScrTextCollection.Get(m_DocPrefs_Primary.DiglotSecondaryProjectName, False, False)


        ResetRuler()

        InitFrames()
        Dim tmpColor As InDesign.Color
        ' InDesign collections are 1-based, hence 1 To Count.
        For ii As Integer = 1 To m_IdDoc.Colors.Count
            tmpColor = m_IdDoc.Colors.Item(ii)
            If LCase(tmpColor.Name) = "note error" Then m_ColorYellow = tmpColor
        Next
    End Sub


    ''' <summary>
    ''' Casts the interface arguments to their concrete classes and forwards them to the overload
    ''' above; CType throws InvalidCastException if another implementation is passed.
    ''' </summary>
    Public Overrides Sub Init(pg As InDesign.Page, iddoc As InDesign.Document, docPrefs As Interfaces.IDocPreferences, scr As Paratext.Data.ScrText, adjustmentProps As AdjustmentProperties, parentDoc As Interfaces.IDocument, job As Job, commonDoc_ As Interfaces.ICommonDocumentProcedures, Optional docprefs_Secondary As Interfaces.IDocPreferences = Nothing)
        Init(pg, iddoc, CType(docPrefs, ClsDocPreferences), scr, adjustmentProps, CType(parentDoc, ClsDocument), job, CType(commonDoc_, ClsCommonDocumentProcedures), CType(docprefs_Secondary, ClsDocPreferences))
    End Sub


    ''' <summary>
    ''' A selection inside the secondary body frame gives DGSecondary, and any other text frame,
    ''' note frames included, gives DGPrimary. With no selection, or no text frame above it, the
    ''' result is DGNone. Frames are matched by Index, not by reference.
    ''' </summary>
    Public Function DetermineActiveColFromSelection() As DGCols
        Dim rslt As DGCols = DGCols.DGNone
        With m_IdDoc
            Dim selectedTF As IDTextFrame = TfFromSelection(m_IdDoc)
            If selectedTF IsNot Nothing Then
                If selectedTF.Index = m_BodyFrame_Secondary.Index Then
                    rslt = DGCols.DGSecondary
                Else
                    rslt = DGCols.DGPrimary
                End If
            End If
        End With
        Return rslt
    End Function

    ''' <summary>
    ''' Takes the first selected object. If it is itself a text frame, it is wrapped and returned;
    ''' otherwise the code climbs its parents until it reaches a text frame, and returns Nothing if
    ''' the climb ends at the page, the application or Nothing.
    ''' </summary>
    Private Function TfFromSelection(idDoc As InDesign.Document) As IDTextFrame
        Dim selection As Object
        With idDoc
            Dim SelectedTF_MP As Object = Nothing 'Added as Long as it does not affect the existing changes   
            If .IDSelection.Count > 0 Then
                selection = .IDSelection.IDFirst()
                If TypeOf selection Is InDesign.TextFrame OrElse TypeOf selection Is InDesign.EndnoteTextFrame Then Return New IDTextFrame(selection, False)
                SelectedTF_MP = selection.parent 'Added as Long as it does not affect the existing changes 
                ' Falls back to MyParentTextFrame when the selection reports no parent.
                If SelectedTF_MP Is Nothing Then SelectedTF_MP = IDUtilities.MyParentTextFrame(selection)
                If Not TypeOf SelectedTF_MP Is IDTextFrame Then
                    ' Climbing stops at a text frame, at the page, at Nothing, or at the application,
                    ' so the loop cannot run past the top of the object tree.
                    While Not (TypeOf SelectedTF_MP Is InDesign.Page)
                        If SelectedTF_MP Is Nothing OrElse TypeOf SelectedTF_MP Is InDesign.Application OrElse TypeOf SelectedTF_MP Is InDesign.TextFrame OrElse TypeOf SelectedTF_MP Is InDesign.EndnoteTextFrame Then Exit While
                        SelectedTF_MP = SelectedTF_MP.Parent
                    End While
                End If
                If TypeOf SelectedTF_MP Is InDesign.TextFrame OrElse TypeOf SelectedTF_MP Is InDesign.EndnoteTextFrame Then Return New IDTextFrame(SelectedTF_MP, False)
                ' MyParentTextFrame may already return a wrapped IDTextFrame, which is returned as
                ' it is.
                If TypeOf SelectedTF_MP Is IDTextFrame Then Return SelectedTF_MP
            End If
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Each column's note frame is reset before its body frame, primary before secondary, and
    ''' paragraph defaults are restored last, once the frames are back to their defaults.
    ''' </summary>
    Public Sub ResetPageToDefaults(Optional ByVal ignoreExtraSpaceParas As Boolean = False)
        ResetNoteFrame(m_NoteFrame_Primary)
        ResetBodyFrame(m_BodyFrame_Primary, ignoreExtraSpaceParas)
        ResetNoteFrame(m_NoteFrame_Secondary)
        ResetBodyFrame(m_BodyFrame_Secondary, ignoreExtraSpaceParas)
        ResetPageParasToDefaults()
    End Sub

    ''' <summary>
    ''' Skips a column whose body holds only white space; each column uses its own preferences for
    ''' the CJK setting.
    ''' </summary>
    Private Sub ResetPageParasToDefaults()
        Dim tmpPageCol As PAColumn

        If Not String.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents) Then
            tmpPageCol = New PAColumn(m_BodyFrame_Primary, m_AdjustmentProps, m_DocPrefs_Primary.IsCJKJob)
            tmpPageCol.ResetToDefaultValues()
        End If

        If Not String.IsNullOrWhiteSpace(m_BodyFrame_Secondary.IDContents) Then
            tmpPageCol = New PAColumn(m_BodyFrame_Secondary, m_AdjustmentProps, m_DocPrefs_Secondary.IsCJKJob)
            tmpPageCol.ResetToDefaultValues()
        End If
    End Sub

    ''' <summary>
    ''' Compares the top and bottom of the active note frame, passing the active note line size to
    ''' DoubleEquals as well; it needs an active column to be set.
    ''' </summary>
    Public Function ActiveColNoteFrameIsZeroHeight() As Boolean
        Return MathUtilities.DoubleEquals(m_NoteFrame_Active.GeometricBounds(0), m_NoteFrame_Active.GeometricBounds(2), m_DocPrefs_Active.NoteLineSize)
    End Function

    ''' <summary>
    ''' Works only on the active column. With validate set it returns the first item of
    ''' ValidateNotes, otherwise True; it also returns True when renumbering stops note placement
    ''' early.
    ''' </summary>
    Public Overrides Function PlaceNotes(resetValidationStatus As Boolean, validate As Boolean) As Boolean
        PlaceNotesActiveCol()
        If validate Then
            Return ValidateNotes(True).Item1
        Else
            Return True
        End If
    End Function


    Public Sub PlaceNotesActiveCol()
        ' The note paragraph style name depends on the column: "noteText" for primary and
        ' "noteText_Diglot" otherwise.
        IDBugFixUtilities.FixCRsInNoteTextInFrame(m_BodyFrame_Active, m_IdDoc, CStr(IIf(m_ActiveCol = DGCols.DGPrimary, "noteText", "noteText_Diglot")))
        ' Footnotes are renumbered per page, then cross-references. If RenumberNotes returns
        ' False, the method stops before gathering or placing, and the note frame keeps its old
        ' contents.
        If m_DocPrefs_Active.FnoteRenumberingOptions = NoteRenumberingOptions.Page Then
            If Not m_CommonDoc.RenumberNotes("f", ActiveExternalNotes, m_ScrActive, GatherNotesInActiveBodyFrame("f"), m_DocPrefs_Active.HideFnoteCallee, "") Then Return
        End If
        If m_DocPrefs_Active.XrefRenumberingOptions = NoteRenumberingOptions.Page Then
            If Not m_CommonDoc.RenumberNotes("x", ActiveExternalNotes, m_ScrActive, GatherNotesInActiveBodyFrame("x"), m_DocPrefs_Active.HideXrefCallee, "") Then Return
        End If
        GatherNotesInActiveCol()
        CreateNotePlaceFileActiveCol(ActiveInlineNotes)

        'Place the text


        m_NoteFrame_Active.ParentStory.Contents = ""
        ' The story was emptied just above, so a place that fails with COM error code 2 is
        ' swallowed and leaves the note frame empty; any other COM error propagates.
        Try
            MyTextFramePlace(m_NoteFrame_Active, m_NotesPlaceFile)
        Catch ex As System.Runtime.InteropServices.COMException
            If ex.ErrorCode = 2 Then
                'Code to handle failure to place --- ignore
            Else
                Throw
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Lines up the first baselines of the two columns by raising the minimum first-baseline offset
    ''' of the column with the smaller body line size. A first paragraph whose style name contains
    ''' "enablecoltopextraspace" gets the difference, otherwise it gets the other column's line
    ''' size. E.g. primary 11 and secondary 13 give the primary frame 2 or 13. Equal sizes, empty
    ''' frames and non-body frames are left alone, and the value is written only when it differs
    ''' noticeably.
    ''' </summary>
    Private Sub SetTfMinimumFirstBaselineOffset(tf As IDTextFrame)

        Dim mfbo As Double

        If tf Is m_BodyFrame_Primary Then
            If m_DocPrefs_Primary.BodyLineSize < m_DocPrefs_Secondary.BodyLineSize AndAlso tf.Lines.Count > 0 Then
                If tf.Lines.FirstItem.appliedparagraphstyle.name.ToString().Contains("enablecoltopextraspace", StringComparison.OrdinalIgnoreCase) Then
                    mfbo = m_DocPrefs_Secondary.BodyLineSize - m_DocPrefs_Primary.BodyLineSize
                    If Not MathUtilities.PrettyDarnClose(tf.TextFramePreferences.MinimumFirstBaselineOffset, mfbo) Then tf.TextFramePreferences.MinimumFirstBaselineOffset = mfbo
                Else
                    If Not MathUtilities.PrettyDarnClose(tf.TextFramePreferences.MinimumFirstBaselineOffset, m_DocPrefs_Secondary.BodyLineSize) Then tf.TextFramePreferences.MinimumFirstBaselineOffset = m_DocPrefs_Secondary.BodyLineSize
                End If
            End If
        ElseIf tf Is m_BodyFrame_Secondary Then
            If m_DocPrefs_Primary.BodyLineSize > m_DocPrefs_Secondary.BodyLineSize AndAlso tf.Lines.Count > 0 Then
                If tf.Lines.FirstItem.appliedparagraphstyle.name.ToString().Contains("enablecoltopextraspace", StringComparison.OrdinalIgnoreCase) Then
                    mfbo = m_DocPrefs_Primary.BodyLineSize - m_DocPrefs_Secondary.BodyLineSize
                    If Not MathUtilities.PrettyDarnClose(tf.TextFramePreferences.MinimumFirstBaselineOffset, mfbo) Then tf.TextFramePreferences.MinimumFirstBaselineOffset = mfbo
                Else
                    If Not MathUtilities.PrettyDarnClose(tf.TextFramePreferences.MinimumFirstBaselineOffset, m_DocPrefs_Primary.BodyLineSize) Then tf.TextFramePreferences.MinimumFirstBaselineOffset = m_DocPrefs_Primary.BodyLineSize
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when notes fit, the columns align and no overflow remains. The notes step runs
    ''' only for the column or columns that have text.
    ''' </summary>
    Public Function AdjustPage(doNotShrink As Boolean) As Boolean

        Dim DefaultLeadingOfParaBeingShifted As Double
        Dim parasToBeRemovedFromPageEnd As New List(Of InDesign.Paragraph)
        Dim bodyFramesAreEmpty As Boolean

        AdjustPage = True        'Lets hope that things work nicely... 


        ' Puts the columns back in their normal left/right positions before measuring.
        If ColsAreSwapped() Then SwapLRPageColPositions(False)

        If m_BodyFrame_Primary.Overflows OrElse m_BodyFrame_Secondary.Overflows Then
            RaiseEvent NeedToAddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary)
            MySetActivePage(m_Pg)
        End If

        ' Nothing to fit when the page and both note frames are empty.
        If PageIsEmpty AndAlso TextFrameIsEmpty(m_NoteFrame_Primary) AndAlso TextFrameIsEmpty(m_NoteFrame_Secondary) Then
            Return True
        End If

        ' True when either body is blank, not only when both are.
        bodyFramesAreEmpty = String.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents) OrElse String.IsNullOrWhiteSpace(m_BodyFrame_Secondary.IDContents)

        SetTfMinimumFirstBaselineOffset(m_BodyFrame_Primary)
        SetTfMinimumFirstBaselineOffset(m_BodyFrame_Secondary)

        ' Single-column case: only the column with text is adjusted, and if both are blank the
        ' secondary column is chosen.
        If bodyFramesAreEmpty Then
            SetActiveColumn(If(String.IsNullOrWhiteSpace(m_BodyFrame_Primary.IDContents), DGCols.DGSecondary, DGCols.DGPrimary))
            Dim singleColumn As Boolean = False
            AdjustPage = AdjustNotesActiveCol(singleColumn, doNotShrink)
        Else
            ' The alignment mode comes from the primary preferences only. The balancing routines
            ' return paragraphs that may later be removed from the page end; with no alignment the
            ' list is empty.
            If m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChapters Then
                parasToBeRemovedFromPageEnd = BalanceChaptersOnPage()
            ElseIf m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs OrElse
                    m_DocPrefs_Primary.DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads Then
                parasToBeRemovedFromPageEnd = BalanceParagraphsOnPage()
            Else
                parasToBeRemovedFromPageEnd = New List(Of InDesign.Paragraph)
            End If
            'Adjust the text to make room for the notes.

            'first, do the Active Column
            SetActiveColumn(ColEndingWithLowestRef)
            ' Starts with the column whose text ends at the lower reference. Each of up to four
            ' passes fits notes, aligns, shortens the other column to match, swaps, fits the other
            ' column's notes, drops removable paragraphs, aligns and swaps back. A failed note fit
            ' ends the loop with False; alignment plus valid notes ends it with True.
            For ii = 1 To 4

                Dim singleColumn As Boolean = False
                AdjustPage = AdjustNotesActiveCol(singleColumn, doNotShrink)
                If Not AdjustPage Then Exit For

                PerformDiglotAlignment(parasToBeRemovedFromPageEnd)
                ShortenOtherColToMatchActive()
                SwapActiveColumn()

                singleColumn = False
                AdjustPage = AdjustNotesActiveCol(singleColumn, doNotShrink)
                If Not AdjustPage Then
                    Exit For
                End If

                ' A candidate whose last frame is on another page has its leading collapsed to
                ' 0.000001 to test whether it would then end on this page. If it does, the
                ' original leading, e.g. 14, is restored; if not, the paragraph is deleted and
                ' removed from the list.
                For Each parToBeRemoved As InDesign.Paragraph In ListUtilities.ListReverse(parasToBeRemovedFromPageEnd)
                    If parToBeRemoved.ParentTextFrames.Count > 0 AndAlso (IDUtilities.MyParentPage(parToBeRemoved.ParentTextFrames.LastItem).Name <> m_Pg.Name) Then
                        'Headline is a candidate for removal from column
                        DefaultLeadingOfParaBeingShifted = ParaLeading(parToBeRemoved)
                        parToBeRemoved.Leading = 0.000001
                        If IDUtilities.MyParentPage(parToBeRemoved.ParentTextFrames.LastItem).Name = m_Pg.Name Then
                            parToBeRemoved.Leading = DefaultLeadingOfParaBeingShifted
                        Else
                            parToBeRemoved.Delete()
                            parasToBeRemovedFromPageEnd.Remove(parToBeRemoved)
                        End If
                    End If
                Next

                PerformDiglotAlignment(parasToBeRemovedFromPageEnd)

                ShortenOtherColToMatchActive()

                SwapActiveColumn()
                ' The swap above leaves the first-chosen column active again before alignment is
                ' checked once more.
                If PerformDiglotAlignment(parasToBeRemovedFromPageEnd) AndAlso ValidateNotes().Item1 Then Exit For
            Next
        End If

        ' Final checks: notes first, then overflow. An overflow raises NeedToAddPage, and the
        ' result is what ValidateOverflows(True) returns after that.
        If AdjustPage Then
            AdjustPage = ValidateNotes(True).Item1
            If AdjustPage Then
                Dim noOverflow = ValidateOverflows(False)
                If Not noOverflow Then RaiseEvent NeedToAddPage(m_BodyFrame_Primary, m_BodyFrame_Secondary)
                AdjustPage = ValidateOverflows(True)
            End If

            ' A paragraph with no parent frames gets an empty page name, so it is treated as off
            ' this page and deleted as well. The frames are shortened to their last line before
            ' each deletion.
            For Each paToBeRemoved As InDesign.Paragraph In ListUtilities.ListReverse(parasToBeRemovedFromPageEnd)
                Dim pgNameOfLastBodyTextFrame As String

                Dim tfs As List(Of IDTextFrame) = paToBeRemoved.IDParentTextFrames
                If tfs.Count = 0 Then
                    pgNameOfLastBodyTextFrame = ""
                Else
                    pgNameOfLastBodyTextFrame = IDUtilities.MyParentPage(tfs.Last).Name
                End If

                If pgNameOfLastBodyTextFrame <> m_Pg.Name Then
                    ShortenFramesToLastLine()
                    paToBeRemoved.Delete()
                    parasToBeRemovedFromPageEnd.Remove(paToBeRemoved)
                End If
            Next

            ' When notes are not pinned to the page bottom, each column's note frame is moved
            ' under its body, primary then secondary, which leaves the secondary column active.
            If Not m_DocPrefs_Primary.DiglotFnFrameAtBottom Then
                ShortenFramesToLastLine()

                SetActiveColumn(DGCols.DGPrimary)
                SetFnFrameUnderBody()
                SetActiveColumn(DGCols.DGSecondary)
                SetFnFrameUnderBody()
            End If

        End If

    End Function

End Class


''' <summary>
''' A verse point of the VB diglot page: the program's VersePoint with the hidden chapter text
''' range it was found at (the VB pages find their verse points by the hidden chapter style).
''' </summary>
Public Class DGVersePoint
    Inherits VersePoint
    Public HiddenText As InDesign.TextStyleRange
End Class
End Namespace
