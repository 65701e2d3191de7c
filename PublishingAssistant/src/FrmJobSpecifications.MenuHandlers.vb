Imports PtxUtils.Extensions

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

#Region "Menu items"
    Private Sub FileToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles FileToolStripMenuItem.DropDownOpening
        ' The font catalog is not waited for while the user needs the menu.
        FontCatalog.waitForIdling = 60000
        ' Save needs a job, but Delete needs only a project, because the delete dialog works from
        ' the project name and the job list rather than from the open job.
        SaveToolStripMenuItem.Enabled = m_Job IsNot Nothing
        DeleteJobToolStripMenuItem.Enabled = m_ScrText IsNot Nothing
    End Sub

    ''' <summary>
    ''' Enabling is worked out again each time the menu opens, so it always follows the current
    ''' m_Job.
    ''' </summary>
    Private Sub EditToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.DropDownOpening
        ' The changes files belong to a job.
        For Each item As ToolStripItem In EditToolStripMenuItem.DropDownItems
            item.Enabled = m_Job IsNot Nothing
        Next
    End Sub

    Private Sub ToolsToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        FontCatalog.waitForIdling = 60000
        ' These two items copy the enabled state of the matching form buttons, so the menu and the
        ' buttons always agree.
        CreateInDesignDocumentsToolStripMenuItem.Enabled = ButtonCreateIDDocs.Enabled
        AppendToolStripMenuItem.Enabled = ButtonAppendToOpenDocument.Enabled
        CreateTemplateFromCurrentConfigurationToolStripMenuItem.Enabled = m_Job IsNot Nothing
        AdjustJobForPODToolStripMenuItem.Enabled = m_Job IsNot Nothing
        ' The job settings and the print on demand bundle are those of the open document.
        PrepareAndSubmitPODBundleToolStripMenuItem.Enabled = Utilities.IDUtilities.IsIDAppRunning() AndAlso PAGlobal.IDApp.Documents.Count > 0
        ' Job settings follows the POD item: both need InDesign to be running with at least one
        ' open document. AndAlso keeps PAGlobal.IDApp from being read when InDesign is not
        ' running.
        JobSettingsToolStripMenuItem.Enabled = PrepareAndSubmitPODBundleToolStripMenuItem.Enabled
    End Sub

    Private Sub HelpToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.DropDownOpening
        FontCatalog.waitForIdling = 60000
        ' The advanced items show when the menu is opened with Shift held, never in test mode.
        AdvancedToolStripMenuItem.Visible = Not UI.TestMode AndAlso (ModifierKeys And Keys.Shift) = Keys.Shift
        ' The check mark is read from the stored setting each time the menu opens, so a toggle
        ' made by the item's click handler shows the next time.
        AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Checked = My.Settings.AutomaticUpdates
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                ' The exception is thrown inside the lambda given to CatchClickExceptions, so it
                ' ends up in that wrapper rather than leaving the event handler. It carries both
                ' the English text and its localized form.
                If m_ScrText Is Nothing OrElse m_Job Is Nothing Then
                    Throw New InvalidPADataException("You must select a project and a job before you can save your settings.",
                        NetLoc.Localizer.Str("You must select a project and a job before you can save your settings."))
                End If
                ' Bad values are marked on the form, and nothing is saved.
                If ValidateSpecs(True) Then SaveChanges(Nothing, "", True)
            End Sub)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ' Exit answers No and Close answers OK, so the caller can tell the two apart.
        If Not SaveChanges() Then Return
        ' The result is set before Close, so the caller can read it once the form has closed. If
        ' SaveChanges returns False, the form stays open.
        DialogResult = DialogResult.No
        Close()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        ' This uses the same save check as Exit. Only the DialogResult differs.
        If Not SaveChanges() Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub DeleteJobToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteJobToolStripMenuItem.Click
        ' The dialog gets the project name, with empty text when there is no project, and the
        ' form's own job list, ppTypesettingJob. The check after the dialog reads that list's
        ' selection.
        Using frmDeleteJob As New FrmDeleteJob(If(m_ScrText Is Nothing, "", m_ScrText.Name), ppTypesettingJob)
            ' The hook points at the dialog only while it is shown and is cleared once ShowDialog
            ' returns.
            UI.DeleteJobHook = frmDeleteJob
            frmDeleteJob.ShowDialog(Me)
            UI.DeleteJobHook = Nothing
        End Using
        ' When the form's own job was deleted, the form has no job left.
        If ppTypesettingJob.SelectedIndex = -1 Then m_Job = Nothing
        ' Controls are re-enabled after any deletion, so a form left without a job disables its
        ' job-bound controls.
        EnableDisableControls()
    End Sub

    Private Sub EditAllChangesFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditAllChangesFilesToolStripMenuItem.Click
        ' These are the same five files the single-file items open. Each call goes through
        ' EditChangesText, so each file gets its own CatchClickExceptions wrapper.
        For Each changesFile As String In {"changes.txt", "undoChanges.txt", "finalChanges.txt", "headerChanges.txt", "captionChanges.txt"}
            EditChangesText(changesFile)
        Next
    End Sub

    Private Sub EditChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditChangestxtToolStripMenuItem.Click
        EditChangesText("changes.txt")
    End Sub

    Private Sub EditUndoChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditUndoChangestxtToolStripMenuItem.Click
        EditChangesText("undoChanges.txt")
    End Sub

    Private Sub EditFinalChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFinalChangestxtToolStripMenuItem.Click
        EditChangesText("finalChanges.txt")
    End Sub

    Private Sub EditHeaderChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditHeaderChangestxtToolStripMenuItem.Click
        EditChangesText("headerChanges.txt")
    End Sub

    Private Sub EditCaptionChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditCaptionChangestxtToolStripMenuItem.Click
        EditChangesText("captionChanges.txt")
    End Sub

    ''' <summary>
    ''' Opens one of the job's changes files in the editor the program uses for them.
    ''' </summary>
    Private Sub EditChangesText(filename As String)
        ' m_Job is passed as it stands. The Edit items that call this method are enabled only when
        ' a job is open.
        DebugUtilities.CatchClickExceptions(Sub() Utilities.ShellUtilities.ShowChangesFile(filename, m_Job))
    End Sub

    Private Sub CreateTemplateFromCurrentConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateTemplateFromCurrentConfigurationToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                ' The template is built from the current form values, gathered with False, and
                ' from the stylesheet named in ppUseSavedStylesheet.
                ClsTemplate.CreateTemplate(GatherUserChoices(False), m_Job, ppUseSavedStylesheet.Text)
                ' The stylesheet list is refilled only if CreateTemplate returns without throwing.
                PopulateStylesheets(True)
            End Sub)
    End Sub

    Private Sub JobSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JobSettingsToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(Sub() Common.ClickJobSettings(False, False, False))
    End Sub

    Private Sub LocalizationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LocalizationToolStripMenuItem.Click
        Using frmChangeUserInterface As New FrmChangeUserInterfaceLanguage(m_Localizer)
            ' The language dialog takes the form's right-to-left setting, so its layout matches
            ' the form's.
            frmChangeUserInterface.RightToLeft = RightToLeft
            frmChangeUserInterface.ShowDialog(Me)
        End Using
    End Sub

    Private Sub PrepareAndSubmitPODBundleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrepareAndSubmitPODBundleToolStripMenuItem.Click
        ' Like Job settings, this acts on the open InDesign document. The Tools menu enables it
        ' only when one exists.
        DebugUtilities.CatchClickExceptions(Sub() Archiving.FrmSubmitPODJob.PrepareAndSubmit(False, False, False))
    End Sub

    Private Sub WhatsNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WhatsNewToolStripMenuItem.Click
        Common.ClickWhatsNew()
    End Sub

    Private Sub UserManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserManualToolStripMenuItem.Click
        Common.ClickHelp()
    End Sub

    Private Sub HelpOnMeasurementUnitsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpOnMeasurementUnitsToolStripMenuItem.Click
        Common.ShowHelpOnMeasurementUnits()
    End Sub

    Private Sub UpdateHelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateHelpToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(Sub() Common.UpdateHelp(Me))
    End Sub

    Private Sub CreateADebugBackupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateADebugBackupToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(AddressOf Common.ClickDebugBackup)
    End Sub

    Private Sub AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Click
        ' The setting is flipped and saved at once, and an asynchronous update check starts
        ' whatever the new value is.
        My.Settings.AutomaticUpdates = Not My.Settings.AutomaticUpdates
        My.Settings.SafeSave()
        Common.CheckForUpdatesAsync()
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        ' The synchronous check runs inside the click wrapper, but the asynchronous call in the
        ' toggle handler does not.
        DebugUtilities.CatchClickExceptions(AddressOf Common.CheckForUpdateSync)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Common.ClickAbout()
    End Sub

    Private Sub ViewTraceLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewTraceLogToolStripMenuItem.Click
        ' This handler calls DebugUtilities directly, with no click wrapper.
        DebugUtilities.ViewTraceLog()
    End Sub
#End Region

End Class
End Namespace
