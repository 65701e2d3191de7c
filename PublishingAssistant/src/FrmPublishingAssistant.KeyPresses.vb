Namespace PublishingAssistant
Partial Public Class FrmPublishingAssistant

    ''' <summary>The modifier keys that, held alone, make the form act on a key (Control.ModifierKeys values).</summary>
    Private Enum DoubleKeyPress
        Ctrl = Keys.Control
    End Enum

    ''' <summary>Which modifier came with the key: Ctrl alone, or Shift without Alt.</summary>
    Private Enum CoupletResult
        ControlOnly
        ShiftOnly
    End Enum

    ''' <summary>A form this form owns is open, so the keys typed belong to it.</summary>
    Private ReadOnly Property ParaMarkInSubForm As Boolean
        Get
            Return OwnedForms.Any(Function(f) f.Visible)
        End Get
    End Property

    ''' <summary>
    ''' Keys on the selected illustration group: with Ctrl, + and - resize it by the job's amount;
    ''' with Shift, + or Up and - or Down resize it by one percent.
    ''' </summary>
    Private Sub ProcessKeyPress(couplet As CoupletResult, keyValue As Integer)
        Dim grp As InDesign.Group = IDUtilities.GetActiveIllustrationGroup()
        If grp Is Nothing Then Return
        Dim key As Keys = CType(keyValue, Keys)
        Dim amount As Double = If(couplet = CoupletResult.ControlOnly, 0, 1)
        If key = Keys.Add OrElse (couplet = CoupletResult.ShiftOnly AndAlso key = Keys.Up) Then
            ResizePicture(False, GetActivePicGrpCls(grp), amount)
        ElseIf key = Keys.Subtract OrElse (couplet = CoupletResult.ShiftOnly AndAlso key = Keys.Down) Then
            ResizePicture(True, GetActivePicGrpCls(grp), amount)
        End If
    End Sub

End Class
End Namespace
