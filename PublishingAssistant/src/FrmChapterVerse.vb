' Dialog for entering a chapter and verse: it localizes its controls, mirrors them for
' right-to-left UI once shown, and ends with OK via Go To.
Imports System.ComponentModel
Imports NetLoc
Imports PublishingAssistant.Utilities
Namespace PublishingAssistant
Public Class FrmChapterVerse
	Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)
        Icon = Module1.PaIcon
    End Sub

	Private Sub OK_Click(sender As Object, e As EventArgs) Handles ButtonGoTo.Click
        DialogResult = DialogResult.OK
        Hide()
    End Sub

	Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

	Private Sub TextBoxChapter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
        TextBoxChapter.KeyPress
        ' Separator keys jump to the verse box without being typed, so entering 3:16 leaves 3 in
        ' chapter and 16 in verse.
        If e.KeyChar = " "c OrElse e.KeyChar = "."c OrElse e.KeyChar = ":"c Then
            e.Handled = True
            TextBoxVerse.Focus()
        End If
    End Sub

	Private Sub FrmChapterVerse_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If PAGlobal.UiIsRTL Then WindowUtilities.SetControlsToRTL(Me)
    End Sub
End Class
End Namespace
