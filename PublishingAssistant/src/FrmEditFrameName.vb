' Dialog for choosing the frame name that another frame is tied to. The caller passes the current
' name and a page definition. The combo box lists that page's frame names, leaving out the hidden
' name and, when manual sidebars are on, "sbar". OK refuses "sbar" in that case, and the caller
' reads the result from FrameName.
#Region "Option Statements"
Option Explicit On
Option Strict On
Option Infer Off
#End Region

Imports NetLoc

Namespace PublishingAssistant
Public Class FrmEditFrameName
    Private ReadOnly pd As SBPageDefinition

    ''' <summary>
    ''' The parameterless constructor is private, so every instance goes through the public one and
    ''' gets its caption and list.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
        NetLoc.ParatextLocalizer.Ctrl(Me)
    End Sub
    Public Sub New(currentValue As String, pagedef As SBPageDefinition, caption As String, hideFrameName As String)
        Me.New()
        Me.Icon = PaIcon
        Me.Text = caption
        pd = pagedef
        ComboBoxFrameNames.Items.Clear()
        If pagedef IsNot Nothing AndAlso pagedef.FrameDefs IsNot Nothing AndAlso pagedef.FrameDefs.Count > 0 Then
            ' DropDown style lets the user type a name that is not in the list; it is only set
            ' when the page has frame definitions.
            ComboBoxFrameNames.DropDownStyle = ComboBoxStyle.DropDown
            For Each sbfr As SBFrameProperties In pagedef.FrameDefs.Values
                ' Don't give any options that would cause confusion with PA generated frames:
                If sbfr.SbfName <> hideFrameName AndAlso (Not pagedef.ManualSideBars OrElse sbfr.SbfName <> "sbar") Then
                    ComboBoxFrameNames.Items.Add(sbfr.SbfName)
                End If
            Next
        End If
        ' A blank current value, or "sbar" under manual sidebars, leaves the box with no selection
        ' instead of showing that name.
        If currentValue <> "" AndAlso (Not pagedef.ManualSideBars OrElse currentValue <> "sbar") Then
            ComboBoxFrameNames.Text = currentValue
        Else
            ComboBoxFrameNames.SelectedIndex = -1
        End If
    End Sub
    ReadOnly Property FrameName As String
        Get
            Return ComboBoxFrameNames.Text
        End Get
    End Property
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Leaving DialogResult unset here keeps the dialog open, so the user must pick another
        ' name or cancel.
        If pd.ManualSideBars AndAlso ComboBoxFrameNames.Text = "sbar" Then
            MsgBox(Localizer.Str("You cannot glue or grow a frame to a manual sidebar because there is no guarantee that it will appear on every page."), MsgBoxStyle.Exclamation)
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
