' Form whose constructors build and localize its controls and set its icon; passing True replaces
' the top label with a blue-highlighted notice that InDesign crashed or hung.
Imports System.Windows.Forms
Imports NetLoc

Namespace PublishingAssistant
Public Class FrmExceptionInformation

    Protected Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)
    End Sub

    Public Sub New(ByVal idFault As Boolean)
        ' Runs the protected constructor first, so lblTop exists and is already localized before
        ' it is changed below.
        Me.New()

        Me.Icon = PaIcon
        If idFault Then
            lblTop.Text = Localizer.Str("It looks like InDesign crashed or hung. Usually the Publishing Assistant team cannot do anything about this, but we collect this information, just in case we can find a way to work around this InDesign bug.", "", "", "")
            lblTop.ForeColor = System.Drawing.Color.DarkBlue
            lblTop.BackColor = System.Drawing.Color.DeepSkyBlue
        End If
    End Sub


End Class
End Namespace
