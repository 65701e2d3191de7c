' Handles the job specifications form's choice of Paratext project and typesetting job, the
' creation of a new job, and the print-on-demand page size and margins. Choosing a project fills
' the job list from the job folders under the project's InDesign folder. Choosing a job first lets
' SaveChanges deal with unsaved edits; then OpenJob loads that job's saved values and stores each
' control's text in its Tag. The shared flags m_ProcessingJobSelection and m_Loading silence the
' change handlers while code sets control values. CreateNewJob builds the folders and InDesign
' book, then selects the new name so that OpenJob runs for it.
Option Explicit On

Imports SIL.Scripture
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Threading
Imports InDesign
Imports Microsoft.VisualBasic.PowerPacks
Imports NetLoc
Imports Paratext.Data
Imports PtxUtils
Imports PtxUtils.Extensions
Imports SIL.Extensions
Imports PublishingAssistant.Archiving
Imports PublishingAssistant.Utilities


Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
	Inherits Form

	Private Shadows Sub AdjustDefaultValueForOneField(vrs As NameValueCollection, fieldName As String)
	End Sub

	''' <summary>
	''' Enables each group box from the current choices and rebuilds the composer list for the
	''' selected InDesign release. Where the new list allows it, the composer and page binding the
	''' user already had are kept.
	''' </summary>
	Private Sub EnableDisableGroups()
		' Expect the user to install CJK and Middle Eastern fonts, so we can turn on text elements for these.
		Dim initialComposer As String = ppNRComposer.Text
		Dim initialPageBinding As Boolean = ppPageBinding.Text.StartsWith("Right")
		ppNRComposer.Items.Clear()
		EnableGroup(GroupBoxCJK, ppIDVersionRegion.Text.StartsWith("CJK"))
		EnableGroup(GroupBoxInDesign_Middle_East, ppIDVersionRegion.Text.StartsWith("Middle"))
		EnableGroup(GroupBoxConcordance_Builder_Names_Index_Builder, ppConcordance.Text = "Yes")
		LabelppConcordance.Enabled = True
		ppConcordance.Enabled = True
		EnableGroup(GroupBoxDiglot, ppDiglot.Text = "Yes")
		ppDiglotRespectVersification.Enabled = ppDiglot.Text = "Yes" AndAlso ppDiglotAlignmentOptions.SelectedIndex = 1
		LabelppDiglot.Enabled = True
		ppDiglot.Enabled = True
		EnableGroup(GroupReference_in_Footnote, ppTypesetFNotes.Text = "Yes")
		' The footnote frame group is enabled only while the notes font size control is enabled
		' and the study Bible is either disabled or not set to "Yes".
		EnableGroup(GroupFootnote_Frame, ppFontSizeNotes.Enabled AndAlso (Not ppStudyBible.Enabled OrElse ppStudyBible.Text <> "Yes"))
		' CS5 features.
		If UserSelectedIDRelease() >= IDReleases.CS5 AndAlso Not m_Job Is Nothing AndAlso m_Job.JobCreationPaVersion >= 3 Then
			' The custom layout tab needs both a CS5 or later release and a job created by PA
			' version 3 or later; with no job open, the Else branch runs.
			EnableTab(TabPageCustomLayout, True)
			' Adjust text align of controls in Layouts tab.
			Dim category As New CtlCategory(Nothing, False)
			' A throwaway category control is added to the panel so its child controls have real
			' positions; each column label is placed 3 pixels right of its matching child, and
			' then the control is removed again.
			FlowLayoutPanel1.Controls.Add(category)
			labelCatName.Left = FlowLayoutPanel1.Left + category.txtCatName.Left + 3
			LabelUseStyles.Left = FlowLayoutPanel1.Left + category.CheckBoxCatStyles.Left + 3
			LabelCatImageType.Left = FlowLayoutPanel1.Left + category.ComboCatType.Left + 3
			LabelCatImageFile.Left = FlowLayoutPanel1.Left + category.ButtonCatImageFile.Left + 3
			FlowLayoutPanel1.Controls.Remove(category)
			' Category rows can be edited only for a study Bible that uses the extended (complex)
			' layout.
			PanelCategories.Enabled = ppStudyBible.Text = "Yes" AndAlso ppCustomLayoutComplex.Checked
			LabelppCustomLayoutSimple.Enabled = ppStudyBible.Text = "Yes"
			LabelppCustomLayoutComplex.Enabled = ppStudyBible.Text = "Yes"
			ppCustomLayoutSimple.Enabled = LabelppCustomLayoutSimple.Enabled
			ppCustomLayoutComplex.Enabled = LabelppCustomLayoutComplex.Enabled
			labelSbPageLayoutDescription.Enabled = ppStudyBible.Text = "Yes"
			ButtonEditSbLayout.Enabled = labelSbPageLayoutDescription.Enabled
			LabelppStudyBible.Enabled = UserSelectedIDRelease() >= IDReleases.CS5 AndAlso Not m_Job Is Nothing AndAlso m_Job.JobCreationPaVersion >= 3
			ppStudyBible.Enabled = LabelppStudyBible.Enabled
		Else
			EnableTab(TabPageCustomLayout, False)
			' The notice is enabled again after the tab's controls are disabled, so it stays
			' readable even if it is one of them.
			LabelCustomLayoutFeaturesRequireCS5.Enabled = True
		End If
		' CS3 has no World-Ready composers: a saved World-Ready choice maps to "Non-Roman
		' Composer", and page binding is always disabled. Any other unknown composer falls back to
		' the first item and the first binding.
		If UserSelectedIDRelease() = IDReleases.CS3
			ppNRComposer.Items.AddRange( New Object() {
				"Adobe Paragraph Composer",
				"Adobe Single-line Composer",
				"Non-Roman Composer"})
			ppPageBinding.Enabled = False
			If ppNRComposer.Items.Contains(initialComposer)
				ppNRComposer.SelectedItem = initialComposer
			ElseIf initialComposer.StartsWith("Adobe World-Ready")
				ppNRComposer.SelectedItem = "Non-Roman Composer"
			Else
				ppNRComposer.SelectedIndex = 0
				ppPageBinding.SelectedIndex = 0
			End If
		ElseIf UserSelectedIDRelease() = IDReleases.CS4
			ppNRComposer.Items.AddRange( New Object() {
				"Adobe Paragraph Composer",
				"Adobe Single-line Composer",
				"Non-Roman Composer"})
			ppPageBinding.Enabled = ppIDVersionRegion.Text.StartsWith("Middle")
			If ppNRComposer.Items.Contains(initialComposer) Then
				ppNRComposer.SelectedItem = initialComposer
			ElseIf initialComposer.StartsWith("Adobe World-Ready")
				ppNRComposer.SelectedItem = "Non-Roman Composer"
			Else
				ppNRComposer.SelectedIndex = 0
				ppPageBinding.SelectedIndex = 0
			End If
		ElseIf UserSelectedIDRelease() >= IDReleases.CS4
			If (UserSelectedIDRelease() = IDReleases.CC2014 OrElse UserSelectedIDRelease() = IDReleases.CS6) AndAlso PAGlobal.AppSettings.ShowSILGraphiteComposer Then
				ppNRComposer.Items.AddRange( New Object() {
					"Adobe Paragraph Composer",
					"Adobe Single-line Composer",
					"Adobe World-Ready Paragraph Composer (CS4 and later)",
					"Adobe World-Ready Single-line Composer (CS4 and later)",
					"SIL Graphite Single-line Composer"})
			Else
				ppNRComposer.Items.AddRange( New Object() {
					"Adobe Paragraph Composer",
					"Adobe Single-line Composer",
					"Adobe World-Ready Paragraph Composer (CS4 and later)",
					"Adobe World-Ready Single-line Composer (CS4 and later)"})
			End If
			ppPageBinding.Enabled = ppIDVersionRegion.Text.StartsWith("Middle")
			If ppPageBinding.Enabled Then
				' The binding direction captured before the list was rebuilt is written back as
				' one of the two binding texts.
				ppPageBinding.Text = IIf(initialPageBinding, "Right to Left", "Left to Right").ToString()
			End If
			If ppNRComposer.Items.Contains(initialComposer) Then
				ppNRComposer.SelectedItem = initialComposer
			ElseIf initialComposer = "Non-Roman Composer" Then
				ppNRComposer.SelectedItem = "Adobe World-Ready Paragraph Composer (CS4 and later)"
			Else
				ppNRComposer.SelectedIndex = 0
				' The binding combo may have no items, so its index is set only when it has at
				' least one.
				If ppPageBinding.Items.Count > 0 Then ppPageBinding.SelectedIndex = 0
			End If
		Else
			' For any other release, the list holds just the previous composer, or "Adobe
			' Paragraph Composer" when none was shown, so that choice is kept.
			If initialComposer = "" Then
				initialComposer = "Adobe Paragraph Composer"
			End If
			ppNRComposer.Items.AddRange( New Object() {
				initialComposer})
			ppPageBinding.Enabled = ppIDVersionRegion.Text.StartsWith("Middle")
			If ppPageBinding.Enabled Then
				ppPageBinding.Text = IIf(initialPageBinding, "Right to Left", "Left to Right").ToString()
			End If
			ppNRComposer.SelectedItem = initialComposer
			If ppPageBinding.Items.Count > 0 Then ppPageBinding.SelectedIndex = 0
		End If
		' Print on demand needs CC2015 or later, the same limit SetupPODJob checks; on older
		' releases it is also forced to "No".
		If UserSelectedIDRelease() >= IDReleases.CC2015
			ppPOD.Enabled = True
		Else
			ppPOD.Enabled = False
			ppPOD.Text = "No"
		End If
	End Sub
	
	''' <summary>
	''' Only the group's direct children are changed; in Windows Forms, a disabled container also
	''' disables the controls nested inside them.
	''' </summary>
	Private Sub EnableGroup(ByVal grp As GroupBox, ByVal enable As Boolean)
		For Each ctrl As Control In grp.Controls
			ctrl.Enabled = enable
		Next
	End Sub

	''' ----------------------------------------------------------------------------------------
	''' <summary>
	''' Enable or disable all the elements in a tab page
	''' </summary>
	''' <param name="tab">The tab.</param>
	''' <param name="enable">Whether the elements in the tab should be enabled.</param>
	''' ----------------------------------------------------------------------------------------
	Private Sub EnableTab(ByVal tab As TabPage, ByVal enable As Boolean)
		For Each ctrl As Control In tab.Controls
			ctrl.Enabled = enable
		Next
	End Sub

	''' <summary>
	''' Makes the named project the form's project. It records the project as active, lists its
	''' jobs, and resets the book selection to every book the project holds. OpenJob and
	''' CreateNewJob work from m_ScrText.
	''' </summary>
	Private Sub PopulateJobCombo(project As String)
		m_ScrText = ScrTextCollection.Get(project, False, False)
		ActiveCacheUtilities.RecordActiveNames(m_ScrText.Directory, Nothing, Nothing)
		ShowAvailableJobsForScrText(m_ScrText, ppTypesettingJob)
		m_SelectedBooks = New BookSet(m_ScrText.Settings.BooksPresentSet)
		cmdBooks.Text = BookSetX.Summary(m_SelectedBooks, Nothing)
	End Sub

	''' <summary>
	''' Fills the diglot secondary job list only; the form's own project in m_ScrText is not
	''' changed.
	''' </summary>
	Private Sub PopulateSecondaryJobCombo(project As String)
		Dim secondaryScrText = ScrTextCollection.Get(project, False, False)
		ShowAvailableJobsForScrText(secondaryScrText, ppDiglotSecondaryProjectJob)
	End Sub

	''' <summary>
	''' Events raised while code restores a selection are ignored. The Tag holds the last project
	''' accepted: SaveChanges compares with it, a cancel restores it, and it is updated only after
	''' the new project's jobs are listed. m_Job is cleared, so no job is open after a project
	''' switch.
	''' </summary>
	Private Sub ppPtwProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppPtwProject.SelectedIndexChanged
		If m_ProcessingJobSelection Then Return
		DebugUtilities.CatchEventExceptions(
			Sub()
				' Cancelling the question about unsaved changes keeps the project.
				If Not SaveChanges(ppPtwProject, CStr(ppPtwProject.Tag)) Then
					RestoreSelection(ppPtwProject)
					Return
				End If
				m_Job = Nothing
				PopulateJobCombo(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(ppPtwProject.Text))
				ppPtwProject.Tag = ppPtwProject.Text
			End Sub)
		EnableDisableControls()
	End Sub

	Private Sub ppTypesettingJob_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppTypesettingJob.SelectedIndexChanged
		' The heading row starts with the run of "=" signs and is not a job, so selecting it does
		' nothing. CreateNewJob relies on this when it selects the heading before the new job.
		If m_ProcessingJobSelection OrElse ppTypesettingJob.Text.StartsWith("==============", StringComparison.Ordinal) Then Return
		DebugUtilities.CatchEventExceptions(
			Sub()
				If Not SaveChanges(ppTypesettingJob, CStr(ppTypesettingJob.Tag)) Then
					RestoreSelection(ppTypesettingJob)
					Return
				End If
				OpenJob(ppTypesettingJob.Text)
			End Sub)
		EnableDisableControls()
	End Sub

	Private Sub ppDiglotSecondaryProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppDiglotSecondaryProject.SelectedIndexChanged
		' An empty project text means no secondary project, so the job list is left as it is.
		If ppDiglotSecondaryProject.Text <> "" Then PopulateSecondaryJobCombo(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(ppDiglotSecondaryProject.Text))
	End Sub

	''' <summary>
	''' Shows the name of the project or job again when the user cancelled changing it.
	''' </summary>
	Private Sub RestoreSelection(combo As ComboBox)
		' The flag makes both selection handlers return at once, so putting the Tag's name back
		' does not ask about saving again.
		m_ProcessingJobSelection = True
		SetComboBoxIndex(CStr(combo.Tag), combo)
		m_ProcessingJobSelection = False
	End Sub

	''' <summary>
	''' Makes the job (in the project's InDesign folder) the form's job and shows its
	''' specifications; a job being created keeps what the form shows. The values shown are the
	''' ones SaveChanges compares with.
	''' </summary>
	Private Sub OpenJob(jobName As String)
		' Two flags are set: m_ProcessingJobSelection silences the project and job handlers, and
		' m_Loading silences handlers such as the custom layout radio buttons. The Finally block
		' clears both even when loading throws.
		m_ProcessingJobSelection = True
		m_Loading = True
		Try
			' The job's folder is the project folder, then InDesign, then the job name.
			m_Job = New Job(jobName, Path.Combine(m_ScrText.Directory, "InDesign", jobName), m_ScrText, Nothing)
			PopulateStylesheets(True)
			If Not m_CreatingNewJob Then
				' The saved specs map a control name to its text, which is why each key can be
				' passed to SetControlValue.
				Dim specs = New JobSpecs(jobName, m_ScrText, False, m_Job.JobSpecsPath).GetSavedSpecs()
				breakingChanges.LoadValues(specs)
				' The fonts of a job made where InDesign knows other fonts are listed as well.
				For Each fontSpec In specs.Where(Function(s) s.Key.EndsWith("FontName", StringComparison.Ordinal) AndAlso s.Value <> "")
					UpdateNoIDFontCatalog(fontSpec.Value)
				Next
				For Each fontCombo As ComboBoxFont In m_AllPPcontrols.Values.OfType(Of ComboBoxFont)()
					PopulateFontCombo(fontCombo)
				Next
				' A font or secondary project comes before the faces or jobs whose lists it fills.
				For Each spec In specs.OrderBy(Function(s) Not (s.Key.EndsWith("FontName", StringComparison.Ordinal) OrElse s.Key = ppDiglotSecondaryProject.Name))
					' The project and job controls are skipped, so loading a job's values cannot
					' change the selection now being opened.
					If spec.Key <> ppPtwProject.Name AndAlso spec.Key <> ppTypesettingJob.Name Then SetControlValue(spec.Key, spec.Value)
				Next
				If specs.ContainsKey("Books") Then m_SelectedBooks.Books = specs("Books")
			End If
			HandleHeaderLocationCtlLabels(m_Job.JobCreationPaVersion)
			' Each control's Tag becomes the baseline for detecting unsaved changes. This also
			' runs for a job being created, so the values the form shows become that job's
			' baseline.
			For Each ctl As Control In m_AllPPcontrols.Values
				ctl.Tag = ctl.Text
			Next
		Finally
			m_Loading = False
			m_ProcessingJobSelection = False
		End Try
		cmdBooks.Text = BookSetX.Summary(m_SelectedBooks, Nothing)
	End Sub

	''' <summary>
	''' The jobs of a project: the folders of its InDesign folder that hold job specifications,
	''' under the heading new jobs are put after.
	''' </summary>
	Friend Shared Sub ShowAvailableJobsForScrText(scrText As ScrText, jobCombo As ComboBox)
		' The list is cleared first, so a project with no InDesign folder, or no job folders, ends
		' up with an empty list. A folder counts as a job only if it holds a file matching
		' "JobSpecs*.ini".
		jobCombo.Items.Clear()
		Dim jobsFolder As String = Path.Combine(scrText.Directory, "InDesign")
		If Not Directory.Exists(jobsFolder) Then Return
		Dim jobNames = Directory.GetDirectories(jobsFolder).Where(Function(folder) Directory.GetFiles(folder, "JobSpecs*.ini").Any()).
			Select(Function(folder) Path.GetFileName(folder)).ToArray()
		If jobNames.Length = 0 Then Return
		' The heading is added only when at least one job exists; otherwise CreateNewJob inserts
		' it at the top.
		jobCombo.Items.Add(PA6XJobs)
		jobCombo.Items.AddRange(jobNames)
	End Sub

	''' <summary>
	''' Localized heading row for the job list; CreateNewJob finds it by equality, and the job
	''' handler skips it by its "=" prefix.
	''' </summary>
	Private Shared ReadOnly Property PA6XJobs As String
		Get
			Return "============== " & Localizer.Str("PA 6.x Jobs") & " =============="
		End Get
	End Property

	''' <summary>
	''' The kind of custom layout is part of the job's page layout, which FrmCustomPageLayout
	''' edits (manual sidebars belong to the extended kind).
	''' </summary>
	Private Sub ppCustomLayout_CheckedChanged(sender As Object, e As EventArgs) Handles ppCustomLayoutComplex.CheckedChanged,
			ppCustomLayoutSimple.CheckedChanged
		' Switching kinds raises CheckedChanged on both radio buttons; only the one that became
		' checked goes on, so the layout is loaded once. Nothing happens while loading or with no
		' job open.
		If m_Loading OrElse m_Job Is Nothing OrElse Not DirectCast(sender, RadioButton).Checked Then Return
		DebugUtilities.CatchEventExceptions(Sub() LoadSBPageDefinition())
		EnableDisableControls()
	End Sub

	Private Sub ButtonEditSbLayout_Click(sender As Object, e As EventArgs) Handles ButtonEditSbLayout.Click
		DebugUtilities.CatchClickExceptions(
			Sub()
				' If the job has no layout and the user declines the default, no dialog opens. The
				' dialog form is reused until it has been disposed, and the button's error mark is
				' cleared once the dialog closes.
				If Not LoadSBPageDefinition() Then Return
				If m_FrmSBLayout Is Nothing OrElse m_FrmSBLayout.IsDisposed Then m_FrmSBLayout = New FrmCustomPageLayout()
				m_FrmSBLayout.CallingForm = Me
				m_FrmSBLayout.Init(m_SBPageDef)
				m_FrmSBLayout.ShowDialog(Me)
				ErrorProvider1.SetError(ButtonEditSbLayout, "")
			End Sub)
	End Sub

	''' <summary>
	''' Reads the job's custom page layout, offering the default one of the chosen kind when the
	''' job has none; False when it still has none.
	''' </summary>
	Private Function LoadSBPageDefinition() As Boolean
		' The user is asked only when the job folder holds no layout file; AndAlso skips the
		' prompt when one exists. Whichever definition is read takes its kind, simple or extended,
		' from the radio buttons.
		If Not SBUtilities.DeserializableFileExists(m_Job.JobPath) AndAlso
			Not SBUtilities.PromptUserToOverwriteCustomLayoutFile(m_Job, ppCustomLayoutSimple.Checked) Then Return False
		m_SBPageDef = SBPageDefinition.InitializeFromFile(m_Job.JobPath)
		m_SBPageDef.ComplexLayout = ppCustomLayoutComplex.Checked
		Return True
	End Function

	''' <summary>
	''' Checks the project, InDesign version and region, then the checking status. It asks for a
	''' name and settings, rejects a duplicate name, and lets SaveChanges handle the current job.
	''' Next it creates the folders and an InDesign book, and then lists and selects the new job,
	''' which opens it through OpenJob.
	''' </summary>
	Private Sub CreateNewJob()
		If IsNothing(m_ScrText) Then
			Throw New InvalidPADataException("You must select a project before you can create a new job.",
				Localizer.Str("You must select a project before you can create a new job.", "", "", ""))
		End If

		If CheckForTeckitCc64BitModeProblem(m_ScrText.Name, True) Then Exit Sub

		If String.IsNullOrEmpty(ppIDVersion.Text) Then
			Throw New InvalidPADataException("You must select an InDesign version before you can create a new job.",
				Localizer.Str("You must select an InDesign version before you can create a new job.", "", "", ""))
		End If

		If String.IsNullOrEmpty(ppIDVersionRegion.Text) Then
			Throw New InvalidPADataException("You must select an InDesign region before you can create a new job.",
				Localizer.Str("You must select an InDesign region before you can create a new job.", "", "", ""))
		End If

		If m_ScrText Is Nothing Then Exit Sub
		If CheckingStatusProblems() Then ' Don't create a job if the user hasn't corrected the correctable checking status problems.
			Exit Sub
		End If
		' Ask for Job Name.
		Dim jobName As String
		Dim isPOD As Boolean
		' In test mode the answers come from supplied results: any answer other than Yes to "use
		' existing settings" resets the specs, and Yes to "is POD" makes a print-on-demand job.
		If UI.TestMode Then
			jobName = UI.inputBoxResponse
			m_NewJobResetSpecs = UI.NextSuppliedResult("use existing settings") <> DialogResult.Yes
			isPOD = UI.NextSuppliedResult("is POD") = DialogResult.Yes
		Else
			Using newJobForm As New FrmNewJob(UserSelectedIDRelease())
				newJobForm.IsPOD.Checked = ppPOD.Text = "Yes"
				Dim result = newJobForm.ShowDialog()
				If result = DialogResult.Cancel Then Exit Sub
				jobName = newJobForm.JobName.Text
				' The name must first be a valid file name and then pass the ASCII-only job name
				' check; a failed file name check only stops, while a non-ASCII name throws.
				If Not PathUtilities.ValidFilename(jobName, True,
						Localizer.Str("Job name", "", "", ""),
						Localizer.Str("Invalid Job Name", "", "", "")) Then Exit Sub

				If Not PathUtilities.ValidJobName(jobName) Then
					Throw New InvalidPADataException("The new job name should only contain ASCII characters.",
						Localizer.Str("The new job name should only contain ASCII characters.", "", "", ""))
				End If
				isPOD = newJobForm.IsPOD.Checked
				m_NewJobResetSpecs = Not newJobForm.UseExistingSettings.Checked
			End Using
		End If
		' Names are compared ignoring letter case, so a name that differs only in case is also
		' caught here.
		If JobNameExists(jobName) Then
			MsgBox(Localizer.Str("A job with this name already exists.", "", "", ""),
				IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
			Trace.TraceInformation("~~~ A job with this name already exists.")
			Exit Sub
		End If
		' Unsaved changes to the job already open are handled before the form's values are changed
		' for the new job; a cancel stops the creation.
		If Not SaveChanges(Nothing, "", False) Then Exit Sub

		' While m_CreatingNewJob is True, OpenJob keeps the values the form shows instead of
		' reading saved specs, so the settings chosen here become the new job's settings.
		m_CreatingNewJob = True
		newHeadingDefault = True
		breakingChanges.SetValues()
		If m_NewJobResetSpecs Then
			' Applying the defaults runs with m_Loading set, so change handlers stay quiet; the
			' project, version and region are captured before the defaults are applied.
			m_Loading = True
			Dim paratextProject As String = m_ScrText.Name
			Dim idVersion As String = ppIDVersion.Text
			Dim idVersionRegion As String = ppIDVersionRegion.Text
			SetSpecificationDefaults()
			' Reset the project and InDesign version, which we want to use again.
			SetComboBoxIndex(paratextProject, ppPtwProject, True)
			SetComboBoxIndex(idVersion, ppIDVersion)
			SetComboBoxIndex(idVersionRegion, ppIDVersionRegion)
			m_Loading = False
		End If

		' Parent folders are created before their children: InDesign, then the job folder, then
		' its Debug and Import folders. Each failure has already shown a message, so creation just
		' stops.
		If Not VerboseCreateFolder(Path.Combine(m_ScrText.Directory, "InDesign")) Then Exit Sub
		If Not VerboseCreateFolder(Path.Combine(m_ScrText.Directory, "InDesign", jobName)) Then Exit Sub
		If Not VerboseCreateFolder(Path.Combine(m_ScrText.Directory, "InDesign", jobName, "Debug")) Then Exit Sub
		If Not VerboseCreateFolder(Path.Combine(m_ScrText.Directory, "InDesign", jobName, "Import")) Then Exit Sub
		ActiveCacheUtilities.RecordActiveNames(m_ScrText.Directory, jobName, Nothing)

		' An InDesign application object is created only when none exists yet, and the chosen
		' version and features are then validated against it.
		If PAGlobal.IDApp Is Nothing AndAlso Not IDUtilities.CreateIdAppObject(UserSelectedIDVersion()) Then Exit Sub
		If Not ValidateIDVersionAndFeatureSet() Then Exit Sub

		' Allow time to select an InDesign version if multiple installed.
		System.Threading.Thread.Sleep(1000)
		' Brings this form back in front after InDesign has started.
		Activate()
		BringToFront()
		Try
			' The book file is named after the job inside its folder; for a job "NT" it is
			' InDesign\NT\NT.indb under the project folder.
			Dim objBook As Book = PAGlobal.IDApp.Books.Add(Path.Combine(m_ScrText.Directory, "InDesign", jobName, jobName & ".indb"))
			If IsNothing(objBook) Then
				MsgBox(Localizer.Str("Problem creating InDesign Book file ", "", "", "") & Path.Combine(m_ScrText.Directory, "InDesign", jobName, jobName & ".indb"), IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
				Exit Sub
			End If
			' put the new job name in the Jobs list
			If Not ppTypesettingJob.Items.Contains(PA6XJobs) Then
				ppTypesettingJob.Items.Insert(0, PA6XJobs)
			End If
			' When the current job's settings are kept, its stylesheet link file and study Bible
			' layout file are copied into the new job folder, overwriting any files already there.
			If Not m_NewJobResetSpecs AndAlso Not m_Job Is Nothing Then
				' Copy association information for stylesheet and layout.
				If ppUseSavedStylesheet.Text = "Current" Then
					FileUtils.CopyFile(Path.Combine(m_Job.JobPath, "current.txt"), Path.Combine(m_Job.ScrText.Directory, "InDesign", jobName, "current.txt"), True)
				End If
				If ppCustomLayoutComplex.Enabled Then
					FileUtils.CopyFile(Path.Combine(m_Job.JobPath, "StudyBibleLayout.xml"), Path.Combine(m_Job.ScrText.Directory, "InDesign", jobName, "StudyBibleLayout.xml"), True)
				End If
			End If

			' The new name goes right after the heading, so it becomes the first job in the list.
			ppTypesettingJob.Items.Insert(ppTypesettingJob.Items.IndexOf(PA6XJobs) + 1, jobName)
			' The heading first (its change event does nothing): a ComboBox that keeps its selected index on Insert (Mono's) would see no change below.
			ppTypesettingJob.SelectedIndex = ppTypesettingJob.Items.IndexOf(PA6XJobs)
			ppTypesettingJob.SelectedIndex = ppTypesettingJob.Items.IndexOf(jobName)
			' ppTypesettingJob.Text should be changed at this point.
			If isPOD Then
				' When the specs were reset, the POD dialog is always shown; otherwise it is shown
				' only if the size or margins fail the POD checks.
				SetupPODJob(m_NewJobResetSpecs)
			Else
				ppPOD.Text = "No"
			End If
			' The job is now an existing one, and the final save writes its specifications.
			m_CreatingNewJob = False
			SaveChanges(Nothing, "", True)
			readOnlyJob = ""
		Catch pe As PAException
			pe.ReportToUser()
		Catch ex As Exception
			MsgBox(Localizer.Str("Problem creating InDesign Book file ", "", "", "") & Path.Combine(m_ScrText.Directory, "InDesign", jobName, jobName & ".indb") & vbCrLf & vbCrLf & ex.Message, IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
			Trace.TraceInformation("~~~ Problem creating InDesign Book file " & Path.Combine(m_ScrText.Directory, "InDesign", jobName, jobName & ".indb") & " " & ex.Message)
		End Try
	End Sub


	''' <summary>
	''' Compares every list item, the heading included, ignoring letter case; "nt" matches an
	''' existing "NT".
	''' </summary>
	Private Function JobNameExists(jobName As String) As Boolean
		For Each item As Object In ppTypesettingJob.Items
			If String.Equals(Convert.ToString(item), jobName, StringComparison.OrdinalIgnoreCase) Then Return True
		Next
		Return False
	End Function

	Private Function UserSelectedIDVersion() As IDApplicationVersion
		Return New IDApplicationVersion(ppIDVersion.Text, ppIDVersionRegion.Text)
	End Function

	''' ----------------------------------------------------------------------------------------
	''' <summary>
	''' Answers the question:  Given the user-selected application version (including region),
	''' what ID application release is most appropriate?
	''' </summary>
	''' <returns>The version.</returns>
	''' ----------------------------------------------------------------------------------------
	Private Function UserSelectedIDRelease() As IDReleases
		' Only the version text decides the release; the region is not used here.
		Return New IDApplicationVersion(ppIDVersion.Text).IDRelease()
	End Function

	''' <summary>
	''' Sets print on demand to "Yes" and opens the POD settings dialog when asked to or when the
	''' page size or any margin fails the POD checks. It returns True only when no dialog was
	''' needed, and returns False when the dialog was shown, whether it ended with OK or Cancel, or
	''' when the release is older than CC2015.
	''' </summary>
	Private Function SetupPODJob(mustShowDialog As Boolean) As Boolean
		If UserSelectedIDRelease() < IDReleases.CC2015 Then
			MessageBox.Show(Localizer.Str("Print on demand is only an option for InDesign CC", "", "", ""),
			    Localizer.Str("Print on Demand", "", "", ""),
			    MessageBoxButtons.OK,
			    MessageBoxIcon.Error)
			Return False
		End If
		Dim result As Boolean = True
		ppPOD.Text = "Yes"
		' OrElse means the size and margin checks run only when the dialog is not already
		' required.
		Dim mustSetUpPod As Boolean = mustShowDialog OrElse Not ValidatePODSize() OrElse Not ValidatePODMargins()
		If mustSetUpPod Then
			result = False
			Dim calculator = New Archiving.PODCalculator(m_CustomPODWidth, m_CustomPODHeight)
			Using frm As New FrmNewPODSettings(calculator)
				SetupPODSettingsForm(frm, calculator)
				Dim choice As DialogResult = frm.ShowDialog()
				If choice = DialogResult.Cancel Then Return False
				' To remember what the user just told us, we modify the arguments, i.e. global variables.
				m_CustomPODWidth = calculator.CustomWidth.ToString & " mm"
				m_CustomPODHeight = calculator.CustomHeight.ToString & " mm"

				' Form returned OK.
				' Set page size.
				If Not frm.comboPageSize.Text = "Custom" Then
					' We stole the last 6 characters from 10 x 5.78 inches, 254 x 147 mm 
					' Format for comboPageSize is x x 'ppSize.H' 'ppSize.V'
					' Length of oThis.PageSize is always 6 or 7.
					' But we must cut characters from the end of the strings.
					' We must only substring the ppPageHeight because it ends in 'mm'
					ppPageWidth.Text = frm.comboPageSize.Text.Substring(0, 6)
					' The height is the last six characters of the chosen entry; an entry ending
					' in "147 mm" gives "147 mm".
					ppPageHeight.Text = frm.comboPageSize.Text.Substring(frm.comboPageSize.Text.Length - 6)
				Else ' Custom page size.
					ppPageWidth.Text = m_CustomPODWidth
					ppPageHeight.Text = m_CustomPODHeight
				End If

				' Set margins without disturbing edge space.
				If Not frm.txtCurrentTopEdgeSpace.Text = frm.txtNewTopEdgeSpace.Text Then
					' A margin is replaced only when the user changed that side's edge space; an
					' unchanged edge space leaves the margin as it was.
					ppMarginTop.Text = frm.txtNewTopMargin.Text
				End If
				If Not frm.txtCurrentBottomEdgeSpace.Text = frm.txtNewBottomEdgeSpace.Text Then
					ppMarginBottom.Text = frm.txtNewBottomMargin.Text
				End If
				If Not frm.txtCurrentInsideEdgeSpace.Text = frm.txtNewInsideEdgeSpace.Text Then
					ppMarginInside.Text = frm.txtNewInsideMargin.Text
				End If
				If Not frm.txtCurrentOutsideEdgeSpace.Text = frm.txtNewOutsideEdgeSpace.Text Then
					ppMarginOutside.Text = frm.txtNewOutsideMargin.Text
				End If
			End Using
		End If
		Return result
	End Function

	''' <summary>
	''' Fills the POD dialog with the custom size, the list of formatted page sizes plus "Custom",
	''' and the size closest to the current page in whole millimetres. Each side's current edge
	''' space and margin are shown, and each new edge space is raised to the POD minimum.
	''' LeaveEdgeSpace is then called for side indexes 0 to 3.
	''' </summary>
	Private Sub SetupPODSettingsForm(frm As FrmNewPODSettings, calculator As Archiving.PODCalculator)
		' Set "Current edge" controls.
		frm.txtCustomWidth.Text = m_CustomPODWidth
		frm.txtCustomHeight.Text = m_CustomPODHeight
		For Each pageSize As String In PODCalculator.FormattedPageSizes()
			frm.comboPageSize.Items.Add(pageSize)
		Next
		frm.comboPageSize.Items.Add("Custom")
		frm.comboPageSize.Text = calculator.ClosestFormattedPageSize(CInt(UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)),
			CInt(UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)), True)
		' topEdgeSpace will be supplied by GetTopEdgeSpace
		' bottomEdgeSpace is marginBottom - interline - spaceBetween.
		' leftEdgeSpace and rightEdgeSpace are the margin settings. 
		Dim spaceBetween As Double = GetSpaceBetween()
		Dim interline As Double = UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
		Dim mBottom As Double = UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		frm.txtCurrentTopEdgeSpace.Text = GetTopEdgeSpace().ToString("F1", CultureInfo.InvariantCulture) & " mm"
		If ShowingFooter() Then
			' With a footer, the bottom edge space is the margin minus the line spacing and the
			' space between. For example, 20 mm minus 4.23 mm (12 pt) twice gives "11.5 mm".
			frm.txtCurrentBottomEdgeSpace.Text = (mBottom - interline - spaceBetween).ToString("F1", CultureInfo.InvariantCulture) & " mm"
		Else
			frm.txtCurrentBottomEdgeSpace.Text = mBottom.ToString("F1", CultureInfo.InvariantCulture) & " mm"
		End If
		frm.txtCurrentInsideEdgeSpace.Text = UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters).ToString("F1", CultureInfo.InvariantCulture) & " mm"
		frm.txtCurrentOutsideEdgeSpace.Text = UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters).ToString("F1", CultureInfo.InvariantCulture) & " mm"
		' Set margin controls.
		frm.txtCurrentTopMargin.Text = ppMarginTop.Text
		frm.txtCurrentBottomMargin.Text = ppMarginBottom.Text
		frm.txtCurrentInsideMargin.Text = ppMarginInside.Text
		frm.txtCurrentOutsideMargin.Text = ppMarginOutside.Text
		' Set New fields.
		frm.txtNewTopEdgeSpace.Text = MinimumMm(frm.txtCurrentTopEdgeSpace.Text, PODCalculator.MinimumEdgeSpace)
		frm.txtNewBottomEdgeSpace.Text = MinimumMm(frm.txtCurrentBottomEdgeSpace.Text, PODCalculator.MinimumEdgeSpace)
		frm.txtNewInsideEdgeSpace.Text = MinimumMm(frm.txtCurrentInsideEdgeSpace.Text, PODCalculator.MinimumEdgeSpace)
		frm.txtNewOutsideEdgeSpace.Text = MinimumMm(frm.txtCurrentOutsideEdgeSpace.Text, PODCalculator.MinimumEdgeSpace)
		For i As Integer = 0 To 3
			frm.LeaveEdgeSpace(i)
		Next
	End Sub

	''' <summary>
	''' The header margin shift is relative to the paper edge.
	''' </summary>
	Private Function GetTopEdgeSpace() As Double
		Dim spaceBetween As Double = GetSpaceBetween()
		Dim interline As Double = UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
		Dim fontSize As Double = UnitUtilities.ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
		Dim headerMargin As Double = UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		If fontSize > interline Then
			Return headerMargin - fontSize - spaceBetween
		Else
			Return headerMargin - interline - spaceBetween
		End If
	End Function

	''' <summary>
	''' Uses the running header's space below, in millimetres, when it is set; otherwise it uses the
	''' line spacing, converted from points.
	''' </summary>
	Private Function GetSpaceBetween() As Double
		' headerMarginShift is from the browser TB
		If Not ppRunningHeaderSpaceBelow.Text = "" Then
			Return UnitUtilities.ConvertStringValueToUnits(ppRunningHeaderSpaceBelow.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		Else
			' copy running head placement
			Return UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
		End If
	End Function

	''' <summary>
	''' Returns the given text unchanged when it is at least the minimum; otherwise it returns the
	''' minimum with one decimal. For example, "3.2 mm" with a minimum of 5 gives "5.0 mm".
	''' </summary>
	Private Shared Function MinimumMm(ByVal current As String, mustHave As Integer) As String
		Dim curr As Double = UnitUtilities.ConvertStringValueToUnits(current, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		If curr >= mustHave Then
			Return current
		Else
			Return mustHave.ToString("F1", CultureInfo.InvariantCulture) & " mm"
		End If
	End Function


	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if Top Margin, Bottom margin and space between lines and
	''' running heads is too small.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODMargins() As Boolean
		' AndAlso stops at the first side that fails, so all four sides pass only when each is at
		' least the POD minimum edge space.
		Return ValidatePODTopMargin() AndAlso ValidatePODBottomMargin() AndAlso
			ValidatePODInsideMargin() AndAlso ValidatePODOutsideMargin()
	End Function

	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if the page size is not appropriate for POD.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODOutsideMargin() As Boolean
		Return UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) >= PODCalculator.MinimumEdgeSpace
	End Function

	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if the page size is not appropriate for POD.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODInsideMargin() As Boolean
		Return UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) >= PODCalculator.MinimumEdgeSpace
	End Function

	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if the page size is not appropriate for POD.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODTopMargin() As Boolean
		' The top side is checked by its edge space, which takes off the header line and the space
		' below it.
		Return GetTopEdgeSpace() >= PODCalculator.MinimumEdgeSpace
	End Function

	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if the page size is not appropriate for POD.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODBottomMargin() As Boolean
		' Uses the same bottom edge space formula the POD dialog shows: with a footer, the line
		' spacing and space between are subtracted from the margin.
		Dim Margin As Double = UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		If ShowingFooter() Then
			Dim spaceBetween As Double = GetSpaceBetween()
			Dim interlineMm As Double = UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
			Return Margin - interlineMm - spaceBetween >= PODCalculator.MinimumEdgeSpace
		Else	
			Return Margin >= PODCalculator.MinimumEdgeSpace
		End If
	End Function

	''' ------------------------------------------------------------------------------------
	''' <summary>
	''' Returns an error message if the page size is not appropriate for POD.
	''' </summary>
	''' ------------------------------------------------------------------------------------
	Private Function ValidatePODSize() As Boolean
		' Width and height are converted to millimetres and rounded to whole numbers before the
		' calculator judges whether the size suits print on demand.
		Dim calculator = New PODCalculator(m_CustomPODWidth, m_CustomPODHeight)
		Dim Width As Integer = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		Dim Height As Integer = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
		Return calculator.PageSizeOkay(Width, Height)
	End Function

    ''' <summary>
    ''' A folder that already exists counts as success. If creation fails, a localized message names
    ''' the folder, the cursor is reset to the default, and False is returned so callers can stop.
    ''' </summary>
    Private Shared Function VerboseCreateFolder(folderName As String) As Boolean
        If Not Directory.Exists(folderName) Then
            If Not PathUtilities.CreateFolder(folderName) Then
                MsgBox(String.Format(Localizer.Str("Problem creating folder: {0}", "", "", ""),
                folderName),
                    0 Or CInt(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)))
                Cursor.Current = Cursors.Default
                Return False
            End If
        End If
        Return True
    End Function

End Class
End Namespace
