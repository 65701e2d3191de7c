' Wires the main form's menu items and toolbar buttons to page and job tools, running each one
' through one of two wrappers. PageToolsExecute requires InDesign to be running and reads the
' Shift, Control and Alt key states. It passes them to the chosen action, accepts pending changes
' on whatever object the action returns, and restores the InDesign user name whatever happens.
' PageToolsExecuteWithoutInDesign runs an action with no InDesign check and no change flushing;
' both wrappers call InitTask before and FinalizeTask after, and on failure report the error and
' call CleanupAndRelaunchMainForm. Other handlers read or write the release stage file, change
' FontCatalog idling, and enable Edit menu items only when an active document is found.
Imports System.IO
Imports System.Runtime.InteropServices
Imports InDesign
Imports Paratext.Data
Imports Paratext.Data.ProblemReporter
Imports Paratext.Data.Users
Imports NetLoc
Imports PtxUtils
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant

Partial Public Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

#Region "InDesign Utilities Menu Items"

#Region "File Menu"

    ''' <summary>
    ''' Shows an open-file dialog for an InDesign file and reports its release name in a message
    ''' box. JustIdling is turned off for the whole operation and set back on in Finally, so a
    ''' failing dialog or version read still restores it.
    ''' </summary>
    Private Sub DetermineInDesignFileVersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetermineInDesignFileVersionToolStripMenuItem.Click

        FontCatalog.JustIdling = False
        Dim dlgOpen As New OpenFileDialog

        ' Static, so the folder of the last chosen file survives between clicks and becomes the
        ' next dialog's starting folder; it starts at SettingsFolder.
        Static sFolder As String = SettingsFolder
        Try
        With dlgOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "indd, *.indb"
            .Filter = "InDesign Files|*.indd; *.indb"
            .InitialDirectory = sFolder
            .Title = Localizer.Str("Select InDesign File")
            ' Any dialog result other than Cancel counts as a selection.
            If .ShowDialog(Me) <> System.Windows.Forms.DialogResult.Cancel Then
                MsgBox("File Version = " & IDUtilities.GetIdFileReleaseName(.FileName))
                ' Updated only after GetIdFileReleaseName returns, so a failing read keeps the
                ' previous folder.
                sFolder = FileUtils.GetFolderName(.FileName)
            End If
        End With
        Finally
            dlgOpen.Dispose()
            FontCatalog.JustIdling = True
        End Try

    End Sub

#End Region

#Region "Tools"

#Region "Page Tools Menu Items"

    '============================================================================================================================
    Private Shared Sub EditDocumentMetadataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditDocumentMetadataToolStripMenuItem.Click
        '============================================================================================================================
        PageToolsExecute(AddressOf EditDocumentMetadata)
    End Sub

    '============================================================================================================================
    Private Shared Sub ProduceAugmentedRealityJSONToolStripMenuItem_Click(
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProduceAugmentedRealityJSONToolStripMenuItem.Click
        '============================================================================================================================
        PageToolsExecute(AddressOf ProduceAugmentedRealityJSON)
    End Sub

    '============================================================================================================================
    Private Shared Sub RevertJobToPrePA5StateToolStripMenuItem_Click(
        sender As Object, e As EventArgs) Handles RevertJobToPrePA5StateToolStripMenuItem.Click
        '============================================================================================================================
        PageToolsExecute(AddressOf ClickRevertJobToPrePA5State)
    End Sub

    '============================================================================================================================
    Private Shared Sub ResetIllustrationTagsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetIllustrationTagsToolStripMenuItem.Click
        '============================================================================================================================
        PageToolsExecute(AddressOf ResetIllustrationTags)
    End Sub


    '============================================================================================================================
    Private Shared Sub PageToolsExecute(action As Func(Of Boolean, Boolean, Boolean, Object))
        '============================================================================================================================
        Trace.Assert(Progress.ProgressUtils.OnMainUiThread)
        ' Modifier keys are read at click time with GetKeyState, where a negative value means the
        ' key is down. In test mode all three are forced to False so the result does not depend on
        ' the real keyboard. They reach the action in the order Shift, Control, Alt.
        Dim fShift As Boolean = Not UI.TestMode AndAlso (GetKeyState(Keys.ShiftKey) < 0)
        Dim fControl As Boolean = Not UI.TestMode AndAlso (GetKeyState(Keys.ControlKey) < 0)
        Dim fAlt As Boolean = Not UI.TestMode AndAlso (GetKeyState(Keys.Menu) < 0)

        ' Set only after FinalizeTask succeeds; the Finally block uses it to decide whether an
        ' error while restoring the user name should propagate.
        Dim taskCompletedSuccessfully As Boolean = False
        Try
            Dim obj As Object
            InitTask(True)
            ' FinalizeTask is called before throwing so the task opened by InitTask is closed; the
            ' exception is then caught by one of the handlers below, reported, and the main form
            ' relaunched.
            If Not IDUtilities.IsIDAppRunning Then
                FinalizeTask()
                Throw New InvalidPADataException("InDesign must be open in order to perform this operation.", Localizer.Str("InDesign must be open in order to perform this operation."))
            End If
            IDApp.UserName = "PA_BOT" ' Setting UserName so that the process moves through to Print Production.
            ' The action's return value picks what to flush: a list of strings, a Book, a Document
            ' or a Page. Any other value, including Nothing, is left alone.
            obj = action(fShift, fControl, fAlt)

            ' flush changes and save progress for all objects we just modified
            If TypeOf (obj) Is List(Of String) Then
                IDUtilities.AcceptAllChanges(DirectCast(obj, List(Of String)))
            ElseIf TypeOf (obj) Is InDesign.Book Then
                IDUtilities.AcceptAllChanges(DirectCast(obj, InDesign.Book))
            ElseIf TypeOf obj Is Document Then
                IDUtilities.AcceptAllChanges(DirectCast(obj, Document))
            ElseIf TypeOf (obj) Is Page Then
                ' remove changed objects on page if any
                ErrorUtils.IgnoreErrors("Accepting the changes isn't mission critical.",
                                   Sub()
                                       ' For a page, failures while accepting changes are
                                       ' swallowed by IgnoreErrors rather than failing the whole
                                       ' operation.
                                       IDUtilities.AcceptAllChanges(DirectCast(obj, Page))
                                   End Sub)
            End If

            FinalizeTask()
            taskCompletedSuccessfully = True
        Catch ex As PAException
            ex.ReportToUser()
            CleanupAndRelaunchMainForm(New OperationOptions())
        Catch ex As COMException
            ' These two COM error codes are treated as a locked object and turned into a message
            ' asking the user to unlock it; every other COM error goes to the general error
            ' reporter.
            If ex.ErrorCode = 11274 OrElse ex.ErrorCode = 774 Then ' Object is locked
                Call (New InvalidPADataException("This operation failed because an InDesign object is locked. Unlock it and try the operation again.", Localizer.Str("This operation failed because an InDesign object is locked. Unlock it and try the operation again."))).ReportToUser()
                CleanupAndRelaunchMainForm(New OperationOptions())
            Else
                ErrorReporter.Default.ReportException(ex)
                CleanupAndRelaunchMainForm(New OperationOptions())
            End If
        Catch ex As Exception
            ' Report exception but don't abort processing.
            ErrorReporter.Default.ReportException(ex)
            CleanupAndRelaunchMainForm(New OperationOptions())
        Finally
            ' Runs after every outcome, putting the InDesign user name back from PA_BOT to the
            ' registered user.
            Try
                IDApp.UserName = RegistrationInfo.UserName
            Catch ex As COMException
                ErrorUtils.LogException(ex)
                ' ignore the exception if the calling method already created and reported a more informative exception
                If taskCompletedSuccessfully AndAlso Not PAUtilities.ObjectDisconnectedOrNoRPCServer(ex) Then
                    Throw
                End If
            Catch ex As Exception
                ErrorUtils.LogException(ex)
                ' ignore the exception if the calling method already created and reported a more informative exception
                If taskCompletedSuccessfully Then
                    Throw
                End If
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Same setup, finalize and error handling as PageToolsExecute, for actions that do not need
    ''' InDesign. There is no running check, no modifier keys, no user name swap and no change
    ''' acceptance.
    ''' </summary>
    Private Shared Sub PageToolsExecuteWithoutInDesign(action As Action)
        Trace.Assert(Progress.ProgressUtils.OnMainUiThread)

        Try
            InitTask(True)
            action()
            FinalizeTask()
        Catch ex As PAException
            ex.ReportToUser()
            CleanupAndRelaunchMainForm(New OperationOptions())
        Catch ex As Exception
            ' Report exception but don't abort processing.
            ErrorReporter.Default.ReportException(ex)
            CleanupAndRelaunchMainForm(New OperationOptions())
        End Try
    End Sub

    Private Shared Sub uiReleaseStageNormal_Click(sender As Object, e As EventArgs) Handles uiReleaseStageNormal.Click
        ' The release stage file holds an empty string for the normal stage or "Beta" for the beta
        ' stage. The choice is only read back later, hence the restart prompt.
        File.WriteAllText(PathUtilities.ReleaseStagePath, "")
        MessageBox.Show(Localizer.Str("Restart Application"), Localizer.Str("Publishing Assistant"))
    End Sub

    Private Shared Sub uiReleaseStageBeta_Click(sender As Object, e As EventArgs) Handles uiReleaseStageBeta.Click
        File.WriteAllText(PathUtilities.ReleaseStagePath, "Beta")
        MessageBox.Show(Localizer.Str("Restart Application"), Localizer.Str("Publishing Assistant"))
    End Sub

    Private Sub CreateFigureReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateFigureReportToolStripMenuItem.Click
        PageToolsExecute(AddressOf CreateFigureReport)
    End Sub

    Private Sub releaseStageToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles ReleaseStageToolStripMenuItem.DropDownOpening
        ' A missing file counts as the normal stage. The text is trimmed, so a trailing newline
        ' still matches; any other content leaves both items unchecked.
        Dim sStage As String = ""
        If File.Exists(PathUtilities.ReleaseStagePath) Then _
            sStage = File.ReadAllText(PathUtilities.ReleaseStagePath).Trim
        uiReleaseStageNormal.Checked = sStage = ""
        uiReleaseStageBeta.Checked = sStage = "Beta"
    End Sub

    Private Shared Sub MenuToolStripMenuItem_DropDownOpened(sender As Object, e As EventArgs) Handles MenuToolStripMenuItem.DropDownOpened
        FontCatalog.waitForIdling = 60000
    End Sub


    ''' <summary>
    ''' The six change-file edit items are enabled only when InDesign is running, has at least one
    ''' open document, and GetOrCreateActiveDoc yields a document. A PAException from the lookup is
    ''' reported, and the items then keep their previous state because the assignments below it are
    ''' skipped.
    ''' </summary>
    Private Sub EditToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.DropDownOpening
        Try
            Dim doc As ClsDocument = Nothing
            Dim book As PABook = Nothing
            If IDUtilities.IsIDAppRunning Then
                ' GetOrCreateActiveDoc is called only when at least one document is open; with
                ' none open, doc stays Nothing and the items are disabled.
                If IDApp.Documents.Count > 0 Then
                    GetOrCreateActiveDoc(doc, book)
                End If
            End If
            Dim bHasDoc As Boolean = (doc IsNot Nothing)
            EditAllChangesFilesToolStripMenuItem.Enabled = bHasDoc
            EditChangestxtToolStripMenuItem.Enabled = bHasDoc
            EditUndoChangestxtToolStripMenuItem.Enabled = bHasDoc
            EditFinalChangestxtToolStripMenuItem.Enabled = bHasDoc
            EditHeaderChangestxtToolStripMenuItem.Enabled = bHasDoc
            EditCaptionChangestxtToolStripMenuItem.Enabled = bHasDoc
        Catch ex As PAException
            ex.ReportToUser()
        End Try
    End Sub

    Private Sub PrepareAndSubmitPODBundleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrepareAndSubmitPODBundleToolStripMenuItem.Click
        ' PrepareAndSubmit is passed as an action, so it must match Func(Of Boolean, Boolean,
        ' Boolean, Object) and receives the same modifier flags and change flushing as the other
        ' page tools.
        PageToolsExecute(AddressOf Archiving.FrmSubmitPODJob.PrepareAndSubmit)
    End Sub

    Private Sub ToolStripButtonExMarginalVerses_Click(sender As System.Object, ByVal e As EventArgs) Handles ToolStripButtonExMarginalVerses.Click
        PageToolsExecute(AddressOf RebuildMarginalVerses)
    End Sub

    Private Sub ToolStripButtonExMarginalVersesAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonExMarginalVersesAll.Click
        PageToolsExecute(AddressOf RebuildMarginalVersesAll)
    End Sub


#End Region

#End Region

    Private Shared Sub ThrowExceptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ThrowExceptionToolStripMenuItem.Click
        ' Runs DebugUtilities.ThrowException through the wrapper without InDesign, so whatever it
        ' throws takes the same reporting and relaunch path as a real tool.
        PageToolsExecuteWithoutInDesign(AddressOf DebugUtilities.ThrowException)
    End Sub

    Private Shared Sub ImportPA5xJobToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportPA5xJobToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ClickImportPA5xJob)
    End Sub

    Private Shared Sub CopyJobToolStripMenuItem_Click(sender As System.Object, ByVal e As System.EventArgs) Handles CopyJobToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ClickCopyPAJob)
    End Sub

    Private Shared Sub OpenJobToolStripMenuItem_Click(sender As System.Object, ByVal e As System.EventArgs) Handles OpenJobToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ClickOpenPAJob)
    End Sub

    Private Shared Sub OpenInDesignToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles OpenInDesignToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ClickOpenInDesign)
    End Sub

    Private Sub UpdateEmailAddressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateEmailAddressToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ClickUpdateEmailAddress)
    End Sub

#End Region

End Class
End Namespace
