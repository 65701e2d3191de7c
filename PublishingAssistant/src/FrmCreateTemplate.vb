' Collects the name of a new template file and an optional sample image for a Job, and hands them
' back to the caller through public fields after Continue or Cancel sets DialogResult and hides
' the form. The constructor fills the template list, builds the help text and scans the job's
' folder for non-empty "*current.txt" files. Edits to the name box and the template/bundle radio
' choice keep the name ending in ".isty" or ".tb". UI.CreateTemplateHook points at this form from
' construction until it closes.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports JetBrains.Annotations
Imports NetLoc
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
	Public Class FrmCreateTemplate
        ''' <summary>
        ''' Set only by Continue, so the caller should read it after a DialogResult of OK.
        ''' </summary>
        Public TemplateName As String = ""
        Public TemplateSampleImageFileName As String = ""
        ''' <summary>
        ''' Stays Nothing unless Continue runs with the checkbox checked and at least one file
        ''' found, and slot 0 is always Nothing.
        ''' </summary>
        Public CurrentFiles As FileInfo()

        <UsedImplicitly>
        Private isReady As Boolean = False

        Private ReadOnly m_Job As Job
        Private m_CurrentFiles As FileInfo()

        ''' <summary>
        ''' Private, so every instance comes through New(job), and designer setup and localization
        ''' happen before any job-specific work.
        ''' </summary>
        Private Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            'Set up language translations
            ParatextLocalizer.Ctrl(Me)

        End Sub

        Public Sub New(job As Job)
            Me.New()

            Me.Icon = PaIcon
            m_Job = job
            PopulateStylesheetsControl(ListBoxTemplateFiles, job, True)

            HelpBoxControl1.HelpText = Localizer.Str(
                "This tool will create a Publishing Assistant template file (.isty) or a Publishing Assistant template bundle file (.tb) using the current values found on the Job Specifications form.", "", "", "") _
                                       & " " _
                                       & Localizer.Str("You may choose to overwrite an existing template or enter the name of a new template.", "", "", "") _
                                       & " " _
                                       & Localizer.Str("The template will be saved in your _PA_StylesAndTemplates folder.", "", "", "") _
                                       & ControlChars.CrLf _
                                       & ControlChars.CrLf _
                                       & Localizer.Str("If you select a Template Sample Image File, the image will be shown when this template is selected for a job.", "", "", "") _
                                       & ControlChars.CrLf _
                                       & ControlChars.CrLf _
                                       & Localizer.Str("A template file contains style information and a template bundle additionally contains the changes files, object styles, and study bible files related to a layout.", "", "", "")

            Dim basePath As String
            ' PA2 and later jobs keep their files in the job path; older jobs use the project's
            ' InDesign subfolder.
            If job.JobCreationPaVersion >= JobCreatedTypes.PA2 Then
                basePath = job.JobPath
            Else
                basePath = Path.Combine(job.ScrText.Directory, "InDesign")
            End If
            Dim txtFilesAll As FileInfo()
            Dim diBase As New DirectoryInfo(basePath)

            txtFilesAll = diBase.GetFiles("*current.txt")

            ' Index 0 is left empty and found files start at 1, so a length above 1 means at least
            ' one file was found. For example, two non-empty files give a length of 3.
            Dim iFound As Integer = 1
            m_CurrentFiles = New FileInfo(0) {}
            For Each fiCurrent As FileInfo In txtFilesAll
                ' Zero-length current files are skipped.
                If fiCurrent.Length > 0 Then
                    ReDim Preserve m_CurrentFiles(iFound)
                    m_CurrentFiles.SetValue(fiCurrent, iFound)
                    iFound += 1
                End If
            Next fiCurrent

            ' Without any current files the option is disabled; otherwise it is turned on by
            ' default.
            CheckBoxUseCurrent.Enabled = (m_CurrentFiles IsNot Nothing AndAlso m_CurrentFiles.Length > 1)
            If (CheckBoxUseCurrent.Enabled) Then
                CheckBoxUseCurrent.Checked = True
            End If

            EnableDisableContinueButton()
            UI.CreateTemplateHook = Me

        End Sub

        Private Sub FrmTemplateBrowser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            EnableDisableContinueButton()
        End Sub

        Private Sub ListBoxTemplateFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxTemplateFiles.SelectedIndexChanged
            ' Clearing the name when nothing is selected also disables Continue through the check
            ' below.
            If (IsNothing(ListBoxTemplateFiles.SelectedItem)) Then
                TextBoxTemplateName.Text = ""
            Else
                TextBoxTemplateName.Text = ListBoxTemplateFiles.SelectedItem.ToString()
            End If

            EnableDisableContinueButton()
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Browse.Click
            Dim dlgChooseFile As New OpenFileDialog()
            dlgChooseFile.CheckFileExists = True
            dlgChooseFile.CheckPathExists = True
            dlgChooseFile.DefaultExt = "jpg"
            dlgChooseFile.InitialDirectory = m_Job.ScrText.Directory
            dlgChooseFile.Multiselect = False
            dlgChooseFile.RestoreDirectory = True
            dlgChooseFile.Title = Localizer.Str("Browse Template Sample Image File", "", "", "")
            dlgChooseFile.Filter = "Image Files(*.bmp;*.jpg;*.gif;*.tif;*.png)|*.bmp;*.jpg;*.gif;*.tif;*.png"
            dlgChooseFile.FilterIndex = 1

            ' Cancelling the dialog keeps the previous image name, and the text box is refreshed
            ' either way.
            If dlgChooseFile.ShowDialog() = DialogResult.OK Then
                TemplateSampleImageFileName = dlgChooseFile.FileName
            End If

            dlgChooseFile.Dispose()

            TextBoxTemplateSampleImageFile.Text = TemplateSampleImageFileName
        End Sub

        Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
            DialogResult = DialogResult.Cancel
            Hide()
        End Sub

        Private Sub ButtonContinue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonContinue.Click
            If (m_CurrentFiles IsNot Nothing AndAlso m_CurrentFiles.Length > 1 AndAlso CheckBoxUseCurrent.Checked) Then
                CurrentFiles = m_CurrentFiles
            End If
            TemplateName = TextBoxTemplateName.Text
            DialogResult = DialogResult.OK
            Hide()
        End Sub

        Private Sub EnableDisableContinueButton()
            Dim textTemplateName As String = TextBoxTemplateName.Text.Trim()
            ' A name that is only an extension is rejected. For example, ".isty" has an empty base
            ' name.
            If (textTemplateName = "" OrElse textTemplateName.StartsWith(".")) Then
                ButtonContinue.Enabled = False
            Else
                ButtonContinue.Enabled = True
            End If
        End Sub

        Private Sub TextBoxTemplateName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxTemplateName.TextChanged
            ' Static keeps the flag between calls. Setting Text inside
            ' SetTemplateNameFileExtension raises TextChanged again, and the nested call returns
            ' here instead of recursing.
            Static loopCheck As Boolean = False

            If (loopCheck) Then
                Exit Sub
            End If

            loopCheck = True
            SetTemplateNameFileExtension()
            loopCheck = False

            EnableDisableContinueButton()
        End Sub

        Private Sub FrmCreateTemplate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            If PAGlobal.UiIsRTL Then
                WindowUtilities.SetControlsToRTL(Me)
            End If

            isReady = True
        End Sub

        ''' <summary>
        ''' CheckedChanged fires on both checking and unchecking, so switching to the bundle option
        ''' is also caught here.
        ''' </summary>
        Private Sub RadioButtonTemplate_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonTemplate.CheckedChanged
            SetTemplateNameFileExtension()
        End Sub

        Private Sub SetTemplateNameFileExtension()
            ' Nothing is appended to an empty name, which keeps Continue disabled.
            If (TextBoxTemplateName.Text = "") Then
                Exit Sub
            End If

            ' Replacing Text moves the caret to the start. After the first typed character, "A"
            ' becomes "A.isty" and the caret is put back after the "A" so typing continues
            ' normally.
            Dim goToEndOne As Boolean = (TextBoxTemplateName.Text.Length = 1)
            ' Only the last dot starts the extension. "My.Layout.isty" keeps "My.Layout", and
            ' switching to a bundle gives "My.Layout.tb". A name with no dot gets the extension
            ' appended.
            Dim startExtensionIndex As Integer = TextBoxTemplateName.Text.LastIndexOf(".", StringComparison.Ordinal)
            If (startExtensionIndex = -1) Then
                startExtensionIndex = TextBoxTemplateName.Text.Length
            End If
            If (RadioButtonTemplate.Checked) Then
                TextBoxTemplateName.Text = TextBoxTemplateName.Text.Substring(0, startExtensionIndex) & ".isty"
            Else
                TextBoxTemplateName.Text = TextBoxTemplateName.Text.Substring(0, startExtensionIndex) & ".tb"
            End If
            If (goToEndOne) Then
                TextBoxTemplateName.Select(1, 0)
            End If
        End Sub

        ''' <summary>
        ''' Clears the hook so it no longer refers to a closed form.
        ''' </summary>
        Private Sub FrmCreateTemplate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            UI.CreateTemplateHook = Nothing
        End Sub
    End Class
End Namespace
