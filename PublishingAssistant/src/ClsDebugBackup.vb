' Gathers the files needed to reproduce a publishing problem into a Zip archive: project and job
' settings, layout documents, import text, fonts, pictures, debug output and the log. There are
' two routes. PerformDebugBackup works from live InDesign objects through Init, Backup and
' ZipAllFiles. PerformDebugBackupWithoutID reads settings files as plain text through
' BackupWithoutID and ZipAllFilesWithoutID. ExceptionBackup tries the first route and falls back
' to the second. Every gathering helper ends in AddFiles and AddFile, which append to
' index-aligned lists of disk paths and archive names; the archive is written once, by
' ZipAndRenameFiles, at the end of either zip routine.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports PtxUtils
Imports SIL.Scripture
Imports Paratext.Base
Imports Paratext.Data
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions
Imports NetLoc

Namespace PublishingAssistant
    ''' <summary>
    ''' Holds the state of one backup run. The Shared entry points each create an instance, fill it,
    ''' run it and discard it, so queued lists never carry over from one backup to the next.
    ''' </summary>
    Public Class ClsDebugBackup
        ''' <summary>
        ''' Archive folder that receives every font file, whatever folder it came from on disk; used
        ''' by AddFontFiles.
        ''' </summary>
        Private Const zipFontFolder As String = "Windows\Fonts\"
        ''' <summary>
        ''' Replaces the local settings folder prefix in archive names; applied by
        ''' SetBaseFolderToMyParatextProjects.
        ''' </summary>
        Private Const defaultParatextProjectsFolder As String = "My Paratext 8 Projects"

        Private m_Book As PABook
        Private m_Doc As ClsDocument
        Private m_Job As Job
        Private m_Scr As ScrText
        ''' <summary>
        ''' Set in Init only when the document preferences say Diglot, and Nothing otherwise; the
        ''' diglot branches of ZipAllFiles and AddDocument read it.
        ''' </summary>
        Private m_ScrDiglotSecondary As ScrText, m_BackupAllPictures As Boolean
        ''' <summary>
        ''' Result returned by Backup and BackupWithoutID. Only the last step of ZipAllFiles or
        ''' ZipAllFilesWithoutID writes it, so it stays False if the zip routine does not reach that
        ''' point.
        ''' </summary>
        Private m_BackupSucceeded As Boolean = False, m_DocsToBackup As List(Of String)
        ''' <summary>
        ''' Extra paths to include as given; both zip routines add them after everything else,
        ''' skipping any that do not exist.
        ''' </summary>
        Private m_FilesToBackup As List(Of String)
        ''' <summary>
        ''' Local paths already queued, checked case-insensitively by AddFile to skip duplicates.
        ''' The list belongs to the caller, who reads it afterwards to learn what went into the
        ''' archive.
        ''' </summary>
        Private m_FilesInZip As List(Of String)
        ''' <summary>
        ''' Parallel to m_ZipFilenamesToBeZipped: entry i is the disk path whose name inside the
        ''' archive is entry i of the other list. Both lists go together to ZipAndRenameFiles, so
        ''' they must always change in step.
        ''' </summary>
        Private m_LocalFilenamesToBeZipped As List(Of String)
        Private m_ZipFilenamesToBeZipped As List(Of String)
        ''' <summary>
        ''' Temporary '.Bad' copies of modified documents made by AddDocument. Backup's Finally
        ''' block deletes them after zipping, whether or not zipping succeeded.
        ''' </summary>
        Private m_TempFilesToDeleteAfterBackup As List(Of String)
        ''' <summary>
        ''' Cached paths and project name used only by the without-InDesign route, where live
        ''' objects may not be reachable.
        ''' </summary>
        Private m_BookFullName As String, m_DocFullName As String, m_JobPath As String, m_ScrTextName As String
        ''' <summary>
        ''' Archive opened and disposed by the caller; this class only queues names and calls
        ''' ZipAndRenameFiles on it once.
        ''' </summary>
        Private m_ZipStream As Zip

        ''' <summary>
        ''' Each argument replaces its field only when it is not Nothing, so fields for missing
        ''' arguments keep their defaults. The diglot secondary project is looked up by the name
        ''' stored in the document preferences.
        ''' </summary>
        Private Sub Init(book As PABook, doc As ClsDocument, job As Job)
            If Not IsNothing(book) Then m_Book = book
            If Not IsNothing(doc) Then
                m_Doc = doc
                If m_Doc.DocPrefs.Diglot Then m_ScrDiglotSecondary = ScrTextCollection.Get(m_Doc.DocPrefs.DiglotSecondaryProjectName)
            End If
            If Not IsNothing(job) Then
                m_Scr = job.ScrText
                m_Job = job
            End If
        End Sub

        ''' ------------------------------------------------------------------------------------
        Private Function Backup(docsToBackup As List(Of String), filesToBackup As List(Of String), backupAllPictures As Boolean, filesInZip As List(Of String), zipStream As Zip) As Boolean
            ' The inputs are kept in fields because the zip routine is handed to the progress
            ' runner as a parameterless delegate and can reach them only through the instance.
            m_BackupAllPictures = backupAllPictures
            m_DocsToBackup = docsToBackup
            m_FilesToBackup = filesToBackup
            m_FilesInZip = filesInZip
            m_ZipStream = zipStream
            ' A fresh list for each backup; AddDocument fills it and the Finally block below
            ' empties it on disk.
            m_TempFilesToDeleteAfterBackup = New List(Of String)

            Try
                Cursor.Current = Cursors.WaitCursor
                m_LocalFilenamesToBeZipped = New List(Of String)
                m_ZipFilenamesToBeZipped = New List(Of String)
                ' Pending project changes are written to disk first, so the copied files match
                ' what is in memory. The diglot secondary project gets the same treatment.
                If Not IsNothing(m_Scr) Then m_Scr.PersistChanges()
                If Not IsNothing(m_ScrDiglotSecondary) Then m_ScrDiglotSecondary.PersistChanges()

                ' Make sure everything is written out so that we have the latest information.
                ' It may be that this code is what caused the problem to begin with.
                ' Since the objective here is to allow us to solve the problem, we are NOT
                ' going to fix those issues at the same time. Instead we will possibly
                ' leave a trail of debug information that is otherwise lost when the user
                ' continues (and causes other problems).

                Progress.ProgressUtils.ExecuteOnSameThread(Localizer.Str("Creating Backup Zip..."), 0, AddressOf ZipAllFiles)
            Finally
                ' Runs even when zipping throws, so '.Bad' copies do not pile up next to the
                ' documents.
                For Each tempFile As String In m_TempFilesToDeleteAfterBackup
                    File.Delete(tempFile)
                Next
                ' Return the cursor to normal (pointer)
                Cursor.Current = Cursors.Default
            End Try

            ' The value set by ZipAllFiles. There is no Catch here, so an exception that escapes
            ' the progress call propagates before this line is reached.
            Return m_BackupSucceeded
        End Function

        ''' ------------------------------------------------------------------------------------
        Private Function BackupWithoutID(bookFullName As String, docFullName As String, jobPath As String, scrTextName As String,
                                         zipStream As Zip,
                                         docsToBackup As List(Of String), filesToBackup As List(Of String), filesInZip As List(Of String),
                                         forException As Boolean) As Boolean
            ' Unlike Backup, this route is fed plain paths and a project name, so it can run when
            ' InDesign objects are unavailable.
            m_BookFullName = bookFullName
            m_DocFullName = docFullName
            m_JobPath = jobPath
            m_ScrTextName = scrTextName
            m_FilesInZip = filesInZip
            ' The caller's list is emptied first, so names left from an earlier attempt cannot
            ' stop files from being queued again.
            m_FilesInZip.Clear()
            m_ZipStream = zipStream

            m_DocsToBackup = docsToBackup
            m_FilesToBackup = filesToBackup
            m_TempFilesToDeleteAfterBackup = New List(Of String)
            m_ZipFilenamesToBeZipped = New List(Of String)
            m_LocalFilenamesToBeZipped = New List(Of String)

            ' If opening the project fails, the error is ignored and m_Scr stays Nothing.
            ' ZipAllFilesWithoutID then tries ScrTextCollection.Get before any step that needs the
            ' project folder.
            If IsNothing(m_Scr) AndAlso Not IsNothing(scrTextName) Then ErrorUtils.IgnoreErrors("Attempting to read project - will retry later",
                Sub() m_Scr = New ScrText(scrTextName, False, False, True, False))

            Try
                Cursor.Current = Cursors.WaitCursor
                ' For an exception backup the progress runner gets 0 instead of ShowCancelButton,
                ' so the user is given no cancel button. Other backups offer one.
                If forException Then
                    Progress.ProgressUtils.ExecuteOnSameThread(Localizer.Str("Creating Backup Zip..."), 0, AddressOf ZipAllFilesWithoutID)
                Else
                    Progress.ProgressUtils.ExecuteOnSameThread(Localizer.Str("Creating Backup Zip..."), Progress.CancelModes.ShowCancelButton, AddressOf ZipAllFilesWithoutID)
                End If

            Finally
                ' Return the cursor to normal (pointer)
                Cursor.Current = Cursors.Default
            End Try

            Return m_BackupSucceeded

        End Function

        ''' <summary>
        ''' Builds an exception backup from values remembered in ActiveCacheUtilities rather than
        ''' from live objects, which may be unusable at this point. It sets backupFilename and a
        ''' formatted backupFileSize through ByRef and returns the local paths placed in the
        ''' archive.
        ''' </summary>
        Public Shared Function ExceptionBackup(ByRef backupFilename As String, ByRef backupFileSize As String) As List(Of String)
            Dim doc As ClsDocument = Nothing, book As PABook = Nothing
            ' backupResult starts as a failure message and is overwritten as steps succeed. The
            ' Finally block traces whatever it holds on exit, including on the early returns.
            Dim backupResult As String = "Problem in ExceptionBackup.", filesInZip = New List(Of String)
            Dim jobPath As String = ActiveCacheUtilities.LastActiveJobDirectory, docFullName As String = ActiveCacheUtilities.LastActiveDocumentPath,
                    bookFullName As String = ActiveCacheUtilities.LastActiveBookPath,
                    zipPath As String = ActiveCacheUtilities.ZipPath, scrTextName As String = ActiveCacheUtilities.ProjectSubdirectory
            ' Despite its name, holds the result of the latest backup pass: first the
            ' InDesign-based pass, then, if that did not return True, the text-only pass. When the
            ' final value is False, the result message gets a 'not complete' prefix.
            Dim skipIdBackup As Boolean = False

            Try
                ' this "Trace" information should capture the data available by reading objects that have been closed (so COM exceptions wouldn't be thrown).
                ' Our attempt to capture "live" objects is done in the following ErrorUtils.IgnoreErrors
                Trace.TraceInformation("### ExceptionBackup jobPath = " & jobPath)
                Trace.TraceInformation("### ExceptionBackup bookFullName = " & bookFullName)
                Trace.TraceInformation("### ExceptionBackup docFullName = " & docFullName)

                ' Live InDesign calls can throw, so they are wrapped to ignore errors. They only
                ' add trace lines, and they fill in zipPath and the project name when the cache
                ' lacked them.
                ErrorUtils.IgnoreErrors("We don't want exceptions in the exception handler!",
                    Sub()
                        If Not IsNothing(PAGlobal.IDApp) AndAlso PAGlobal.IDApp.Documents.Count > 0 Then
                            Dim activeDoc As InDesign.Document = PAGlobal.IDApp.ActiveDocument
                            Trace.TraceInformation("### Active Document = " & activeDoc.FullName)
                            ' if the previous values didn't make it to the INI file we can pick them up here.
                            If IsNothing(zipPath) Then
                                zipPath = activeDoc.FullName
                                scrTextName = ActiveCacheUtilities.ParseProjectSubdirectory(zipPath)
                            End If

                            ' see if we can also log the active page
                            Dim actPage As InDesign.Page = IDO.ActivePage(PAGlobal.IDApp.ActiveWindow)
                            Trace.TraceInformation("### Active Page = " & actPage.Name)
                            ' see if we can also log the selected page
                            actPage = IDUtilities.GetSelectedPage(activeDoc)
                            If IsNothing(actPage) Then
                                Trace.TraceInformation("### Selected Page = (null)")
                            Else
                                Trace.TraceInformation("### Selected Page = " & actPage.Name)
                            End If
                        End If
                    End Sub)

                ' Get and check zipPath
                If IsNothing(zipPath) Then
                    backupResult = "Could not calculate zipPath."
                    Return New List(Of String)
                End If

                ' The folder that holds the project's jobs. It ends with a separator so the prefix
                ' test below matches whole folder names only.
                Dim scrDir As String = System.IO.Path.Combine(PAGlobal.SettingsFolder, scrTextName, "InDesign") & Path.DirectorySeparatorChar
                Dim shortFilename As String
                ' If the remembered path lies under "<settings>\<project>\InDesign\", the backup
                ' is named after the first folder below that, usually the job. For example,
                ' "...\InDesign\Job1\GEN.indd" gives "...\InDesign\Job1_Exception_Backup". Any
                ' other path, a path with no folder below that one, and a bare drive root, fall
                ' back to "Exceptions" in that folder.
                If zipPath.StartsWith(scrDir, StringComparison.CurrentCultureIgnoreCase) AndAlso Not zipPath.EndsWith(":\") AndAlso
                        zipPath.IndexOf(Path.DirectorySeparatorChar, scrDir.Length) >= 0 Then
                    shortFilename = zipPath.Replace(scrDir, "", True)
                    shortFilename = shortFilename.Substring(0, shortFilename.IndexOf(Path.DirectorySeparatorChar))
                    zipPath = scrDir & shortFilename
                Else
                    ' Jobs outside that folder share one 'Exceptions' base name. The folder is
                    ' created if missing so the archive can be written there.
                    zipPath = scrDir & "Exceptions"
                    If Not Directory.Exists(scrDir) Then Directory.CreateDirectory(scrDir)
                End If

                ' Get Filenames
                backupFilename = PtxUtils.PathUtils.GetCyclicFileName(zipPath & "_Exception_Backup", "zop")
                Dim fileSize As Double
                ' Do the backup
                Try
                    ' The InDesign-based pass is tried only when the live document wrapper refers
                    ' to the same file that the cache recorded, so live objects describe the
                    ' document that was active when the error occurred.
                    If Not IsNothing(PAGlobal.IDApp) AndAlso Not IsNothing(Common.G_ActiveClsDoc) AndAlso Not IsNothing(Common.G_ActiveClsDoc.IdDoc) AndAlso Common.G_ActiveClsDoc.IdDoc.FullName.Equals(docFullName, StringComparison.CurrentCultureIgnoreCase) Then
                        If Not IsNothing(PAGlobal.IDApp) AndAlso Common.GetOrCreateActiveDoc(doc, book) Then
                            Dim docsToBackup = New List(Of String)
                            If Not IsNothing(doc) Then docsToBackup.Add(doc.Fullname)
                            ' Only the open document is listed, with all pictures included. The
                            ' result decides below whether the text-only pass also runs.
                            skipIdBackup = PerformDebugBackup(book, doc, doc.Job, backupFilename, docsToBackup, New List(Of String)(), True, filesInZip)
                        End If
                    End If
                Catch ex As PAException
                    ' add the try/catch to force the move on to the next phase of the backup.
                    PtxUtils.ErrorUtils.LogException(ex)
                    Trace.TraceInformation("##{0}", "# The standard debug backup failed. A non-ID debug backup will be attempted next.")
                Catch exCom As COMException
                    ' A disconnected object or an unresponsive RPC server means InDesign cannot be
                    ' reached, which leaves the text-only pass below. Any other COM error
                    ' propagates to the caller.
                    If PAUtilities.ObjectDisconnectedOrNoRPCServer(exCom) Then
                        Trace.TraceInformation("##{0}", "# The standard debug backup failed because the RPC server is uncooperative. A non-ID debug backup will be attempted next.")
                    Else
                        Throw
                    End If
                End Try
                ' Runs when the first pass was skipped, failed or returned False. A new list keeps
                ' names queued by that pass out of the result, and the archive file is loaded
                ' again for this pass.
                If Not skipIdBackup Then
                    filesInZip = New List(Of String)
                    skipIdBackup = PerformDebugBackupWithoutID(bookFullName, docFullName, jobPath, scrTextName, backupFilename, filesInZip, True)
                End If

                ' If neither pass produced the archive, a message box tells the user and the list
                ' is returned with no size filled in.
                If Not System.IO.File.Exists(backupFilename) Then
                    MsgBox(Localizer.Str("Problem creating zip file: ") & backupFilename, MsgBoxStyle.Critical)
                    backupResult = "Exception backup not created."
                    Return filesInZip
                End If
                fileSize = FileUtilities.GetFileSize(backupFilename)
                ' The size is traced in bytes and also returned in readable form. The 'not
                ' complete' prefix follows the result of whichever pass ran last.
                backupResult = "Exception Backup Created:  " & backupFilename & ", " & fileSize.ToString & " bytes.  "
                If Not skipIdBackup Then backupResult = "Exception backup not complete.  " & backupResult
                backupFileSize = FileSizeFormat(fileSize)

            Finally
                Trace.TraceInformation(backupResult)
            End Try

            Return filesInZip

        End Function

        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' Perform a debug backup with the full information available
        ''' </summary>
        ''' <returns>true if done</returns>
        ''' ------------------------------------------------------------------------------------
        Public Shared Function PerformDebugBackup(book As PABook, doc As ClsDocument, job As Job, zipStream As Zip, docsToBackup As List(Of String), filesToBackup As List(Of String),
                includeAllPictures As Boolean, filesInZip As List(Of String)) As Boolean
            ' A new instance for each call keeps the queued lists, and the Static peripheral flags
            ' in AddDocument, apart between backups.
            Dim backup As New ClsDebugBackup()
            backup.Init(book, doc, job)
            Return backup.Backup(docsToBackup, filesToBackup, includeAllPictures, filesInZip, zipStream)
        End Function

        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' Perform a debug backup with the basic information obtainable without using InDesign.
        ''' We want this backup to complete before the user continues and through their ID work create
        ''' more serious problems.
        ''' </summary>
        ''' <returns>true if done</returns>
        ''' ------------------------------------------------------------------------------------
        Public Shared Function PerformDebugBackupWithoutID(bookFullName As String, docFullName As String, jobPath As String, scrTextName As String,
                                                            zipStream As Zip, docsToBackup As List(Of String), filesToBackup As List(Of String),
                                                            filesInZip As List(Of String), forException As Boolean) As Boolean
            ' Init is not called here, so m_Scr, m_Job, m_Book and m_Doc start as Nothing and the
            ' backup relies only on the names and paths passed in.
            Dim backup As New ClsDebugBackup()
            Return backup.BackupWithoutID(bookFullName, docFullName, jobPath, scrTextName, zipStream,
                                          docsToBackup, filesToBackup, filesInZip, forException)
        End Function

        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' Perform a debug backup
        ''' </summary>
        ''' <returns>true if done</returns>
        ''' ------------------------------------------------------------------------------------
        Public Shared Function PerformDebugBackup(book As PABook, doc As ClsDocument, job As Job, zipName As String, docsToBackup As List(Of String),
                filesToBackup As List(Of String), includeAllPictures As Boolean, filesInZip As List(Of String)) As Boolean
            ' Loads the archive at zipName with UTF-8 encoding. Using disposes the Zip when the
            ' inner call returns, after its files have been written.
            Using zipStream As New Zip()
                zipStream.Load(zipName, Encoding.UTF8)
                Return PerformDebugBackup(book, doc, job, zipStream, docsToBackup, filesToBackup, includeAllPictures, filesInZip)
            End Using
        End Function

        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' Perform a debug backup
        ''' </summary>
        ''' <returns>true if done</returns>
        ''' ------------------------------------------------------------------------------------
        Private Shared Function PerformDebugBackupWithoutID(bookFullName As String, docFullName As String, jobPath As String, scrTextName As String,
                                                                    zipName As String, filesInZip As List(Of String), forException As Boolean) As Boolean
            ' Same as above for the text-only route. The document and extra-file lists are empty
            ' because ExceptionBackup has only cached paths to offer.
            Using zipStream As New Zip()
                zipStream.Load(zipName, Encoding.UTF8)
                Return PerformDebugBackupWithoutID(bookFullName, docFullName, jobPath, scrTextName, zipStream,
                                                    New List(Of String), New List(Of String),
                                                    filesInZip, forException)
            End Using
        End Function

        ''' --------------------------------------------------------------------------------
        Public Shared Function FileSizeFormat(size As Double) As String
            ' Switches to megabytes at 1,048,576 bytes and to kilobytes at 1,024, showing up to
            ' two decimals with group separators. For example, 1,536 gives '1.5 Kbytes', 2,621,440
            ' gives '2.5 Mbytes' and 900 gives '900 Bytes'. The unit text goes through Localizer,
            ' so translations must keep the {0} slot.
            Dim formatted As String
            If size >= 1024 ^ 2 Then
                formatted = String.Format(Localizer.Str("{0} Mbytes"), (size / (1024 ^ 2)).ToString("#,###.##"))
            ElseIf size >= 1024 Then
                formatted = String.Format(Localizer.Str("{0} Kbytes"), (size / 1024).ToString("#,###.##"))
            Else
                formatted = String.Format(Localizer.Str("{0} Bytes"), size.ToString("#,###"))
            End If
            Return formatted
        End Function

        ''' <summary>
        ''' The final backup of all files will use all available information
        ''' </summary>
        Private Sub ZipAllFiles()
            ' Stays True unless a step reports failure or an exception is caught. Because
            ' exceptions are caught, the method always ends by copying this into
            ' m_BackupSucceeded.
            Dim success = True
            Try
                ' Records the InDesign release, and the region taken from the job specs, in the
                ' application settings before the settings files are gathered.
                If Not IsNothing(PAGlobal.IDVersion) Then PAGlobal.AppSettings.SaveSetting("General", "ID_Version", PAGlobal.IDVersion.ReleaseName)
                If Not IsNothing(m_Job) AndAlso Not IsNothing(m_Job.JobSpecs) Then
                    PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", m_Job.JobSpecs.GetValue("ppIDVersionRegion"))
                End If

                ' Let pending window messages be processed before working with the InDesign objects.
                Application.DoEvents()
                ' Always get a general backup completed (if possible) and then try to get a project/book specific error complete within a separate try/catch.
                If Not AddCommonFiles(m_Scr, m_Job) Then success = False

                ' Book-level content is gathered only when a book was supplied. The book is saved
                ' first, so its file on disk is current before it is queued.
                If Not Equals(m_Book, Nothing) Then
                    m_Book.Save()
                    AddFiles(m_Book.IdBook.FullName)

                    Dim diglotSecondaryJob As Job
                    ' For a diglot document, a Job is built for the secondary job named in the
                    ' primary job specs, under '<secondary project>\InDesign\<job>', and its
                    ' common files are added too. Otherwise diglotSecondaryJob stays Nothing,
                    ' which AddDocument never reads for a non-diglot document.
                    If m_Doc.DocPrefs.Diglot Then
                        Dim secondaryJobName = m_Job.JobSpecs.GetValue("ppDiglotSecondaryProjectJob")
                        diglotSecondaryJob = New Job(secondaryJobName, IO.Path.Combine(m_ScrDiglotSecondary.Directory, "InDesign", secondaryJobName),
                                                    m_ScrDiglotSecondary, Nothing)
                        If Not AddCommonFiles(m_ScrDiglotSecondary, diglotSecondaryJob) Then success = False
                    End If

                    ' Put in all of the document for this section (and diglot section, if available)
                    For Each Filename As String In m_DocsToBackup
                        ' Listed documents that are not on disk are skipped.
                        ' CheckForChangedMetadata runs on each existing one before it is opened
                        ' and queued.
                        If File.Exists(Filename) Then
                            DocumentMetadata.CheckForChangedMetadata(Filename, True)

                            If Not AddDocument(Filename, diglotSecondaryJob) Then success = False
                        End If
                    Next

                    ' Whole figure folders are added only on request. Otherwise the archive gets
                    ' only the pictures placed in the documents, through AddFigsInDocument.
                    If m_BackupAllPictures Then AddAllFigsInFiguresFolders()
                End If

                ' Extra files come last, each archived under its own path.
                For Each filespec As String In m_FilesToBackup
                    If File.Exists(filespec) Then AddFile(filespec, filespec)
                Next

                ' The log is written just before zipping so it holds the trace lines produced
                ' while gathering.
                AddLogFile()
                Trace.TraceInformation("Zip Counts: " & m_LocalFilenamesToBeZipped.Count.ToString & ", " & m_ZipFilenamesToBeZipped.Count.ToString)
                ' Nothing reaches the archive before this call; it receives the paired disk paths
                ' and archive names together.
                m_ZipStream.ZipAndRenameFiles(m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped)
            Catch ex As COMException
                ' InDesign may refuse to cooperate while the backup is running; log it and mark the backup as incomplete.
                ErrorUtils.LogException(ex)
                ' COM failures are logged and the backup is reported as failed; any files not yet
                ' written are left out of the archive.
                success = False
            Catch ex As Exception
                'It's important we don't throw anymore errors in this little bit of code. (exceptions in the exception handler)

                ErrorUtils.LogException(ex, "Update Code")
                success = False

                ' The queued lists are logged to help trace the failure. An ArgumentException also
                ' raises a debug assertion the first time it happens.
                PADebug.LogObject(m_LocalFilenamesToBeZipped)
                PADebug.LogObject(m_ZipFilenamesToBeZipped)
                If GetType(ArgumentException) Is ex.GetType Then
                    If ErrorUtils.IsFirstTime() Then Trace.Fail("clsDebugBackup 339")
                End If
            End Try
            m_BackupSucceeded = success
        End Sub

        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' The final backup of all files, without accessing the InDesign Application
        ''' </summary>
        ''' ------------------------------------------------------------------------------------
        Private Sub ZipAllFilesWithoutID()

            ' The version comes from the running InDesign when known, and otherwise from the job
            ' specs if a job with specs is loaded.
            If Not IsNothing(PAGlobal.IDVersion) Then
                PAGlobal.AppSettings.SaveSetting("General", "ID_Version", PAGlobal.IDVersion.ReleaseName)
                PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", PAGlobal.IDVersion.RegionName)
            Else
                If Not IsNothing(m_Job) AndAlso Not IsNothing(m_Job.JobSpecs) Then
                    PAGlobal.AppSettings.SaveSetting("General", "ID_Version", m_Job.JobSpecs.GetValue("ppIDVersion"))
                    PAGlobal.AppSettings.SaveSetting("General", "ID_VersionRegion", m_Job.JobSpecs.GetValue("ppIDVersionRegion"))
                End If
            End If
            ' Application-level settings from the writable data folder are queued whether or not a
            ' project is known.
            AddFiles(Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistant.ini"))
            AddFiles(Path.Combine(PathUtilities.WritableDataPath, "FontCatalog7.xml"))

            Application.DoEvents()
            ' Library files are gathered from the job's Libraries folder below. Closing the open
            ' libraries first is attempted only when an application object exists, and any failure
            ' is ignored.
            If Not IsNothing(PAGlobal.IDApp) Then ErrorUtils.IgnoreErrors("Closing InDesign libraries is not critical", Sub() IDUtilities.CloseIDLibraries())

            ' add all backup files that can be added without using InDesign
            If Not String.IsNullOrWhiteSpace(m_ScrTextName) Then
                ' Three patterns: files beside the project folder whose names start with the
                ' project name, files directly in the project folder, and files in its Gather
                ' subfolder.
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, m_ScrTextName & ".*"))
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, m_ScrTextName & "\*.*"))
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, m_ScrTextName & "\Gather\*.*"))

                ' all of the shared files used by both the primary and secondary projects
                AddCommonProjectFiles(m_ScrTextName)
                ' AddAllFigsInFiguresFolders and the category-image step read m_Scr.Directory, and
                ' the earlier attempt in BackupWithoutID may have left m_Scr as Nothing.
                If IsNothing(m_Scr) Then m_Scr = ScrTextCollection.Get(m_ScrTextName)

                ' Gather all Pictures, if necessary (not in ID files)
                AddAllFigsInFiguresFolders()

                ' Book and document paths come from the cache. Each document is paired with its
                ' '.Bad' copy, the file AddDocument saves for a document with unsaved changes, in
                ' case one is left on disk.
                If Not IsNothing(m_BookFullName) Then
                    AddFiles(m_BookFullName)
                End If
                If Not IsNothing(m_DocFullName) Then
                    AddFiles(m_DocFullName)
                    AddFiles(m_DocFullName & ".Bad")
                End If
                For Each filespec As String In m_DocsToBackup
                    AddFiles(filespec)
                    AddFiles(filespec & ".Bad")
                Next
                ' A job path ending in ':' is a bare drive such as 'C:', so no job patterns are
                ' tried against a drive root.
                If Not IsNothing(m_JobPath) AndAlso Not m_JobPath.EndsWith(":") Then
                    AddFiles(Path.Combine(m_JobPath, "*.txt"))
                    AddFiles(Path.Combine(m_JobPath, "ObjectStylesMasterDoc.indd"))
                    AddFiles(Path.Combine(m_JobPath, "PythonNoteProcessing_*.py"))

                    AddFiles(Path.Combine(m_JobPath, "*.ini"))
                    AddFiles(Path.Combine(m_JobPath, "*.log"))
                    AddFiles(Path.Combine(m_JobPath, "Import\*.*"))
                    AddFiles(Path.Combine(m_JobPath, "ImportDiglot\*.*"))
                    AddFiles(Path.Combine(m_JobPath, "Libraries\*.*"))
                    ' All of the POD folders have a complete set of backup up files that we don't want to lose.
                    Dim dirs() As String = Directory.GetDirectories(m_JobPath)
                    For Each folder As String In dirs
                        Dim name As String = Path.GetFileName(folder)
                        If name.StartsWith("POD_") Then
                            AddFiles(Path.Combine(m_JobPath, name, "*.xml"))
                            AddFiles(Path.Combine(m_JobPath, name, "*.pdf"))
                        End If
                    Next
                    AddFiles(Path.Combine(m_JobPath, "*.xml"))
                    AddFiles(Path.Combine(m_JobPath, "*.indb"))

                    ' JobSpecs5.ini is read as plain text and searched with regular expressions,
                    ' because no JobSpecs object is built on this route.
                    Dim jobSpecsFilename As String = Path.Combine(m_JobPath, "JobSpecs5.ini")
                    If File.Exists(jobSpecsFilename) Then
                        Dim jobSpecs As String
                        jobSpecs = File.ReadAllText(jobSpecsFilename)

                        ' Each helper pulls one kind of setting from the same text: study-bible
                        ' images, the diglot secondary project, fonts, number scripts and the
                        ' saved stylesheet template.
                        AddCategoryImagesWithoutID(m_JobPath, jobSpecs, m_Scr)

                        ZipSecondaryProjectWithoutID(jobSpecs)

                        ZipFontsWithoutIDFromJobSpecs(jobSpecs)

                        ZipNumberScriptsWithoutIDFromJobSpecs(jobSpecs)

                        ZipTemplateFromJobSpecs(jobSpecs)
                    End If

                    ' current.txt names fonts on tab-separated 'cFont' lines; those names can add
                    ' font files that the job specs do not list.
                    Dim currentFilename As String = Path.Combine(m_JobPath, "current.txt")
                    If File.Exists(currentFilename) Then
                        Dim current As String = File.ReadAllText(currentFilename)
                        ZipFontsWithoutIDFromCurrentTxt(current)
                    End If

                    ' Recent debug files are queued and old ones deleted; then a listing of every
                    ' file under the job folder is written and queued.
                    AddSpecialDebugFiles(m_JobPath)
                    AddFileList(m_JobPath)
                End If ' done with critical files
            End If

            ' Explicitly requested files to backup.
            For Each filespec As String In m_FilesToBackup
                If File.Exists(filespec) Then AddFile(filespec, filespec)
            Next

            AddLogFile()

            Trace.TraceInformation("Zip Counts: " & m_LocalFilenamesToBeZipped.Count.ToString & ", " & m_ZipFilenamesToBeZipped.Count.ToString)
            ' As in ZipAllFiles, the archive is written only here. This routine has no catch, so
            ' an exception leaves m_BackupSucceeded False and passes through BackupWithoutID to
            ' its caller.
            m_ZipStream.ZipAndRenameFiles(m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped)
            m_BackupSucceeded = True
        End Sub


        Private Sub AddCategoryImagesWithoutID(jobPath As String, jobSpecs As String, scrText As ScrText)
            ' A '(.*)' group stops at the end of a line but keeps the carriage return of a CRLF
            ' file, which Trim removes. Any value starting with 'y' in any case, such as 'Yes',
            ' turns category images on. Without the key the value is empty and nothing is added.
            Dim studyBible As String = Regex.Match(jobSpecs, "ppStudyBible=(.*)").Groups(1).Value.Trim()
            If studyBible.StartsWith("y", StringComparison.InvariantCultureIgnoreCase) Then AddCategoryImages(jobPath, scrText)
        End Sub

        Private Sub ZipTemplateFromJobSpecs(jobSpecs As String)
            ' The ppUseSavedStylesheet value, such as 'MyStyles.tb' or 'MyStyles.isty', goes to
            ' AddTemplate, which ignores other endings.
            Dim template As String = Regex.Match(jobSpecs, "ppUseSavedStylesheet=(.*)").Groups(1).Value.Trim()
            AddTemplate(template)
        End Sub

        Private Sub ZipFontsWithoutIDFromCurrentTxt(current As String)
            Dim FontFullnames As New List(Of String)
            ' The lazy group takes the text between 'current=' and the next tab before 'original'.
            ' For example, 'cFont:<tab>current=MyFont<tab>original=...' gives 'MyFont'. Repeated
            ' names are kept once.
            For Each match As Match In Regex.Matches(current, "cFont:\tcurrent=(.*?)\toriginal")
                If Not FontFullnames.Contains(match.Groups(1).Value) Then FontFullnames.Add(match.Groups(1).Value)
            Next

            ' The '*default*' entry is dropped so it is never looked up in the font catalog.
            If FontFullnames.Contains("*default*") Then FontFullnames.Remove("*default*")
            ZipFontNames(FontFullnames)
        End Sub

        Private Sub ZipFontsWithoutIDFromJobSpecs(jobSpecs As String)
            Dim FontFullnames As New List(Of String)
            ' Any key starting with 'pp' and ending in 'FontName' matches; for example,
            ' 'ppBodyFontName=MyFont' gives 'MyFont'. Values are trimmed before the duplicate
            ' check, so a trailing carriage return cannot create a second entry.
            For Each match As Match In Regex.Matches(jobSpecs, "pp.*?FontName=(.*)")
                If Not FontFullnames.Contains(match.Groups(1).Value.Trim()) Then FontFullnames.Add(match.Groups(1).Value.Trim())
            Next

            ZipFontNames(FontFullnames)
        End Sub

        Private Sub ZipNumberScriptsWithoutIDFromJobSpecs(jobSpecs As String)
            Dim NumberScript As String
            ' Covers every '...NumberScriptName' key in the text, while AddCommonFiles names the
            ' chapter, verse and page keys one by one. Repeats are resolved again and left to
            ' AddFile's duplicate check.
            For Each match As Match In Regex.Matches(jobSpecs, "pp.*?NumberScriptName=(.*)")
                NumberScript = match.Groups(1).Value.Trim()
                ZipNumberScript(NumberScript)
            Next
        End Sub

        ''' <summary>
        ''' Families match by prefix: a listed 'MyFont' also selects a catalog family named 'MyFont
        ''' Narrow'. Every style file of each selected family is queued into the archive's font
        ''' folder. The whole catalog is scanned once for each listed name.
        ''' </summary>
        Private Sub ZipFontNames(ByVal fontNames As List(Of String))
            For Each fontName In fontNames
                For Each Font As FontFamilyItem In FontCatalog.CurrentFontCatalog.Values
                    If Font.FontFamilyName.StartsWith(fontName) Then
                        For Each Style As FontStyleItem In Font.FontStyleList.Values
                            AddFontFiles(Style.FileName)
                        Next
                    End If
                Next
            Next
        End Sub

        Private Sub ZipSecondaryProjectWithoutID(jobSpecs As String)
            ' Diglot is detected as study bibles are, by a value starting with 'y'. The '='
            ' written right after each key keeps 'ppDiglotSecondaryProject=' from matching the
            ' 'ppDiglotSecondaryProjectJob' line.
            Dim diglot As String = Regex.Match(jobSpecs, "ppDiglot=(.*)").Groups(1).Value.Trim()
            If diglot.StartsWith("y", StringComparison.InvariantCultureIgnoreCase) Then
                Dim secondaryProjectName As String = Regex.Match(jobSpecs, "ppDiglotSecondaryProject=(.*)").Groups(1).Value.Trim()

                ' all of the shared files used by both the primary and secondary projects
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, secondaryProjectName & ".*"))
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, secondaryProjectName & "\*.*"))
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, secondaryProjectName & "\Gather\*.*"))
                AddCommonProjectFiles(secondaryProjectName)

                Dim secondaryJobName As String = Regex.Match(jobSpecs, "ppDiglotSecondaryProjectJob=(.*)").Groups(1).Value.Trim()
                ' The secondary job folder is built as '<settings>\<secondary
                ' project>\InDesign\<job>'.
                Dim jobPathSecondary As String = Path.Combine(PAGlobal.SettingsFolder, secondaryProjectName, "InDesign", secondaryJobName)

                AddFiles(Path.Combine(jobPathSecondary, "*.txt"))
                AddFiles(Path.Combine(jobPathSecondary, "*.indb"))
                AddFiles(Path.Combine(jobPathSecondary, "PythonNoteProcessing_*.py"))
                AddFiles(Path.Combine(jobPathSecondary, "*.ini"))
                AddFiles(Path.Combine(jobPathSecondary, "*.log"))
                AddFiles(Path.Combine(jobPathSecondary, "Import\*.*"))
                Dim jobSpecsFilename As String = Path.Combine(jobPathSecondary, "JobSpecs5.ini")
                ' Only fonts and number scripts are read from the secondary job specs; its
                ' template, images and POD folders are not gathered.
                If File.Exists(jobSpecsFilename) Then
                    Dim secondaryJobSpecs As String = File.ReadAllText(jobSpecsFilename)
                    ZipFontsWithoutIDFromJobSpecs(secondaryJobSpecs)
                    ZipNumberScriptsWithoutIDFromJobSpecs(secondaryJobSpecs)
                End If
            End If ' diglot
        End Sub

        Private Sub AddCommonProjectFiles(scrTextName As String)
            ' Settings.xml is read as text. The StyleSheet value is resolved against the settings
            ' folder, and the project's '.ldml' and 'custom.*' files are added.
            Dim iniFile As String = File.ReadAllText(Path.Combine(PAGlobal.SettingsFolder, scrTextName, "Settings.xml"))

            Dim stylesheet As String = Regex.Match(iniFile, "<StyleSheet>(.*)</StyleSheet>").Groups(1).Value
            AddFiles(Path.Combine(PAGlobal.SettingsFolder, stylesheet))
            AddFiles(Path.Combine(PAGlobal.SettingsFolder, scrTextName, "*.ldml"))
            Dim encoding As String = Regex.Match(iniFile, "<Encoding>(.*)</Encoding>").Groups(1).Value
            ' An Encoding value made only of digits is skipped; any other value is treated as a
            ' file name in the settings folder and queued.
            If Not Regex.IsMatch(encoding, "^\d*$") Then
                AddFiles(Path.Combine(PAGlobal.SettingsFolder, encoding))
            End If
            AddFiles(Path.Combine(PAGlobal.SettingsFolder, scrTextName, "custom.*"))

            ' Versification files are added only if the project is found in the collection; a
            ' Nothing result from Find is skipped.
            Dim scr As ScrText = ScrTextCollection.Find(scrTextName)
            If Not IsNothing(scr) Then AddVersificationFiles(scr)
        End Sub

        ''' <summary>
        ''' Adds the common files.
        ''' </summary>
        ''' <param name="scr">The Paratext ScrText</param>
        ''' <param name="job">The PA job</param>
        ''' <returns>true if successful</returns>
        Private Function AddCommonFiles(scr As ScrText, job As Job) As Boolean
            Dim template As String

            ' Makes sure that the JobSpecs exists.
            If Not IsNothing(job) AndAlso IsNothing(job.JobSpecs) Then
                Dim newSpecs As JobSpecs

                If File.Exists(IO.Path.Combine(scr.Directory, "InDesign", job.JobName, "JobSpecs5.ini")) Then
                    newSpecs = New JobSpecs(job.JobName, scr, False, "") ' The constructor looks for it.
                Else
                    Dim iniSpecs = IO.Path.Combine(scr.Directory, "InDesign", job.JobName, "JobSpecs.ini")
                    If Not IO.File.Exists(iniSpecs) Then
                        Return False
                    End If
                    newSpecs = New JobSpecs(job.JobName, scr, False, iniSpecs) ' The constructor looks for it.
                End If
                ' The saved values are loaded before the specs are attached to the job, so the
                ' GetValue calls below and in AddDocument can read them.
                newSpecs.GetSavedSpecs()
                job.JobSpecs = newSpecs
            End If

            ' Project-level settings, mapping and stylesheet files. The default stylesheet is
            ' tried as given, in the settings folder and in the project folder, and whichever of
            ' these exist are archived.
            If Not Equals(scr, Nothing) Then
                AddFiles(Path.Combine(scr.Directory, scr.Name & ".ssf"))
                AddFiles(Path.Combine(scr.Directory, scr.Settings.LanguageID.Id & ".ldml"))
                AddFiles(Path.Combine(scr.Directory, "map*.cct"))
                AddFiles(Path.Combine(scr.Directory, "*.map"))
                AddFiles(Path.Combine(scr.Directory, "*.tec"))

                ' all of the versification information not available as Settings.xml
                AddVersificationFiles(scr)
                AddFiles(scr.Settings.DefaultStylesheetFileName)
                AddFiles(Path.Combine(scr.SettingsDirectory, scr.Settings.DefaultStylesheetFileName))
                AddFiles(Path.Combine(scr.Directory, scr.Settings.DefaultStylesheetFileName))
                AddFiles(Path.Combine(m_Job.ChangesPath, "changes.txt"))
                AddFiles(Path.Combine(m_Job.ChangesPath, "undoChanges.txt"))
                AddFiles(Path.Combine(m_Job.ChangesPath, "finalChanges.txt"))
                AddFiles(Path.Combine(m_Job.ChangesPath, "headerChanges.txt"))
                AddFiles(Path.Combine(m_Job.ChangesPath, "captionChanges.txt"))
                AddFiles(Path.Combine(scr.Directory, "hyphenatedWords.txt"))
                AddFiles(Path.Combine(scr.Directory, "custom.sty"))
                AddFiles(Path.Combine(scr.Directory, "frtbak.sty"))
                AddFiles(Path.Combine(scr.Directory, "CheckingStatus.xml"))
                AddFiles(Path.Combine(scr.Directory, "BookNames.xml"))
                AddFiles(Path.Combine(scr.Directory, "Settings.xml"))
                AddFiles(Path.Combine(scr.Directory, "map*.txt"))
                AddFiles(Path.Combine(scr.Directory, "ProjectUserAccess.xml"))
                AddFiles(Path.Combine(scr.Directory, "AlternateNumbering.py"))

                If Not IsNothing(job) Then
                    ' Jobs created by PA5 or later keep current.txt and the saved template setting
                    ' in the job itself. Older jobs keep current.txt in the project's InDesign
                    ' folder and the setting in the project settings.
                    If job.JobCreationPaVersion >= JobCreatedTypes.PA5 Then
                        AddFiles(Path.Combine(job.JobPath, "*current.txt"))
                    Else
                        AddFiles(Path.Combine(scr.Directory, "InDesign", "*current.txt"))
                    End If

                    If job.JobCreationPaVersion >= JobCreatedTypes.PA5 Then
                        template = job.JobSpecs.GetValue("ppUseSavedStylesheet")
                    Else
                        template = scr.Settings.GetSetting("ppUseSavedStylesheet", "")
                    End If
                    AddTemplate(template)

                    ' This is located in the job directory.
                    AddFiles(Path.Combine(m_Job.JobPath, "ObjectStylesMasterDoc.indd"))

                    ' Category images are gathered when the job spec value is exactly 'yes', in
                    ' any case.
                    If LCase(job.JobSpecs.GetValue("ppStudyBible")) = "yes" Then
                        AddCategoryImages(job.JobPath, scr)
                    End If

                    AddFiles(Path.Combine(job.JobPath, "PythonNoteProcessing_*.py"))

                    ' All of the POD folders have a complete set of backup up files that we don't want to lose.
                    Dim dirs() As String = Directory.GetDirectories(job.JobPath)
                    For Each folder As String In dirs
                        Dim name As String = Path.GetFileName(folder)
                        If name.StartsWith("POD_") Then
                            AddFiles(Path.Combine(job.JobPath, name, "*.xml"))
                            AddFiles(Path.Combine(job.JobPath, name, "*.pdf"))
                        End If
                    Next
                    AddFiles(Path.Combine(job.JobPath, "*.xml"))
                    ' AndAlso binds tighter than OrElse. PA5 jobs, and jobs of unknown age whose
                    ' '<job>.indb' lies in the job folder, use the job folder. Other jobs use
                    ' '<project>\InDesign\<job>.indb' and an NRComposer.ini inside a subfolder
                    ' named after the job.
                    If job.JobCreationPaVersion >= JobCreatedTypes.PA5 OrElse
                            job.JobCreationPaVersion = JobCreatedTypes.Unknown AndAlso
                            File.Exists(Path.Combine(job.JobPath, job.JobName & ".indb")) Then
                        AddFiles(Path.Combine(job.JobPath, job.JobName & ".indb"))
                        AddFiles(Path.Combine(job.JobPath, "NRComposer.ini"))
                    Else
                        AddFiles(Path.Combine(scr.Directory, "InDesign", job.JobName & ".indb"))
                        AddFiles(Path.Combine(job.JobPath, job.JobName, "NRComposer.ini"))
                    End If
                    AddFiles(Path.Combine(job.JobPath, "JobSpecs*.ini"))
                    AddFiles(Path.Combine(job.JobPath, "AdjustmentProps.ini"))
                    AddFiles(Path.Combine(job.JobPath, "PyCreateDocResults.log"))

                    AddFiles(Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistant.ini"))
                    AddFiles(Path.Combine(PathUtilities.WritableDataPath, "FontCatalog7.xml"))

                    Dim NumberScript As String
                    ' The chapter, verse and page number script names are each resolved to a file
                    ' by ZipNumberScript.
                    NumberScript = job.JobSpecs.GetValue("ppChapterNumberScriptName")
                    ZipNumberScript(NumberScript)
                    NumberScript = job.JobSpecs.GetValue("ppVerseNumberScriptName")
                    ZipNumberScript(NumberScript)
                    NumberScript = job.JobSpecs.GetValue("ppPageNumberScriptName")
                    ZipNumberScript(NumberScript)

                    AddSpecialDebugFiles(job.JobPath)
                    AddFileList(job.JobPath)
                End If
            End If
            ' Reaching this line counts as success; files that are missing along the way do not
            ' change the result.
            Return True

        End Function


        Private Sub AddVersificationFiles(scr As ScrText)
            ' The versification file is queued only when FullPath is not empty. custom.vrs in the
            ' project folder is added whenever it is present.
            Dim filename As String = scr.Settings.Versification.FullPath
            If filename <> "" Then AddFiles(filename)
            AddFiles(Path.Combine(scr.Directory, "custom.vrs"))
        End Sub

        Private Sub AddCategoryImages(jobPath As String, scr As ScrText)
            ' Any error while reading StudyBibleLayout.xml or copying images is ignored so the
            ' rest of the backup goes on. Files queued before the error stay queued.
            ErrorUtils.IgnoreErrors("The backup should continue, even if StudyBibleLayout.xml is corrupted.",
                Sub()
                    Dim layoutFile As String = Path.Combine(jobPath, "StudyBibleLayout.xml")

                    If File.Exists(layoutFile) Then
                        AddFiles(layoutFile)

                        Dim SB As SBPageDefinition = SBPageDefinition.InitializeFromFile(jobPath)
                        For Each CategoryDef As SBCategory In SB.CategoryDefs
                            If CategoryDef.UseCategorySettings AndAlso CategoryDef.ImageFileName <> "" Then
                                ' Copy external files, so everything is in the right relative location.
                                If CategoryDef.ImageFileName.StartsWith(scr.Directory, StringComparison.CurrentCultureIgnoreCase) Then
                                    AddFiles(CategoryDef.ImageFileName)
                                Else
                                    If Not Directory.Exists(Path.Combine(jobPath, "Category Images")) Then PathUtilities.CreateFolder(Path.Combine(jobPath, "Category Images"))
                                    Dim newFname As String = Path.Combine(jobPath, "Category Images\") & FileUtils.GetFileName(CategoryDef.ImageFileName)
                                    FileUtils.CopyFile(CategoryDef.ImageFileName, newFname, True)
                                    AddFiles(newFname)
                                End If
                            End If
                        Next
                    End If
                End Sub)
        End Sub

        Private Sub ZipNumberScript(numberScriptName As String)
            ' NumberScripts.FileSpec turns a script name into a file spec; AddFiles ignores an
            ' empty result.
            Dim fileSpec As String = NumberScripts.NumberScripts.FileSpec(numberScriptName)
            AddFiles(fileSpec)
        End Sub

        Private Sub AddTemplate(fname As String)
            ' An existing '.tb' template is queued and its name turned into the stylesheet name:
            ' 'MyStyles.tb' becomes 'tb_MyStyles.isty'. An existing '.isty' is then queued along
            ' with every '.istyp' sharing its base, so 'tb_MyStyles.isty' also brings
            ' 'tb_MyStyles*.istyp'. Other endings, or files missing from the styles folder, add
            ' nothing.
            If fname.EndsWith(".tb") Then
                If File.Exists(Path.Combine(PAGlobal.StylesAndTemplatesFolder, fname)) Then
                    AddFiles(Path.Combine(PAGlobal.StylesAndTemplatesFolder, fname))
                    fname = "tb_" & fname.Substring(0, fname.LastIndexOf(".tb", StringComparison.CurrentCultureIgnoreCase)) & ".isty"
                End If
            End If
            ' The '.isty' test is case-insensitive through LCase, while the '.tb' test above is
            ' case-sensitive.
            If LCase(Right(fname, 5)) = ".isty" Then
                If File.Exists(Path.Combine(PAGlobal.StylesAndTemplatesFolder, fname)) Then
                    AddFiles(Path.Combine(PAGlobal.StylesAndTemplatesFolder, fname))
                    AddFiles(Path.Combine(PAGlobal.StylesAndTemplatesFolder, Left(fname, InStrRev(LCase(fname), ".isty") - 1) & "*.istyp"))
                End If
            End If
        End Sub

        Private Sub AddFileList(s As String)
            ' Writes one line for each file under the folder and all its subfolders: last write
            ' time, size with group separators right-aligned in 13 characters, then the full path.
            ' A 2,048-byte file gives its time, eight spaces, '2,048' and its path. FileList.txt
            ' in the writable data folder is overwritten and then queued.
            Dim d As New DirectoryInfo(s)
            Dim fileList As String = ""
            For Each fileInfo As IO.FileInfo In d.GetFiles("*.*", SearchOption.AllDirectories)
                fileList &= fileInfo.LastWriteTime.ToString & " " & fileInfo.Length.ToString("N0").PadLeft(13) & " " & fileInfo.FullName & vbCrLf
            Next
            Dim fname As String = Path.Combine(PathUtilities.WritableDataPath, "FileList.txt")
            File.WriteAllText(fname, fileList, Encoding.UTF8)
            AddFiles(fname)
        End Sub

        ' only add the special files if they are recent; old ones are removed
        Private Sub AddSpecialDebugFiles(jobPath As String)
            ' Files in the job's Debug folder younger than 300 seconds are queued, files older
            ' than 3600 seconds are deleted, and files in between are left alone. Ages are
            ' measured against local time.
            Dim debugFolder As String = Path.Combine(jobPath, "Debug")
            Dim di As New DirectoryInfo(debugFolder)
            If di.Exists Then
                For Each fileInfo As IO.FileInfo In di.GetFiles
                    Dim ageInSeconds = (DateTime.Now - fileInfo.LastWriteTime).TotalSeconds
                    If ageInSeconds < 300 Then
                        AddFiles(fileInfo.FullName)
                    ElseIf ageInSeconds > 3600 Then
                        File.Delete(fileInfo.FullName)
                    End If
                Next
            End If
        End Sub

        Private Sub AddLogFile()
            ' The logger is flushed, then its LogData is written over any earlier
            ' PublishingAssistantLog.txt before being queued.
            PAGlobal.Logger.Flush()
            File.WriteAllText(Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistantLog.txt"), PAGlobal.Logger.LogData)
            AddFiles(Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistantLog.txt"))
        End Sub

        ''' <summary>
        ''' Adds one layout document together with the import files, fonts, pictures and project
        ''' book files it depends on. Returns False when project book files could not be gathered
        ''' for it.
        ''' </summary>
        Private Function AddDocument(docFileSpec As String, diglotSecondaryJob As Job) As Boolean
            ' Static locals in an instance method last for the life of the instance. Peripheral
            ' files are therefore gathered at most once per backup for each project, however many
            ' peripheral documents are listed.
            Static addedPeriphs As Boolean
            Static addedDiglotPeriphs As Boolean
            Dim idDoc As InDesign.Document
            Dim sFileName As String
            Dim ImportStartsWith As String = ""
            Dim job As Job
            Dim filenameToZip As String = docFileSpec
            Dim success As Boolean = True

            idDoc = IDUtilities.IsDocOpen(docFileSpec)
            ' A document that is open with unsaved changes is saved as a copy with '.Bad'
            ' appended. That copy is archived under the original name, so the archive shows the
            ' unsaved state without the original file being written. If no copy appears, the
            ' original file on disk is used.
            If Not IsNothing(idDoc) Then
                If idDoc.Modified Then
                    filenameToZip = docFileSpec & ".Bad"
                    DebugUtilities.MySaveACopy(idDoc, filenameToZip)
                    If Not File.Exists(filenameToZip) Then filenameToZip = docFileSpec
                End If
            End If

            ' The document is opened here whether or not it was open already; the end of this
            ' method closes it again only if it is unmodified.
            idDoc = PAGlobal.IDApp.Open(docFileSpec, True, InDesign.idOpenOptions.idDefaultValue)

            Application.DoEvents()        ' open doesn't process the window events for "saving". This clears the way for any GUI file saving commands.

            AddFile(filenameToZip, docFileSpec)
            ' The '.Bad' copy is temporary; Backup's Finally block deletes it.
            If filenameToZip.EndsWith(".Bad") Then m_TempFilesToDeleteAfterBackup.Add(filenameToZip)

            ' get the imports for each document -- the text files that should be analyzed for problems
            sFileName = PathUtilities.JobNameFromPath(docFileSpec)

            ' In PA5 jobs a document may sit in another job's folder. A Job is then built for that
            ' folder and its common files are added, and the main job is used otherwise.
            If m_Job.JobCreationPaVersion >= JobCreatedTypes.PA5 AndAlso sFileName <> m_Job.JobName Then
                job = New Job(sFileName, docFileSpec.Substring(0, docFileSpec.LastIndexOf(Path.DirectorySeparatorChar)), m_Scr, m_Book)
                AddCommonFiles(m_Scr, job) ' these only matter if the settings have been modified.
            Else
                job = m_Job
            End If
            ' In study-bible jobs with a Libraries folder, matching open libraries are closed. The
            ' loop walks the indexes downward so that closing one does not shift those still to
            ' visit, and pauses after each close.
            If LCase(job.JobSpecs.GetValue("ppStudyBible")) = "yes" Then
                If Directory.Exists(IO.Path.Combine(job.JobPath, "Libraries")) Then
                    For indx As Integer = PAGlobal.IDApp.Libraries.Count To 1 Step -1
                        If PAGlobal.IDApp.Libraries.IDItem(indx).Name.StartsWith(ImportStartsWith) Then
                            PAGlobal.IDApp.Libraries.IDItem(indx).Close()
                            Application.DoEvents()
                            Threading.Thread.Sleep(250)
                        End If
                    Next
                End If
            End If

            AddFontsInDocument(idDoc)
            AddFigsInDocument(idDoc)
            ' The file name without its ".indd" extension. For example, "...\Job1\GEN.indd" gives
            ' "GEN", and the imports picked up are then "<ImportPath>\GEN*.txt" and "GEN.ini" (as the
            ' job's documents name them).
            sFileName = Path.GetFileNameWithoutExtension(idDoc.FullName)
            AddFiles(Path.Combine(job.ImportPath, sFileName & "*.txt"))
            AddFiles(Path.Combine(job.ImportPath, sFileName & ".ini"))
            ' Cover documents, whose names contain 'ZZCVR', also bring the project's '_A2OTH'
            ' import text and settings.
            If sFileName.Contains("ZZCVR") Then ' extra information about anything at the front and back of the bibles.
                AddFiles(Path.Combine(job.ImportPath, m_Scr.Name & "_A2OTH*.txt"))
                AddFiles(Path.Combine(job.ImportPath, m_Scr.Name & "_A2OTH*.ini"))
            End If

            ' Diglot documents add import text and settings for both sides: from this job's diglot
            ' import folder and from the secondary job's import folder, with and without the
            ' secondary project name as prefix. The secondary project's book files follow.
            If Not m_Doc Is Nothing Then
                If m_Doc.DocPrefs.Diglot Then
                    AddFiles(Path.Combine(job.ImportPathDiglot, m_Doc.DocPrefs.DiglotSecondaryProjectName & "_" & sFileName & "*.txt"))
                    AddFiles(Path.Combine(diglotSecondaryJob.ImportPath, m_Doc.DocPrefs.DiglotSecondaryProjectName & "_" & sFileName & "*.txt"))
                    AddFiles(Path.Combine(job.ImportPathDiglot, sFileName & "*.txt"))
                    AddFiles(Path.Combine(job.ImportPathDiglot, m_Doc.DocPrefs.DiglotSecondaryProjectName & "_" & sFileName & ".ini"))
                    AddFiles(Path.Combine(diglotSecondaryJob.ImportPath, m_Doc.DocPrefs.DiglotSecondaryProjectName & "_" & sFileName & ".ini"))
                    If Not AddPtwBookFiles(sFileName, m_ScrDiglotSecondary, addedDiglotPeriphs, idDoc) Then _
                        success = False
                End If
            End If

            ' The primary project's book files are always attempted. addedPeriphs is passed ByRef
            ' so the Static flag records when peripheral files have been added.
            If Not AddPtwBookFiles(sFileName, m_Scr, addedPeriphs, idDoc) Then _
                success = False

            If LCase(job.JobSpecs.GetValue("ppStudyBible")) = "yes" Then
                AddFiles(Path.Combine(job.JobPath, "Libraries\" & sFileName & "_*.indl"))
            End If

            ' A document with unsaved changes stays open; only unmodified documents are closed.
            If Not idDoc.Modified Then idDoc.Close(InDesign.idSaveOptions.idAsk)

            Return success
        End Function

        Private Sub AddFontsInDocument(iddoc As InDesign.Document)
            ' InDesign collections are 1-based, hence the loop from 1 to Count. Fonts reported
            ' unavailable are traced and skipped. For other fonts, Location gives the font file,
            ' which is queued directly.
            Dim sType As String
            Dim ffStrings As New HashSet(Of String)
            For i As Integer = 1 To iddoc.Fonts.Count
                If iddoc.Fonts.IDItem(i).Status = InDesign.idFontStatus.idNotAvailable Then
                    Trace.TraceInformation("{0}{1}", "##", "# Font not available for debug backup: " & iddoc.Fonts.IDItem(i).Name)
                    Continue For
                End If
                sType = iddoc.Fonts.IDItem(i).Location.ToString
                ' A 'System Font' location gives no file, so the current user's Windows font
                ' registry key is searched for value names that start with the family name, and
                ' their file values are collected.
                If sType = "System Font" Then ' this should not happen, something went wrong when the document was originally created.
                    Dim fontfamilyLike As String = iddoc.Fonts.IDItem(i).FontFamily
                    Dim FontsKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion\Fonts")
                    If FontsKey IsNot Nothing Then
                        For Each fname As String In FontsKey.GetValueNames
                            If fname.StartsWith(fontfamilyLike, StringComparison.Ordinal) Then ffStrings.Add(FontsKey.GetValue(fname).ToString)
                        Next
                        FontsKey.Close()
                    End If
                Else
                    AddFontFiles(sType)
                End If
            Next
            ' The HashSet keeps each registry file once, even when several fonts of a family led
            ' to it.
            For Each ffstring In ffStrings
                AddFontFiles(ffstring)
            Next
        End Sub

        Private Sub AddFontFiles(fontFileName As String)
            ' Fonts go to 'Windows\Fonts\' in the archive under their file name only. A Type 1
            ' '.pfb' also brings its metrics file from the same folder: 'Abc.pfb' adds 'Abc.pfm'.
            AddFiles(fontFileName, zipFontFolder)

            ' check the case where ".pfb" file name is used for TypeOne Fonts.
            If fontFileName.EndsWith(".pfb", StringComparison.CurrentCultureIgnoreCase) Then
                fontFileName = fontFileName.Substring(0, fontFileName.LastIndexOf(".", StringComparison.CurrentCulture)) & ".pfm"
                AddFiles(fontFileName, zipFontFolder)
            End If
        End Sub

        Private Sub AddFigsInDocument(iddoc As InDesign.Document)
            Dim linkPath As String
            For i As Integer = 1 To iddoc.AllGraphics.Count
                If IDUtilities.IsPicture(iddoc.AllGraphics(i)) Then
                    Dim graphicLink As InDesign.Link = IDO.ItemLink(iddoc.AllGraphics(i))
                    If Not IsNothing(graphicLink) Then
                        linkPath = graphicLink.IDFilePath()
                        AddFile(linkPath, m_Scr.Directory & "\local\figures\" & FileUtils.GetFileName(linkPath))
                    Else
                        PADebug.LogObject(iddoc.AllGraphics(i))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Add all project files for the specified reference passed.
        ''' </summary>
        ''' <param name="docname">The file name without the path containing the Scripture verse text needed (modified to just a Bk# reference).</param>
        ''' <param name="scr">The project</param>
        ''' <returns>true if successful</returns>
        Private Function AddPtwBookFiles(ByVal docname As String, ByVal scr As ScrText, ByRef alreadyAddedPeriphs As Boolean, iddoc As InDesign.Document) As Boolean
            ' The VerseRef carries the project's versification, so book IDs parsed in AddPtwFile
            ' resolve against it.
            Dim srf As New VerseRef
            Dim success As Boolean = True
            srf.Versification = scr.Settings.Versification

            ' Names containing 'periph', or equal to one of the short peripheral names below, add
            ' every non-canonical book file, once per project per backup through
            ' alreadyAddedPeriphs.
            If docname.Contains("periph", StringComparison.OrdinalIgnoreCase) Then
                If Not alreadyAddedPeriphs Then
                    AddAllPtwPeripheralFiles(srf, scr, docname)
                    alreadyAddedPeriphs = True
                End If
            Else
                Select Case LCase(docname)
                    Case "pub", "toc", "pref", "intro", "conc", "glo", "idx", "chron", "wm", "maps", "cov", "spine", "xxa", "xxb", "xxc", "xxd", "xxe", "xxf", "xxg", "frt", "bak", "oth", "nidx", "cnc", "ndx"
                        If Not alreadyAddedPeriphs Then
                            AddAllPtwPeripheralFiles(srf, scr, docname)
                            alreadyAddedPeriphs = True
                        End If
                    Case Else
                        ' collect the intro and body text frames that have content
                        Dim al As New List(Of IDTextFrame)
                        ' Only frames whose labels start with 'intro' or 'body' and whose content
                        ' is longer than three characters are searched.
                        For frm As Integer = 1 To iddoc.TextFrames.Count
                            Dim tf = iddoc.TextFrames.IDItem(frm)
                            If tf.Label.StartsWith("intro") OrElse
                               tf.Label.StartsWith("body") Then
                                If tf.IDContents.Length > 3 Then
                                    al.Add(tf)
                                End If

                            End If
                        Next

                        ' find the books named in the "mt space before" paragraphs
                        Dim bookList As New List(Of String)

                        For Each frm As IDTextFrame In al
                            ' The first word of each 'mt space before' paragraph is tried as a
                            ' book ID: 'GEN Genesis' gives 'GEN', and a one-word paragraph is
                            ' tried whole. Only IDs the canon knows (BookIdToNumber above 0) are
                            ' kept, each once.
                            Dim paraList As List(Of InDesign.Paragraph) = IDUtilities.MyInDesignSearchForParagraphs(frm, "mt space before", iddoc)
                            For Each para As InDesign.Paragraph In paraList
                                Dim content As String = para.IDContents().Trim
                                Dim subString As String
                                If content.Contains(" ") Then
                                    subString = content.Substring(0, content.IndexOf(" ", StringComparison.Ordinal)).Trim
                                Else
                                    subString = content
                                End If
                                If Canon.BookIdToNumber(subString) > 0 AndAlso
                                   Not bookList.Contains(subString) Then
                                    bookList.Add(subString)
                                End If
                            Next
                        Next
                        ' The last three characters of the document name are tried as a book ID.
                        ' For example, "Abc_GEN" adds "GEN". A name of exactly three characters is
                        ' tried whole, so "GEN" adds "GEN".
                        If docname.Length >= 3 Then
                            Dim bookId As String = docname.Substring(docname.Length - 3)
                            If Canon.BookIdToNumber(bookId) > 0 AndAlso
                                   Not bookList.Contains(bookId) Then
                                bookList.Add(bookId)
                            End If
                        End If
                        ' Each book goes in through a chapter 1, verse 0 reference such as 'GEN
                        ' 1:0', which AddPtwFile parses only to get the book number.
                        For Each bookId In bookList
                            If Not AddPtwFile(bookId & " 1:0", srf, scr) Then _
                               success = False
                        Next

                End Select
            End If
            Return success
        End Function

        Private Sub AddAllPtwPeripheralFiles(srf As VerseRef, scr As ScrText, docname As String)
            ' The book numbers come from BookSet(True), and only non-canonical books are
            ' considered. If a book's file is not added, the project folder is searched for a
            ' single file containing the document name and ending with the project's file-name
            ' suffix.
            Dim bs As New BookSet(True)

            For Each bookNumber In bs.SelectedBookNumbers
                Dim bookId As String = Canon.BookNumberToId(bookNumber)
                If Not Canon.IsCanonical(bookId) Then
                    If Not AddPtwFile(bookId & " 1:0", srf, scr) Then
                        Dim fname As String = GetFileNameInFolderIfOnlyOneExists(scr.Directory, "*" & docname & "*" & scr.Settings.FileNamePostPart)
                        ' try the next way to calculate the fname, if unsuccessful
                        If fname.Length > 0 Then
                            AddFiles(fname)
                        Else
                            ' 'nidx' and 'conc' documents get a second search using 'ndx' and
                            ' 'cnc'.
                            Select Case docname
                                Case "nidx"
                                    fname = GetFileNameInFolderIfOnlyOneExists(scr.Directory, "*ndx*" & scr.Settings.FileNamePostPart)
                                Case "conc"
                                    fname = GetFileNameInFolderIfOnlyOneExists(scr.Directory, "*cnc*" & scr.Settings.FileNamePostPart)
                            End Select
                            If fname.Length > 0 Then AddFiles(fname)
                        End If
                    End If
                End If
            Next
        End Sub

        Private Function GetFileNameInFolderIfOnlyOneExists(folder As String, filter As String) As String
            Dim count As Integer = 0, fname = ""
            ' The filter is wrapped in '*' again, so it can match anywhere in a name. '.bak' files
            ' are not counted. The full path is returned only when exactly one file matches; no
            ' match or several matches give an empty string, so an ambiguous pattern adds nothing.
            For Each fileInfo As IO.FileInfo In FileUtils.GetFilesInFolder(folder, "*" & filter & "*")
                If fileInfo.Name.EndsWith(".bak", StringComparison.InvariantCultureIgnoreCase) Then Continue For
                count += 1
                fname = fileInfo.FullName
            Next
            If count = 1 Then Return fname Else Return ""
        End Function

        Private Sub AddFile(localFilename As String, zipFilename As String)
            ' Skips a path that is already queued (compared case-insensitively), and only traces a
            ' path that does not exist. The archive name passes through
            ' SetBaseFolderToMyParatextProjects before queuing.
            If m_FilesInZip.Contains(localFilename, StringComparer.CurrentCultureIgnoreCase) Then Exit Sub
            If Not File.Exists(localFilename) Then
                Trace.TraceInformation("##{0} This file does not exist for backing up: {1}", "#", localFilename)
                Exit Sub
            End If

            Dim zipName As String = SetBaseFolderToMyParatextProjects(zipFilename)
            AddFile(localFilename, zipName, m_LocalFilenamesToBeZipped, m_ZipFilenamesToBeZipped, m_FilesInZip)
        End Sub

        Protected Shared Sub AddFile(localFilename As String, zipName As String, localFileList As List(Of String), zipFileList As List(Of String), fileList As List(Of String))
            ' Queues one pair of local path and archive name. If a queued archive name equals this
            ' file's path with its root removed, such as 'Data\a.txt' for 'C:\Data\a.txt', that
            ' pair is taken out, the new pair added, and the removed pair queued again by the
            ' recursive call at the end.
            fileList.Add(localFilename)

            ' remove the combination from the list if it is already there
            Dim removedLocal As String = Nothing, removedZip As String = Nothing
            Dim SubFilename As String = StringUtilities.EnsureNotStartsWith(localFilename, Path.GetPathRoot(localFilename))
            If zipFileList.Contains(SubFilename, StringComparer.InvariantCultureIgnoreCase) Then
                ' Counting the names before the first match gives that match's index, which is
                ' then used for all the lists.
                Dim index As Integer = zipFileList.TakeWhile(Function(n) String.Compare(n, SubFilename, StringComparison.CurrentCultureIgnoreCase) <> 0).Count
                removedLocal = localFileList(index)
                localFileList.RemoveAt(index)
                removedZip = zipFileList(index)
                zipFileList.RemoveAt(index)
                fileList.RemoveAt(index)
            End If

            ' A name already taken gets '_V2' before its extension, repeated as needed: 'a.txt',
            ' then 'a_V2.txt', then 'a_V2_V2.txt'.
            Do While zipFileList.Contains(zipName, StringComparer.InvariantCultureIgnoreCase)
                Dim index As Integer = zipName.LastIndexOf("."c)
                zipName = zipName.Substring(0, index) & "_V2" & zipName.Substring(index)
            Loop

            zipFileList.Add(zipName)
            localFileList.Add(localFilename)

            ' the value we removed is important to get back into the list for proper backing up
            If Not IsNothing(removedLocal) Then
                AddFile(removedLocal, removedZip, localFileList, zipFileList, fileList)
            End If
        End Sub

        ''' <summary>
        ''' Add a file to the list of file names to be zipped.
        ''' </summary>
        ''' <param name="fileSpec">The name of the file or a file specification with wildcard characters.</param>
        ''' ----------------------------------------------------------------------------------------
        Private Sub AddFiles(fileSpec As String, Optional alternateZipFolder As String = "")
            ' Empty specs are ignored, so callers can pass settings that may be blank. The spec is
            ' split into a folder and a file pattern, and a missing folder adds nothing. Each
            ' match is archived under its full path or, with alternateZipFolder, under that folder
            ' plus its file name. Failures are logged with folder and pattern, then rethrown.
            If String.IsNullOrEmpty(fileSpec) Then Exit Sub
            Dim Folder As String = FileUtils.GetFolderName(fileSpec)
            Dim Filename As String = FileUtils.GetFileName(fileSpec)
            ' if the folder is missing then it means the Scripture hasn't been set up yet.
            If Not Directory.Exists(Folder) Then Exit Sub
            Try
                For Each fileInfo As IO.FileInfo In FileUtils.GetFilesInFolder(Folder, Filename)
                    If alternateZipFolder <> "" Then
                        AddFile(fileInfo.FullName, Path.Combine(alternateZipFolder, fileInfo.Name))
                    Else
                        AddFile(fileInfo.FullName, fileInfo.FullName)
                    End If
                Next
            Catch ex As Exception
                PtxUtils.ErrorUtils.LogParameters(Folder, Filename)
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The project files are always resident in the settings folder, which may have
        ''' several different names on different installations.
        ''' There is no point in sending problem reports with one of several different names for what
        ''' is essentially one folder, so the zip always uses "My Paratext 8 Projects".
        ''' </summary>
        Private Function SetBaseFolderToMyParatextProjects(fullname As String) As String
            ' With a settings folder 'D:\Proj', 'D:\Proj\ABC\x.sfm' becomes 'My Paratext 8
            ' Projects\ABC\x.sfm'. Paths outside the settings folder come back unchanged.
            If fullname.StartsWith(PAGlobal.SettingsFolder, StringComparison.CurrentCultureIgnoreCase) Then
                Return fullname.Replace(StringUtilities.EnsureEndsWith(PAGlobal.SettingsFolder, Path.DirectorySeparatorChar), defaultParatextProjectsFolder & Path.DirectorySeparatorChar, True)
            Else
                Return fullname
            End If
        End Function


        ''' ------------------------------------------------------------------------------------
        ''' <summary>
        ''' Add output files to be zipped for the specified verse reference.
        ''' </summary>
        ''' <param name="ref">The Scripture verse reference</param>
        ''' <returns>true if successful</returns>
        ''' ------------------------------------------------------------------------------------
        Private Function AddPtwFile(ref As String, srf As VerseRef, scr As ScrText) As Boolean
            ' Parsing sets the book on the shared VerseRef, and the project's file for that book
            ' number is queued.
            srf.Parse(ref)

            AddFiles(scr.BookFilePath(srf.BookNum))

            Return True
        End Function

        Private Sub AddAllFigsInFiguresFolders()
            ' The project's 'figures' and 'local\figures' folders are added whole, each file under
            ' its own path, and a missing folder is skipped. GetFiles searches only the top level,
            ' so subfolders are left out.
            Dim myDir As New DirectoryInfo(m_Scr.Directory & "\figures")
            If myDir.Exists Then
                Dim Files() As IO.FileInfo = myDir.GetFiles("*.*")
                For Each figureFile As IO.FileInfo In Files
                    AddFile(figureFile.FullName, figureFile.FullName)
                Next
            End If
            myDir = New DirectoryInfo(m_Scr.Directory & "\local\figures")
            If myDir.Exists Then
                Dim Files() As IO.FileInfo = myDir.GetFiles("*.*")
                For Each figureFile As IO.FileInfo In Files
                    AddFile(figureFile.FullName, figureFile.FullName)
                Next
            End If
        End Sub

    End Class
End Namespace
