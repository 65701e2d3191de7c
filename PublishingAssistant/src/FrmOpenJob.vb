' Lets the user pick a Paratext project and one of its job folders, then opens that job in
' InDesign. On load it fills the project list and reselects the last-used project. Changing the
' project refills the job list from that project's jobs folder and reselects the last job. The
' Open button is enabled only when both lists have a selection. Opening reads and checks the
' InDesign version from the job's specs, then runs the open behind a progress form.
Imports NetLoc
Imports Paratext.Data

Namespace PublishingAssistant
Public Class FrmOpenJob
  ''' <summary>
  ''' Kept in the same order as ProjectComboBox items, since both handlers look up the project by
  ''' combo index.
  ''' </summary>
  Private ptProjects As List(Of ScrText) = Nothing
  ''' <summary>
  ''' Full paths of the selected project's job folders. It is only reassigned when the jobs folder
  ''' exists.
  ''' </summary>
  Private paJobs As String() = Nothing

  Public Sub New()
    ' This call is required by the designer.
    InitializeComponent()

    ' localize
    NetLoc.ParatextLocalizer.Ctrl(Me)

    Me.Icon = PaIcon

  End Sub

  Private Sub FrmOpenJob_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim prevJobProject As String = PAGlobal.AppSettings.GetSetting("Current", "LastPtwProject", "")

    ptProjects = ScrTextCollection.ScrTexts(CType(7, IncludeProjects)).ToList

    ProjectComboBox.BeginUpdate()

    For Each proj In ptProjects
      ProjectComboBox.Items.Add(FrmMigrateJob.CreateJobDisplayName(proj.Name, proj.JoinedFullName))
      ' Setting SelectedIndex here raises SelectedIndexChanged, which fills the job list. If
      ' several projects match, the last match stays selected.
      If proj.Settings.AnnotatedName = prevJobProject Then _
        ProjectComboBox.SelectedIndex = ProjectComboBox.Items.Count - 1
    Next

   ProjectComboBox.EndUpdate()

  End Sub

  Private Sub ProjectComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles ProjectComboBox.SelectedIndexChanged

    Dim selPtProject As ScrText = ptProjects(ProjectComboBox.SelectedIndex)

    Dim paJobsFolder As String = Utilities.PathUtilities.GetJobsPath(selPtProject)

    Dim prevTypesettingJob As String = PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", "")

    JobComboBox.BeginUpdate()

    ' Clearing first means a new or empty jobs folder leaves no jobs, so Open stays disabled.
    JobComboBox.Items.Clear()
    If IO.Directory.Exists(paJobsFolder) Then
      paJobs = IO.Directory.GetDirectories(paJobsFolder)

      For Each ajob In paJobs
        ' Only the folder name is shown, and it also serves as the job name when opening.
        JobComboBox.Items.Add(IO.Path.GetFileName(ajob))
        If IO.Path.GetFileName(ajob) = prevTypesettingJob Then _
        JobComboBox.SelectedIndex = JobComboBox.Items.Count - 1
      Next
    Else
      ' we'll need to create the folder
      IO.Directory.CreateDirectory(paJobsFolder)
    End If

    JobComboBox.EndUpdate()

  End Sub

  ''' <summary>
  ''' Handles both combos, so Open is enabled only while each has a selection.
  ''' </summary>
  Private Sub CheckEnableOpenButton(sender As Object, e As EventArgs) Handles ProjectComboBox.SelectedIndexChanged,
                                                                              JobComboBox.SelectedIndexChanged
    If (ProjectComboBox.SelectedIndex > -1 AndAlso JobComboBox.SelectedIndex > -1) Then
      OpenButton.Enabled = True
    Else
      OpenButton.Enabled = False
    End If
  End Sub

  Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click
    Utilities.DebugUtilities.CatchClickExceptions(
      Sub()
        Dim selPtProject As ScrText = ptProjects(ProjectComboBox.SelectedIndex)
        Dim selJob As String = JobComboBox.Text
        Dim selJobPath As String = Utilities.PathUtilities.GetJobPath(selPtProject, selJob)
        Dim paJob As New Job(selJob, selJobPath, selPtProject, Nothing)

        ' Exceptions thrown in this body go to CatchClickExceptions rather than to the caller.
        If IsNothing(paJob.JobSpecs) Then _
      Throw New InvalidPADataException("Something went wrong opening this job. Maybe JobSpecs5.ini is missing.",
                                       Localizer.Str("Something went wrong opening this job. Maybe JobSpecs5.ini is missing."))

        Dim idVer As String = paJob.JobSpecs.GetValue("ppIDVersion")
        Dim idVerRegion As String = paJob.JobSpecs.GetValue("ppIDVersionRegion")

        ' Both the region and the release must resolve to a known value; otherwise the user must
        ' pick a version first.
        Dim idAppVer As New IDApplicationVersion(idVer, idVerRegion)

        ' check that we got something sensible
        If idAppVer.IDRegion = IDRegions.None OrElse idAppVer.IDRelease = IDReleases.None Then _
        Throw New InvalidPADataException("You need to open this job and select a version of InDesign.",
                                         Localizer.Str("You need to open this job and select a version of InDesign."))

        ' DialogResult is set to OK only after OpenJobInId returns.
        Me.Hide()
        Using progressForm As PublishingAssistant.PAForms.ProgressForm = PublishingAssistant.PAForms.ProgressForm.Reinitialize
          progressForm.Show()
          progressForm.ProgressSetMax(-1, Localizer.Str("Opening Job in InDesign"))
          progressForm.ProgressSetValue(0, True)

          Utilities.IDUtilities.OpenJobInId(selPtProject, selJob, idAppVer, selJobPath)

          progressForm.Close()
        End Using
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
      End Sub)
  End Sub

  Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()

  End Sub

End Class
End Namespace
