' A dialog that collects a contact email, a problem description and optional documents and files,
' then packs debug backup data and a summary into a zip and submits a bug report through the
' Paratext feedback system. The constructor stores the current book, document and job.
' SelectDocuments and SelectFiles fill the two backup lists, and the labels show how many items
' each list holds. SendReport validates the input, builds the zip, and either attaches it, uploads
' it in the background, or writes a desktop report file for the user to email. The book, document
' and job are shared state that Timer1_Tick and SendReport can clear, and whether m_Doc is Nothing
' decides which backup path is used.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports NetLoc
Imports Paratext.Base
Imports Paratext.Data
Imports Paratext.Data.Feedback
Imports PtxUtils
Imports PtxUtils.Markup

Namespace PublishingAssistant
Public Class FrmReportProblem


    ''' <summary>
    ''' Current InDesign context. Any of these may be Nothing when no document was open, when the
    ''' timer found InDesign gone, or when SendReport found no documents chosen.
    ''' </summary>
    Private m_Book As PABook = Nothing
    Private m_Doc As ClsDocument = Nothing
    Private m_Job As Job = Nothing
    ''' <summary>
    ''' Documents chosen for the debug backup. When its count is zero, ValidateData asks for
    ''' confirmation and SendReport drops the book, document and job context.
    ''' </summary>
    Private m_DocsToBackup As New List(Of String)
    Private m_FilesToBackup As New List(Of String)
    ''' <summary>
    ''' Handed to the document selector and later to PerformDebugBackup along with the chosen
    ''' documents.
    ''' </summary>
    Private m_BackupAllPictures As Boolean = False
    ''' <summary>
    ''' Holds the case number supplied by the feedback callback, or the zip path in parentheses when
    ''' the report falls back to a manual send. SendReport's closing trace messages use it.
    ''' </summary>
    Private informationString As String
    ''' <summary>
    ''' Setup shared by every instance: designer controls, localization of all control text, and the
    ''' window icon.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        'Apply localization
        NetLoc.ParatextLocalizer.Ctrl(Me)


        'Initialise system icon
        Me.Icon = PaIcon

    End Sub
    Public Sub New(ByVal book As PABook, ByVal doc As ClsDocument,
                   ByVal job As Job)

        ' MyClass.New runs this class's private constructor, so the controls exist before the
        ' labels and email box are written below.
        MyClass.New()
        m_Book = book
        m_Doc = doc
        m_Job = job

        ' Both lists are still empty here, so the labels start at zero.
        UpdateDocsList()
        UpdateFilesList()

        ' Fills in the email from the Paratext registration. SendReport writes it back if the user
        ' edits it.
        txtEmail.Text = Users.RegistrationInfo.EmailAddress

    End Sub

    Private Sub ButtonDocuments_Click(sender As Object, e As EventArgs) Handles ButtonDocuments.Click
        ' The click work runs inside CatchClickExceptions, so exceptions from the selector are
        ' handled there rather than in the event handler.
        Utilities.DebugUtilities.CatchClickExceptions( _
        AddressOf SelectDocuments)
    End Sub
    ''' <summary>
    ''' Open the Wizard to add documents to the problem report output
    ''' </summary>
    Private Sub SelectDocuments()

        ' With no book yet but InDesign running, the active document is requested. m_Book is
        ' tested again below, so this call may fill in the context.
        If m_Book Is Nothing AndAlso Utilities.IDUtilities.IsIDAppRunning() Then
            'try getting document loaded in ID.  If a doc is active in ID it could help in troubleshooting
            CheckAndGetActiveDocumentLocation(m_Doc, m_Book, m_Job)
        End If

        If m_Book Is Nothing Then
            MsgBox(Localizer.Str("You must have a document selected in InDesign before you can add documents"), IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
        Else
            ' The earlier selection is passed in as the starting state, and the returned list
            ' replaces it entirely.
            m_DocsToBackup = SelectDocsInBook(m_Book, m_BackupAllPictures, FrmDocSelector.DocSelectorModes.debugBackup, m_DocsToBackup)
            UpdateDocsList()
        End If

    End Sub

    Private Sub ButtonFiles_Click(sender As Object, e As EventArgs) Handles ButtonFiles.Click
        Utilities.DebugUtilities.CatchClickExceptions( _
        AddressOf SelectFiles)
    End Sub

    ''' <summary>
    ''' Open the Wizard to add files to the problem report output
    ''' </summary>
    Private Sub SelectFiles()
        ' The file browser starts at the job folder when a job is known, otherwise at the settings
        ' folder.
        Dim p As String
        If IsNothing(m_Job) Then
            p = PAGlobal.SettingsFolder
        Else
            p = m_Job.JobPath
        End If

        Dim x As New FrmFileListExplorer(m_FilesToBackup, p, "")
        Dim result = x.ShowDialog(Me)
        If result = DialogResult.OK Then
            ' The list is replaced only on OK, so cancelling the browser keeps the earlier
            ' selection.
            m_FilesToBackup = x.FileList
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is closed and
        ' disposed explicitly.
        x.Close()
        x.Dispose()
        UpdateFilesList()
    End Sub

    Private Sub UpdateDocsList()
        LabelDocumentsList.Text = String.Format(Localizer.Str("{0} documents have been included."), m_DocsToBackup.Count.ToString)
    End Sub
    Private Sub UpdateFilesList()
        LabelFilesList.Text = String.Format(Localizer.Str("{0} files have been included."), m_FilesToBackup.Count.ToString)
    End Sub

    Private Sub cmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
        Utilities.DebugUtilities.CatchClickExceptions( _
        AddressOf SendReport)
    End Sub

    ''' <summary>
    ''' Send the problem report to the Publishing Assistant web site (via Paratext) and creates a zip file with the problem report output
    ''' </summary>
    Private Sub SendReport()

        'start the problem report subject line
        Dim subjectLine As String = "Problem Report: "

        ' With no documents chosen, the context is cleared so the zip goes to the writable data
        ' path and the backup runs without InDesign.
        If m_DocsToBackup.Count = 0 Then
            m_Book = Nothing
            m_Job = Nothing
            m_Doc = Nothing
        End If

        If Not ValidateData() Then
            Exit Sub
        End If

        ' The form stays hidden during the long backup and upload. BringToFront shows it again for
        ' prompts and at the end.
        Hide()

        'setup variables.   zipFile holds the path+filename of the problem report output
        Dim fullDescription As String
        Dim attachFile As Boolean
        Dim summaryFile, zipFile, tempDirectory As String

        'build the subject line
        Dim shortDescription As String
        ' PadRight(121) makes Substring(0, 120) safe for short text. A 30-character description is
        ' padded and then trimmed back, while a 200-character one is cut to 120. Line breaks
        ' become spaces so the subject stays on one line.
        shortDescription = txtDescription.Text.PadRight(121).Substring(0, 120).Replace(vbLf, " ").Replace(vbCr, " ").Trim()

        ' Aggregate prefixes every item with ", ", so {"A","B"} becomes ", A, B". Trim removes
        ' only whitespace, so the leading comma remains in the log text.
        Dim lstDocs As String = (m_DocsToBackup.Cast(Of Object)().Aggregate("", Function(current, o) current + (", " + o.ToString()))).Trim()
        Dim lstFiles As String = (m_FilesToBackup.Cast(Of Object)().Aggregate("", Function(current, o) current + (", " + o.ToString()))).Trim()

        Trace.TraceInformation("~~~ email: {0}; backup documents: {1}; backup files: {2}; message: {3}", txtEmail.Text, lstDocs, lstFiles, shortDescription)

        'update the email address in Paratext if it's changed
        Utilities.ParatextUtilities.UpdateRegistrationEmailIfChanged(txtEmail.Text)


        Dim errorStrings As New List(Of String)

        'create the problem report zip file
        If IsNothing(m_Doc) Then
            ' Without a document, the zip is named under the writable data path. Otherwise it goes
            ' in the project's InDesign folder, named after the job with "_Debug_Backup".
            zipFile = PtxUtils.PathUtils.GetCyclicFileName(Path.Combine(Utilities.PathUtilities.WritableDataPath, "ReportFile"), "zip")
        Else
            zipFile = PtxUtils.PathUtils.GetCyclicFileName(Path.Combine(m_Doc.ScrText.Directory, "InDesign", m_Job.JobName) & "_Debug_Backup", "zip")
        End If
        ' Any existing file at that path is deleted, so the archive is built from scratch rather
        ' than added to.
        File.Delete(zipFile)


        'Run Debug Backup to add the documents to the problem report zip file, and open and update 'ID' object if it isn't already open
        Using publishingZip As New Zip

            publishingZip.Load(zipFile, System.Text.Encoding.UTF8)

            If m_Doc Is Nothing Then 'no document selected - no active ID   

                ' Without an active document, the last book, document, job folder and project
                ' recorded in the active cache stand in for the InDesign context.
                Dim lastJobFolder = Utilities.ActiveCacheUtilities.LastActiveJobDirectory
                Dim lastBookName = Utilities.ActiveCacheUtilities.LastActiveBookPath
                Dim lastDocName = Utilities.ActiveCacheUtilities.LastActiveDocumentPath
                Dim scrTextName = Utilities.ActiveCacheUtilities.ProjectSubdirectory

                'this is the alternative way to run debug backup
                ClsDebugBackup.PerformDebugBackupWithoutID(lastBookName, lastDocName, lastJobFolder, scrTextName, publishingZip, m_DocsToBackup, m_FilesToBackup, errorStrings, False)
            Else 'document selected - we have an active ID

                ' A failed backup is reported to the user but does not stop the report. The
                ' summary and report are still produced.
                If Not ClsDebugBackup.PerformDebugBackup(m_Book, m_Doc, m_Job, publishingZip, m_DocsToBackup, m_FilesToBackup, m_BackupAllPictures, errorStrings) Then
                    MsgBox(Localizer.Str("Problem creating zip file: ") & zipFile, MsgBoxStyle.Critical)
                End If

            End If 'doc selected

            ' The summary starts with the standard Paratext details, then adds this application's
            ' name, version, architecture and install path.
            fullDescription = ProblemReporter.ProblemReporter.CreateStandardDetails(Nothing, False, Nothing, FeedbackType.Bug) & "      Application: " & Application.ProductName & " " & Application.ProductVersion & vbCrLf
            fullDescription &= "      Application Architecture: " & Platform.ApplicationArchitectureString & vbCrLf
            fullDescription &= "      PA path: " & Utilities.PathUtilities.AppPath & vbCrLf
            ' The cached InDesign version is the fallback. If querying the live application throws
            ' NullReferenceException, the cached value is kept.
            Dim id As IDApplicationVersion = PAGlobal.IDVersion
            'get app version
            Try
                id = New IDApplicationVersion(PAGlobal.IDApp)
            Catch ex As NullReferenceException
                'do nothing if ID is no longer available
            Catch ex As System.Runtime.InteropServices.COMException
                ' COM errors caused by a disconnected object or a missing RPC server are expected
                ' when InDesign has closed, so only other COM errors are logged.
                If Not Utilities.PAUtilities.ObjectDisconnectedOrNoRPCServer(ex) Then
                    ErrorUtils.LogException(ex)
                End If
            End Try
            If Not IsNothing(id) Then
                fullDescription &= "      InDesign version: " & id.FullReleaseNumber & " (" & id.ReleaseName & ")" & vbCrLf
                fullDescription &= "      InDesign region: " & id.RegionName & vbCrLf
            End If
            fullDescription &= vbCrLf & "Full Description: " & txtDescription.Text      'I18N(not needed: PA Admin only)

            'setup variables
            subjectLine &= shortDescription
            Dim files As New List(Of String)
            ' A randomly named temp folder keeps summary.txt from colliding with other runs.
            tempDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(tempDirectory)

            ' Create a summary file and add to the the out list.
            summaryFile = Path.Combine(tempDirectory, "summary.txt")
            ' The summary is written as UTF-16 (Encoding.Unicode). Because the next loop adds it
            ' to the zip, a zip attachment also carries the summary.
            File.WriteAllText(summaryFile, fullDescription.ToString, System.Text.Encoding.Unicode)
            files.Add(summaryFile)

            'Add the files to the zip file
            For Each fileSpec As String In files
                AddFiles(fileSpec, publishingZip, errorStrings)
            Next
        End Using

        'Enclose the problem report zip file in an email.
        Try
            'BITS upload the large file before sending the problem report (so no BITS problems)

            Dim zipFileSize As Double

            zipFileSize = Utilities.FileUtilities.GetFileSize(zipFile)          'size of the file, in bytes

            ' 102400 bytes (100 KB) is the limit for attaching the zip directly. Larger files need
            ' an upload or a manual send.
            If zipFileSize <= 102400 Then
                attachFile = True
            Else                                        'file size is greater than 100k, 
                Dim bitsload As New BITSUploader
                Dim BITSJobID As String = ""
                Dim size As String = ClsDebugBackup.FileSizeFormat(zipFileSize)

                BringToFront()
                Dim options As MsgBoxStyle = MsgBoxStyle.YesNo Or IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)

                fullDescription &= vbCrLf & "Problem report backup source: " & zipFile
                ' When offline, the report is written to the desktop for manual sending, and the
                ' method returns without submitting anything.
                If InternetAccess.Status = InternetUse.Offline Then

                    RequestManualSend(zipFile)

                    DialogResult = DialogResult.OK
                    Return

                End If

                If MsgBox(String.Format(Localizer.Str("The report file is {0} long. Is it OK to automatically upload this to Publishing Assistant support?"), size) & vbCrLf & _
                                        Localizer.Str("Note! The file will be uploaded in the background and will not affect your work."),
                              options) = MsgBoxResult.Yes Then

                    ' After a successful upload, the returned job ID is added to the description
                    ' so support can find the file, and the zip is not attached.
                    If bitsload.Upload(zipFile, "http://upload.example/PublishingAssistant", "BITS_UPLOAD_USER", "BITS_UPLOAD_PASSWORD", Users.RegistrationInfo.UserName, BITSJobID) Then
                        fullDescription &= vbCrLf & "Problem report backup: " & BITSJobID

                        attachFile = False	'use BITSJobID to reference file
                    Else
                        ' A failed upload, like a refusal at the prompt, falls back to the desktop
                        ' report file and ends the method.
                        RequestManualSend(zipFile)
                        DialogResult = DialogResult.OK
                        Return
                    End If
                Else
                    RequestManualSend(zipFile)
                    DialogResult = DialogResult.OK
                    Return
                End If

            End If

            'send the email
            Dim uploadSuccess As Boolean = False
            Try
                ' The attachment starts as the summary file. It is replaced by the zip only when
                ' the zip is small enough and still exists.
                Dim attachment = New FeedbackAttachment(Path.GetFileName(summaryFile), IO.File.ReadAllBytes(summaryFile))
                If attachFile AndAlso IO.File.Exists(zipFile) Then
                    attachment = New FeedbackAttachment(Path.GetFileName(zipFile), IO.File.ReadAllBytes(zipFile))
                    fullDescription &= vbCrLf & "File attached to issue: " & zipFile
                End If

                Dim logAttachment As New FeedbackLogAttachment("PublishingAssistantLog.txt", PAGlobal.Logger)

                informationString = ""
                ' The case number handler is attached only for this one submission. Finally always
                ' removes it, so repeated reports never stack handlers.
                AddHandler FeedbackManager.ProvideCaseNumber, AddressOf PAObtainCaseNumber
                Dim problemData As New ParatextSupportFeedbackData("PAS", FeedbackType.Bug, subjectLine, fullDescription, txtEmail.Text, "Publishing Assistant", False, New FeedbackAttachment() {attachment, logAttachment})
                ProblemReporter.ProblemReporter.ReportProblem(problemData)
                ' On success attachFile is cleared, so the manual-send fallback below is skipped.
                uploadSuccess = True
                attachFile = False
            Catch ex As CannotConnectException
                ' Connection and HTTP failures are logged, and uploadSuccess stays False, which
                ' triggers the manual send below.
                ErrorUtils.LogException(ex)
                Trace.TraceWarning("The problem report wasn't sent because PA couldn't connect to YouTrack.")
            Catch ex As HttpException
                ErrorUtils.LogException(ex)
                Trace.TraceWarning("The problem report wasn't sent because PA couldn't connect to YouTrack.")
            Finally
                RemoveHandler FeedbackManager.ProvideCaseNumber, AddressOf PAObtainCaseNumber
            End Try

            ' PT-1141 - If we tried to upload the data but it didn't upload correctly, then report that there is no supporting data
            If Not IO.File.Exists(zipFile) Then zipFile = ""
            ' When submission failed, the manual send gets the zip path separately with an empty
            ' attachment list. An empty zipFile here means no supporting data.
            If Not uploadSuccess OrElse attachFile Then
                informationString = "(" & zipFile & ")"
                Dim problemData As New ParatextSupportFeedbackData("PAS", FeedbackType.Bug, subjectLine, fullDescription, txtEmail.Text, Nothing, False, New FeedbackAttachment() {})
                FeedbackManager.RequestManualSend(Nothing, "support@helpdesk.example", zipFile, problemData, "PA6.1")
            End If
        Catch e As Net.BITS.BITSException
            ' BITS failures are logged and rethrown with an English and a localized message. This
            ' skips the closing trace and the form's close, leaving the exception to the
            ' CatchClickExceptions wrapper.
            ErrorUtils.LogException(e)
            Throw New InvalidPADataException(String.Format("There is a problem with your BITS system. This may be because you " & _
                                                          "have an internet connection problem, or because your BITS system " & _
                                                          "needs to be reset. The BITS error message says: ""{0}"". ", e.Message), _
                    String.Format(Localizer.Str("There is a problem with your BITS system. This may be because you " & _
                                                "have an internet connection problem, or because your BITS system " & _
                                                "needs to be reset. The BITS error message says: ""{0}"". "), e.Message))

        End Try

        If String.IsNullOrEmpty(zipFile) Then
            Trace.TraceInformation("There is no supporting data for {0}.", informationString)
        Else
            Trace.TraceInformation("Supporting data for {0} is in {1}.", informationString, zipFile)
        End If

        BringToFront()
        ' DialogResult OK tells the caller the report was handled, whichever path was taken.
        Me.DialogResult = DialogResult.OK
        Close()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Called by the feedback manager during ReportProblem. The case number it stores is used in
    ''' the closing trace messages.
    ''' </summary>
    Private Sub PAObtainCaseNumber(caseNumber As String)
        informationString = caseNumber
    End Sub

    ''' <summary>
    ''' Checks run in order: email, then description, then confirmation when no documents were
    ''' added. The first failure shows its message and returns False, so SendReport stops before
    ''' hiding the form.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim MsgBoxWarning As MsgBoxStyle = MsgBoxStyle.Exclamation Or IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)

        If Not PtxUtils.StringUtils.IsValidEmail(txtEmail.Text) Then
            MsgBox(Localizer.Str("Please enter a valid email address"), MsgBoxWarning)
            Return False
        End If

        If txtDescription.Text = "" Then
            MsgBox(Localizer.Str("Please enter a description of the problem"), MsgBoxWarning)
            Return False
        End If

        If m_DocsToBackup.Count = 0 Then
            Dim MsgBoxWarning2 As MsgBoxStyle = MsgBoxStyle.YesNo Or IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)

            If MsgBox(Localizer.Str("You have not added any documents. It is much easier to troubleshoot the problem " &
                                              "when you include documents with your report. Do you want to continue?"), MsgBoxWarning2) = MsgBoxResult.No Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Picks the first unused desktop name, counting from 0. If "...-0.p8pr" and "...-1.p8pr"
    ''' already exist, "...-2.p8pr" is used. The zip is encoded into that file and the user is told
    ''' where to send it.
    ''' </summary>
    Private Shared Sub RequestManualSend(ByVal zipPath As String)
        Dim count As Integer = 0
        Dim desktopPath As String
        Do
            desktopPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory),
                                          String.Format("PA{0} Problem Report-{1}.p8pr", "6.1", count))
            count += 1
        Loop While IO.File.Exists(desktopPath)

        FeedbackManager.EncodeZipFile(zipPath, desktopPath)

        ' Keeps only the file name after the last directory separator, for the message to the
        ' user.
        Dim reportFileName As String = desktopPath.Substring(desktopPath.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

        Dim options As MsgBoxStyle = IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)
        MsgBox(String.Format(Localizer.Str("Please email the problem report file ""{0}"" located on your Desktop to ""{1}""") & vbCrLf & vbCrLf & vbCrLf &
                             String.Format(Localizer.Str("If the file is too large for your email system, share a link instead.")),
                             reportFileName, "support@helpdesk.example"), options)

    End Sub

    ''' <summary>
    ''' Splits fileSpec into a folder and a name pattern and adds each matching file to the zip.
    ''' filesInZip records added paths, so a path already listed is not zipped a second time. With
    ''' verifyFile, paths that no longer exist are skipped.
    ''' </summary>
    Private Shared Sub AddFiles(
  ByVal fileSpec As String,
  ByVal zipStream As Zip,
  ByVal filesInZip As List(Of String),
  Optional verifyFile As Boolean = True)

        Dim fileFolder As String = Paratext.Data.FileUtils.GetFolderName(fileSpec)
        Dim fileName As String = Paratext.Data.FileUtils.GetFileName(fileSpec)
        Dim filesToAdd As New List(Of String)
        For Each inputFile As System.IO.FileInfo In Paratext.Data.FileUtils.GetFilesInFolder(fileFolder, fileName)
            If verifyFile AndAlso Not IO.File.Exists(inputFile.FullName) Then Continue For
            If Not filesInZip.Contains(inputFile.FullName) Then
                filesInZip.Add(inputFile.FullName)
                filesToAdd.Add(inputFile.FullName)
            End If
        Next

        ' The same list is passed as both the files to add and their names in the zip.
        zipStream.ZipAndRenameFiles(filesToAdd, filesToAdd)
    End Sub

    Private Shared Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'nothing needed here
    End Sub

    ''' <summary>
    ''' When the InDesign application object is gone, the stored context is dropped so a stale
    ''' document is not backed up. SelectDocuments queries InDesign again if it is needed.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        'set document and jobfolder to nothing.   They will be reestablished if still needed
        If Not m_Book Is Nothing AndAlso PAGlobal.IDApp Is Nothing Then
            m_Book = Nothing
            m_Doc = Nothing
            m_Job = Nothing
        End If
    End Sub

    Private Sub frmReportProblem_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Right-to-left layout is applied once the form is shown, when the UI language needs it.
        If PAGlobal.UiIsRTL Then
            Utilities.WindowUtilities.SetControlsToRTL(Me)
        End If
    End Sub
End Class
End Namespace
