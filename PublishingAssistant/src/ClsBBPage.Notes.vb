Imports PublishingAssistant.Documents
Imports PublishingAssistant.Extensions

Namespace PublishingAssistant
''' <summary>
''' The note work of a basic Bible page, which the program's own page class (BBPage, made for the
''' same page of the same document) does: placing, sizing and saving the notes, and validating them.
''' </summary>
Partial Public Class ClsBBPage

    Private m_PAPage As BBPage

    Private ReadOnly Property PAPage As BBPage
        Get
            If m_PAPage Is Nothing Then m_PAPage = BBPage.SafeCreate(m_CommonDoc.PADoc, m_Pg, New OperationOptions())
            Return m_PAPage
        End Get
    End Property

    ''' <summary>Places the notes whose callers are on the page into the note frame, and validates them when asked.</summary>
    Public Overrides Function PlaceNotes(resetValidationStatus As Boolean, validate As Boolean) As Boolean
        If Not PAPage.PlaceNotes(resetValidationStatus) Then Return False
        Return Not validate OrElse DoValidateNotes(False)
    End Function

    Public Overrides Sub SaveNoteEdits()
        PAPage.SaveNoteEdits()
    End Sub

    Public Overrides Sub SetMaxNoteFrameHeight(Optional noteframe As IDTextFrame = Nothing)
        PAPage.SetMaxNoteFrameHeight(noteframe)
    End Sub

    ''' <summary>Adjusts the page's text to its notes; keepGoing tells whether a note had to move on to the next page.</summary>
    Public Function AdjustPage(appendedParas As Boolean, ByRef keepGoing As Boolean, doNotShrink As Boolean, doNotValidatePics As Boolean, nestedCall As Boolean) As Boolean
        Dim options As OperationOptions = New OperationOptions().SetDoNotShrink(doNotShrink).SetDoNotValidateIllustrations(doNotValidatePics)
        Dim result As Boolean = PAPage.AdjustPage(appendedParas, keepGoing, options, nestedCall)
        NeedToRecalculateGutterRule = True
        Return result
    End Function

    ''' <summary>The note frame goes back to its place and size, holding the page's notes again.</summary>
    Private Sub ResetNoteFrame()
        If m_NoteFrame Is Nothing Then Return
        SetNoteFrameErrorStatus(False)
        If PlaceNotes(False, False) Then SetMaxNoteFrameHeight(m_NoteFrame)
    End Sub

    ''' <summary>The notes are complete and fit their frame; with showStatus the frame shows the result in its colour.</summary>
    Private Function DoValidateNotes(showStatus As Boolean) As Boolean
        Dim isValid As Boolean = PAPage.ValidateNotes(True, False, New OperationOptions().SetDoNotValidateIllustrations(True))
        If showStatus Then SetNoteFrameErrorStatus(Not isValid)
        Return isValid
    End Function

    ''' <summary>A one-column note frame stands in the column it belongs to on this page (inside or outside).</summary>
    Private Function ValidateSingleColNoteFramePosition() As Boolean
        If m_NoteFrame Is Nothing Then Return True
        Dim gb(3) As Double
        GeometryUtilities.AdjustGbInsideColOutsideColNoteFrameMargins(m_Pg, gb, m_DocPrefs, m_NoteFrame)
        Return PrettyDarnClose(gb(1), m_NoteFrame.IDGeometricBounds()(1))
    End Function

    ''' <summary>An illustration glued to the bottom of its column sits just above the note frame.</summary>
    Private Sub AdjustFigureAboveNotes(ig As InDesign.Group)
        If m_NoteFrame Is Nothing OrElse TextFrameIsEmpty(m_NoteFrame) Then Return
        Dim gb As Double() = ig.IDGeometricBounds()
        Dim offset As Double = IDUtilities.MyTextWrapOffset(ig.TextWrapPreferences.TextWrapOffset)(2)
        Dim shift As Double = m_NoteFrame.IDGeometricBounds()(0) - offset - gb(2)
        If Not PrettyDarnClose(shift, 0) Then ig.Move(Type.Missing, New Double() {0, shift})
    End Sub

    ''' <summary>The notes (of noteType, or all when it is empty) whose callers stand in the page's body frames.</summary>
    Private Sub GatherNotesOnPage(ByRef notes As List(Of NoteInfo), noteType As String)
        notes = New List(Of NoteInfo)
        Dim types As String() = If(noteType = "", New String() {"f", "x"}, New String() {noteType})
        For Each frame As IDTextFrame In BodyFrames
            If frame IsNot Nothing Then notes.AddRange(NoteUtilities.GatherNotesInObject(frame, m_IdDoc, m_DocPrefs, types))
        Next
    End Sub

    ''' <summary>A note frame with an error is coloured "note error"; else it takes its object style's colour again.</summary>
    Private Sub SetNoteFrameErrorStatus(showError As Boolean)
        If m_NoteFrame Is Nothing Then Return
        If showError Then
            If m_ColorYellow IsNot Nothing AndAlso m_NoteFrame.IDFillColorName() <> m_ColorYellow.Name Then m_NoteFrame.FillColor = m_ColorYellow
        ElseIf m_NoteFrame.IDFillColorName() <> m_NoteFrame.AppliedObjectStyle.IDFillColorName() Then
            m_NoteFrame.FillColor = m_NoteFrame.AppliedObjectStyle.FillColor
        End If
    End Sub

    Private Function ParaContainsNotes(p As InDesign.Paragraph) As Boolean
        If p.IDContents().Length = 0 Then Return False
        Return NoteUtilities.GatherNotesInObject(p, m_IdDoc, m_DocPrefs, "f", "x").Count > 0
    End Function

    ''' <summary>
    ''' The lowest baseline of the column's line grid (counted up from the bottom of the column, or
    ''' of the page's first body frame when no column is given, in whole body lines) that is not
    ''' below location.
    ''' </summary>
    Private Function LastPossibleBaselineAboveLocation(location As Double, idCol As IDTextFrame) As Double
        Dim bottom As Double = If(idCol, m_BodyFrames.First()).IDGeometricBounds()(2)
        Dim lineCount As Integer = CInt(Math.Ceiling((bottom - location) / m_DocPrefs.BodyLineSize - 0.000001))
        Return bottom - lineCount * m_DocPrefs.BodyLineSize
    End Function

End Class
End Namespace
