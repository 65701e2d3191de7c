' A dialog for starting a new job, built with the InDesign release in use. On OK it refuses
' print-on-demand for releases up to CS6. Otherwise it logs the chosen name and options and closes
' with DialogResult.OK.
Imports NetLoc

Namespace PublishingAssistant
Public Class FrmNewJob
  Private ReadOnly idRelease As IDReleases

Private Sub New()
  ' This call is required by the designer.
  InitializeComponent()

  ' localize
  NetLoc.ParatextLocalizer.Ctrl(Me)

  Me.Icon = PaIcon

End Sub

  Public Sub New(ByVal idRelease As IDReleases)
    Me.New()

    Me.idRelease = idRelease

  End Sub

  Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
    ' check to see whether we should allow the "isPOD" option

    If IsPOD.Checked = True AndAlso idRelease <= IDReleases.CS6 Then
      IsPOD.Checked = False
      MessageBox.Show(Localizer.Str("Print-on-demand jobs can only be done with InDesign CC."), Localizer.Str("Publishing Assistant"),
                      MessageBoxButtons.OK, MessageBoxIcon.Hand)
      Return
    End If

    Trace.TraceInformation("~~~ New Job: Name: {0}, Existing Settings: {1}, POD: {2}", JobName.Text, UseExistingSettings.Checked,
                           IsPOD.Checked)

    DialogResult = DialogResult.OK
    Close()
  End Sub

End Class
End Namespace
