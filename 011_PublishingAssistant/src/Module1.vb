Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
''' <summary>
''' Helpers that the pages and forms of the program name as Module1: the program's icon, and
''' the page work that the program's utilities do.
''' </summary>
Public Module Module1

    Private m_PaIcon As Icon

    ''' <summary>The program's icon, shown by its forms (the same icon as the C# main form's).</summary>
    Public ReadOnly Property PaIcon As Icon
        Get
            If m_PaIcon Is Nothing Then m_PaIcon = ResourceUtilities.GetIconResource("PA7")
            Return m_PaIcon
        End Get
    End Property

    ''' <summary>Bounds as InDesign gives them (an array of objects) as an array of Double.</summary>
    Public Function DoubleArray(gb As Object) As Double()
        Return IDClassUtilities.DoubleArray(gb)
    End Function

    ''' <summary>True when the note frame stands in one column rather than across the page.</summary>
    Public Function NoteFrameIsNotPageWide(docPrefs As ClsDocPreferences) As Boolean
        Select Case docPrefs.NoteFrameStyle
            Case NoteFrameStylesEnum.NfInsideCol, NoteFrameStylesEnum.NfLeftCol, NoteFrameStylesEnum.NfOutsideCol, NoteFrameStylesEnum.NfRightCol
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function FixLineCausingNoBreakProblem(scr As Paratext.Data.ScrText, tf As IDTextFrame, defaultLeadingInRulerUnits As Double, idDoc As InDesign.Document) As Boolean
        Return IDBreakLineUtilities.FixLineCausingNoBreakProblem(scr, tf, defaultLeadingInRulerUnits, idDoc)
    End Function

    Public Function SetFrameBottomToClosestBaselineGrid(frame As Object, pg As InDesign.Page, mustMoveDown As Boolean, mustMoveUp As Boolean, isImage As Boolean, docPrefs As ClsDocPreferences) As Boolean
        Return IDUtilities.SetFrameBottomToClosestBaselineGrid(frame, pg, mustMoveDown, mustMoveUp, isImage, docPrefs)
    End Function

End Module
End Namespace
