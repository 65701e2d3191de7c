Imports System.IO
Imports Microsoft.Win32
Imports Paratext.Base
Imports Paratext.Base.Themes
Imports Paratext.Data
Imports Paratext.Data.Feedback
Imports Paratext.Data.Languages
Imports Paratext.Data.ProblemReporter
Imports Paratext.Data.RegistryServerAccess
Imports PtxUtils
Imports PtxUtils.Progress
Imports PtxUtils.UI
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Partial Public Class FrmPublishingAssistant
    Inherits Form

#Region " Startup "

    ''' <summary>
    ''' This code is based on http://msdn.microsoft.com/en-us/library/hh925568.aspx which says, "It is strongly
    ''' recommended that all applications target version .NET Framework 4.5.2 or higher."
    ''' The documentation about how to check for a .Net version is from
    ''' http://msdn.microsoft.com/en-us/library/hh925568%28v=vs.110%29.aspx which may change in the future.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub VerifyRequiredDotNetVersion()
        ' The 32-bit registry view is opened explicitly. A missing key or Release value shows no
        ' warning.
        Using ndpKey = RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine,
                                            RegistryView.Registry32).
                                            OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")
            If ndpKey IsNot Nothing AndAlso ndpKey.GetValue("Release") IsNot Nothing Then
                Dim releaseKey = CInt(ndpKey.GetValue("Release"))
                Trace.WriteLine("   Current .Net version = " & releaseKey.ToString)
                ' Only the registry Release value is compared. The 394802 threshold and the
                ' version named in the message go together, so change them as a pair.
                If releaseKey < 394802 Then
                    Trace.TraceInformation("~~~ .NET Framework version 4.6.2 should be installed. Current version = {0}", releaseKey)
                    MessageBox.Show(NetLoc.Localizer.Str("Warning!  .NET Framework Version 4.6.2 or newer should be installed to avoid significant performance issues.") &
                                    ControlChars.NewLine & ControlChars.NewLine &
                           NetLoc.Localizer.Str("Click the Help button to go to download site."),
                           NetLoc.Localizer.Str(".Net Framework Update Needed"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, "http://downloads.example/download/", "keyword")
                End If
            End If
        End Using

    End Sub

    Private Sub frmPublishingAssistant_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        G_FrmPublishingAssistant = Me

        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        IgnoreProblems = False
        IgnoreWarnings = False

        ' Any exception escaping these steps ends the application. A PAException is shown to the
        ' user. Anything else is logged, shown, appended to StartupLog.txt and sent to the error
        ' reporter.
        Try
            'This is required by Paratext code
            AddHandler Application.ApplicationExit, AddressOf OnApplicationExit

            ' Hook an actual exception handler in to the PtxUtils generic handler
            ProgressUtils.Implementation = New PtxUtils.UI.Progress.ProgressUtilsImpl()
            ' The lambda reads ErrorReporter.Default each time it runs, so after SetupErrorHandler
            ' replaces the reporter, progress errors go to the new one.
            AddHandler DirectCast(ProgressUtils.Implementation, PtxUtils.UI.Progress.ProgressUtilsImpl).HandleError,
                Sub(exception) ErrorReporter.Default.ReportException(exception)
            Alert.Implementation = New PtxUtils.UI.CustomAlert.CustomAlert

            ' ICU code in Paratext9, Mono, and Linux based tools wants to know which rendering engine
            ' is used (XeTeX or Firefox) so we try to load the corect ICU for your platform and engine.
            ' On Windows, however, we don't have a choice of rendering engines so it doesn't matter.
            ' But to keep ICUCommon* from complaining every time we put out a trace statement, we'll
            ' let it know which engine we use on Windows.
            Environment.SetEnvironmentVariable("ENGINE", "Firefox")

            WinformsTheme.Initialize(False)
            ' Registration is checked before the splash screen and every later step. An invalid
            ' registration throws, and the rest of startup is skipped.
            CheckRegistration()
            WindowUtilities.ShowSplashScreen(False)

            ' Initialize feedback manager
            FeedbackManager.Initialize(New PublishingAssistant.Feedback.PATrackerManager())

            ' This only warns, and startup continues whatever the installed version is.
            VerifyRequiredDotNetVersion()

            ' The reset offer appears only when Shift is held while the form loads, and never in
            ' test mode. It deletes only publishingassistant.ini and resets AppSettings, then runs
            ' the localization menu handler as if clicked.
            If Not TestMode _
                        AndAlso Control.ModifierKeys = Keys.Shift _
                        AndAlso MsgBox(NetLoc.Localizer.Str("Do you wish to reset all of your Publishing Assistant settings?") & vbCrLf &
                        NetLoc.Localizer.Str("Note!  This will not change any job settings.") _
                        , MsgBoxStyle.YesNo, NetLoc.Localizer.Str("Publishing Assistant")) = MsgBoxResult.Yes Then
                File.Delete(IO.Path.Combine(PathUtilities.WritableDataPath, "publishingassistant.ini"))
                AppSettings.ResetSettings()
                LocalizationToolStripMenuItem_Click(Nothing, Nothing)

            End If

            ' Make this window remember its position
            AppSettings.SetFormPosition(Me, False)
            ' The setting is saved on close as Boolean.ToString text, so only the exact text
            ' "True" turns icons on. A missing setting defaults to "True".
            ShowIconsToolStripMenuItem.Checked = AppSettings.GetSetting("Current", "ShowIcons", "True") = "True"

            ' Synchronize the first use of these calls so we can later do the rest in the background.
            ICUDllLocator.Initialize()
            If Not TestMode Then WritingSystemRepository.Initialize(Nothing)
            ' Initialize the lazy-load singleton instance of ScrTextCollection
            ScrTextCollection.Initialize(SettingsFolder)
            Trace.WriteLine(ScrTextCollection.ErrorMessagesFormatted)
            ' Tell ptxutils to ask Paratext for its settings
            DataSettings(Of IPtxUtilsSettings).Initialize(New Paratext.Base.SharedSettings.ConfigurationPersistedPtxUtilsSettings())
            'Initialize location of InDesign styles files and InDesign templates files
            SetupStylesAndTemplates()
            IDBugFixUtilities.FixTmpStyleProblem()
            SetupProxy()
            SetupUpdater()
            ' SetupUpdater, SetupErrorHandler and SetupUsageTracker do nothing while testing or
            ' debugging.
            SetupErrorHandler()
            ' A failure setting up help is ignored so that startup continues without help.
            ErrorUtils.IgnoreErrors("PA can run without help.", AddressOf SetupHelpSystem)

            CheckForUpdatesAsync()

            If Not TestMode Then FontCatalog.Init(PathUtilities.WritableDataPath)

            ' A failure to attach to an open document must not abort startup, so it is handled
            ' here and doc stays Nothing. The buttons are then set from the job specs file
            ' instead.
            Try
                If IDUtilities.IsIDAppRunning() _
                    AndAlso IDApp.Documents.Count > 0 Then
                    GetOrCreateActiveDoc(doc, book)
                End If
            Catch pae As PAException
                pae.ReportToUser()
                ' Clear this so we can try again when they shift focus to Publishing Assistant.
                IDApp = Nothing
            Catch ex As Exception
                ErrorUtils.LogException(ex)
                IDApp = Nothing
            End Try

            ' Right-to-left layout is used only for the exact language id "ar".
            UiIsRTL = NetLoc.Localizer.Default.LanguageId = "ar"
            FrmJobSpecifications.RightToLeft = RightToLeft
            ' This runs in every mode, because even when tracking is skipped it ends by localizing
            ' this form's controls.
            SetupUsageTracker()
            If doc IsNot Nothing Then
                ShowHideButtons(doc.Job)
            Else
                ShowHideButtons()
            End If
            ShowIcons(ShowIconsToolStripMenuItem.Checked)
            PAForms.PASplashScreen.CloseSplashScreen()
            DialogState.RestoreForm(Me, Bounds)
        Catch pae As PAException
            pae.ReportToUser()
            Application.Exit()
        Catch ex As Exception
            ErrorUtils.LogException(ex)
            MsgBox(NetLoc.Localizer.Str("Problem starting Publishing Assistant. Error: ") & ex.ToString)
            ' The log is appended to, so StartupLog.txt keeps every failed startup.
            System.IO.File.AppendAllText(Path.Combine(PathUtilities.WritableDataPath, "StartupLog.txt"),
                vbCrLf & "Date: " & Now.ToString() & vbCrLf & "Version: " & AppVersion &
                vbCrLf & "Exception:" & vbCrLf & ex.ToString & vbCrLf & vbCrLf)
            ErrorReporter.Default.ReportException(ex)
            Application.Exit()
        End Try

    End Sub

    Private Shared Sub StartLogging()
        ' Clearing removes the default listener too, so trace output goes only to the log file and
        ' the problem reporter added here.
        Trace.Listeners.Clear()
        ' The size argument is 1600 * 1024 = 1,638,400.
        Logger = New LogTraceListener(Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistant.log"), 1600 * 1024)
        Trace.Listeners.Add(Logger)
        Trace.Listeners.Add(New Paratext.Data.ProblemReporter.ReportProblemTraceListener)
        Trace.WriteLine("")
        Trace.WriteLine("")
        Trace.TraceInformation("Starting Publishing Assistant version {0}", AppVersion)
        Trace.WriteLine("   Windows Locale = " & LocaleUtilities.LocaleDisplayName())
        Trace.WriteLine("   WritableDataPath = " & PathUtilities.WritableDataPath)
        Trace.WriteLine("   App_Path = " & PathUtilities.AppPath)
        Trace.WriteLine("   Registration Info = " & PathUtilities.GetRegistrationPath())
        Trace.WriteLine("   Internet Settings = " & Path.Combine(ParatextInfo.AppDataFolder, "InternetSettings.xml"))
        Trace.WriteLine("   Paratext Settings Directory = " & SettingsFolder)

        PADeveloper.LogSupporterStatus()

        If WindowsUtilities.IsWindowsAdministrator() Then
            Trace.TraceInformation("##{0}", "# This user is running as an administrator.")
        End If
        If InternetAccess.Status <> InternetAccessStatus.Enabled Then
            Trace.TraceInformation("##{0}", "# Internet Access is " & InternetAccess.Status.ToString & ".")
        End If

    End Sub

    ''' <summary>
    ''' This never returns with an invalid registration. It either throws here, or
    ''' AttemptRegistrationFix throws QuietPACancel after copying a newer file.
    ''' </summary>
    Private Shared Sub CheckRegistration()
        If Not Users.RegistrationInfo.IsValid Then
            AttemptRegistrationFix()
            If WindowsUtilities.IsWindowsAdministrator() AndAlso
                Not File.Exists(PathUtilities.GetRegistrationPath()) AndAlso IDUtilities.IsIDAppRunning() Then
                Throw New InvalidPADataException("This isn't supposed to happen.", NetLoc.Localizer.Str("This isn't supposed to happen."))
            Else
                Throw New InvalidPADataException("In order to use Publishing Assistant (1) Paratext 8.0 or 9.X must be installed and (2) your Paratext registration must include permission to use Publishing Assistant.",
                           NetLoc.Localizer.Str("In order to use Publishing Assistant (1) Paratext 8.0 or 9.X must be installed and (2) your Paratext registration must include permission to use Publishing Assistant."))
            End If
        End If

        If Not TestMode Then
            ' The agent string is set before RegistryServer.Initialize so server requests carry
            ' "PA/" plus the product version.
            RESTClient.OverrideApplicationAgent = "PA/" & Application.ProductVersion
            RegistryServer.Initialize()
            If Not RegistryServer.Default.ValidateRegistration Then
                AttemptRegistrationFix()
                Throw New InvalidPADataException("Your Paratext registration is invalid. You should download it again. Then update Paratext 8.0 or 9.x with this new registration code.",
                            NetLoc.Localizer.Str("Your Paratext registration is invalid. You should download it again. Then update Paratext 8.0 or 9.x with this new registration code."))
            End If
        End If

        ' Log user name to help support.
        Trace.WriteLine("   User Name = " & Users.RegistrationInfo.UserName)
    End Sub

    ''' <summary>
    ''' Attempt to fix the problem by looking for other Paratext settings directories (e.g. Paratext90)
    ''' with more recent RegistrationInfo.xml files and copy them over.
    ''' </summary>
    Private Shared Sub AttemptRegistrationFix()
        ' Candidates are scanned in this order, and the newest write time wins. Because the
        ' comparison is strict, a tie keeps the directory found earlier.
        Dim expectedParatextSettingsDirs As New List(Of String) From {"Paratext80", "Paratext90", "Paratext91", "Paratext92", "Paratext93", "Paratext94", "Paratext95"}
        Dim localAppDataDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Nothing for a DateTime is DateTime.MinValue, so any existing file's write time beats it,
        ' and the "= Nothing" test below means no candidate was found.
        Dim latestTime As DateTime = Nothing
        Dim latestDir As String = ""
        Dim latestFile As String = ""
        Dim registrationFile = PathUtilities.GetRegistrationPath()
        ' See if there might be a better file
        For Each settingsDir In expectedParatextSettingsDirs
            Dim testFile As String = Path.Combine(localAppDataDir, settingsDir, "RegistrationInfo.xml")
            If File.Exists(testFile) Then
                ' only consider newer registration info that is not the same
                If Not File.Exists(registrationFile) OrElse (Not File.ReadAllText(registrationFile) = File.ReadAllText(testFile)) Then
                    ' if the file exists and is newer than our latest find...
                    If File.GetLastWriteTime(testFile) > latestTime Then
                        ' save this new latest one for possibly copying
                        latestTime = File.GetLastWriteTime(testFile)
                        latestDir = settingsDir
                        latestFile = testFile
                    End If
                End If
            End If
        Next
        ' Don't try to fix the problem if there is no newer file to try and copy from.
        If latestTime = Nothing Then Return
        ' With no current registration file the copy happens without asking. Only an existing file
        ' needs the user's consent.
        Dim fix As Boolean = True
        If File.Exists(registrationFile) Then
            ' The version text comes from the last two characters of the directory name, e.g.
            ' "Paratext93" gives "Paratext 9.3".
            Dim paratextVersionFix As String = "Paratext " & latestDir.Substring(latestDir.Length - 2, 1) & "." &
                                               latestDir.Substring(latestDir.Length - 1, 1)
            Trace.TraceInformation("~~~ {0}",
                   String.Format("There appears to be a problem with your {0} registration information. Would you like to replace it with your {1} registration information?",
                                 "Paratext 9.0", paratextVersionFix))

            Dim result = MessageBox.Show(String.Format(
                NetLoc.Localizer.Str("There appears to be a problem with your {0} registration information. Would you like to replace it with your {1} registration information?"),
                "Paratext 9.0", paratextVersionFix), NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo,
                                         MessageBoxIcon.Question)
            fix = (DialogResult.Yes = result)
        End If
        If fix Then
            ' Also copy the internet access preferences from the other Paratext Settings Directory.
            Dim latestInternetSettingsFile As String = Path.Combine(localAppDataDir, latestDir, "InternetSettings.xml")
            If File.Exists(latestInternetSettingsFile) Then
                Dim paratext90InternetSettingsFile = Path.Combine(localAppDataDir, "Paratext90", "InternetSettings.xml")
                ' The Paratext90 internet settings are replaced only when that file exists, is not
                ' enabled and the source is enabled. A missing Paratext90 file is not created.
                If File.Exists(paratext90InternetSettingsFile) AndAlso
                     Not File.ReadAllText(paratext90InternetSettingsFile).Contains("<PermittedInternetUse>Enabled</PermittedInternetUse>") AndAlso
                     File.ReadAllText(latestInternetSettingsFile).Contains("<PermittedInternetUse>Enabled</PermittedInternetUse>") Then
                    File.Copy(latestInternetSettingsFile, paratext90InternetSettingsFile, True)
                End If
            End If
            ' The current registration is overwritten and then QuietPACancel is always thrown, so
            ' a successful fix ends this startup and the user has to restart.
            File.Copy(latestFile, registrationFile, True)
            ' Reg file can't be recognized until we restart.
            Throw New QuietPACancel("You need to restart Publishing Assistant for the new registration to take effect.",
                                    NetLoc.Localizer.Str("You need to restart Publishing Assistant for the new registration to take effect."))
        End If

    End Sub

    Private Shared Sub OnApplicationExit(ByVal sender As Object, ByVal e As EventArgs)
        If Not TestMode Then Trace.TraceInformation("##{0}", "# Publishing Assistant unexpectedly shutting down")
        Trace.Flush()
        ' Logger is closed here, so trace output after this point does not reach the log file.
        Logger.Close()
    End Sub


    Public Sub ShowHideButtons(Optional ByVal job As Job = Nothing)
        Dim StudyBible As Boolean = False
        ' Before sync, the active book's job specs file is read as raw text, and only the literal
        ' "ppStudyBible=Yes" counts. With no InDesign connection, no books or no file, the study
        ' tools are hidden.
        If job Is Nothing Then
            ' Do stuff before document is synchronized:
            If Not IsNothing(IDApp) Then
                If IDApp.Books.Count > 0 Then
                    Dim jobSpecsFile = PathUtilities.GetJobSpecsFile(PAGlobal.IDApp.ActiveBook.FilePath, False)
                    If File.Exists(jobSpecsFile) Then
                        Dim readText = File.ReadAllText(jobSpecsFile)
                        StudyBible = readText.Contains("ppStudyBible=Yes")
                    End If
                End If
            End If
        Else
            ' Do stuff after document is synchronized
            StudyBible = Not IsNothing(job.JobSpecs) AndAlso job.JobSpecs.GetValue("ppStudyBible") = "Yes"
        End If

        If StudyBible Then
            ToolStripButtonSBSplitNotesFrame.Visible = True
            ToolStripButtonSBMoveNote.Visible = True
            ToolStripButtonSBMoveNote.Enabled = True
            ToolStripButtonAddPage.Padding = New Padding(0)
            ToolStripButtonAddAllPages.Enabled = True
            ToolStripButtonAddAllPages.Visible = True
        Else
            ToolStripButtonAddAllPages.Enabled = False
            ToolStripButtonAddAllPages.Visible = False
            ' The left padding of Add Page is 40 when the study buttons are hidden and 0 when they
            ' are shown.
            ToolStripButtonAddPage.Padding = New Padding(40, 0, 0, 0)
            ToolStripButtonSBSplitNotesFrame.Visible = False
            ToolStripButtonSBMoveNote.Visible = False
        End If
        ResizeMe()
    End Sub

    Private Sub SetupUsageTracker()
        If Not DebugUtilities.TestingOrDebugging() Then
            ' To check for tracking issues, log the expected values
            Dim userHash As String = StringUtils.FindHashBase64(
                Paratext.Data.Users.RegistrationInfo.UserName & Math.PI.ToString("F6"))
            ' Math.PI.ToString("F6") formats with the current culture, e.g. "3.141593" or
            ' "3,141593", so the hash of the user name plus that text depends on the locale. A
            ' match only raises a first-time trace failure.
            If userHash = "tJ5u5aHQTqoWDoPM9kQVFw==" OrElse
                    userHash = "GKdzOnLVaV4pYG5qHHoJjg==" Then
                If ErrorUtils.IsFirstTime() Then Trace.Fail("Capture this user name.")
            End If
            Paratext.Base.UsageTracker.Default = New Paratext.Base.UsageTracker(
                "PublishingAssistant " & AppVersion, NetLoc.Localizer.Default, HelpSystem.HelpManager.Default,
                Path.Combine(PathUtilities.WritableDataPath, "UsageData.xml"), True)
            UsageTracker.TrackUsage("Language", NetLoc.Localizer.Default.LanguageId, "Start")
            ' ReleaseStage and PAVersion are fixed strings here. They are not read from the
            ' release stage file or from AppVersion.
            UsageTracker.TrackUsage("ReleaseStage", "Beta", "Start")
            UsageTracker.TrackUsage("OSVersion", Environment.OSVersion.VersionString, "Start")
            UsageTracker.TrackUsage("FrameworkVersion", Environment.Version.ToString, "Start")
            UsageTracker.TrackUsage("PAVersionRaw", AppVersion, "Start")
            UsageTracker.TrackUsage("PAVersion", "6.1", "Start")
            ' Upload usage data to the server.
            TimerUploadUsageData.Enabled = True
            ' The timer handles later uploads, and this call starts one immediately.
            UploadUsageData() ' and go ahead and start one right now.
        End If
        NetLoc.ParatextLocalizer.Ctrl(Me)
    End Sub

    Private Shared Sub UploadUsageData()
        ' A new Thread is foreground by default, so an upload still running keeps the process
        ' alive after the form closes.
        Dim T = New System.Threading.Thread(AddressOf UsageTracker.Default.UploadUsageData)
        T.Start()
    End Sub


    Private Shared Sub SetupErrorHandler()
        If Not DebugUtilities.TestingOrDebugging() Then
            ' Initialize the global ("top level") exception reporter.
            ErrorReporter.Default = New Paratext.Base.ParatextErrorReporter(AddressOf ExceptionReporter.MyExceptionReporter)
            ErrorReporter.Default.InitializeExceptionHandlers()

            ' Hook events on messages from the ErrorReporter
            AddHandler DirectCast(ErrorReporter.Default, Paratext.Base.ParatextErrorReporter).ApplicationThreadExceptionThrown, AddressOf ExceptionReporter.MyThreadExceptionHandler
            AddHandler ErrorReporter.Default.ApplicationUnknownExceptionThrown, AddressOf ExceptionReporter.MyUnknownExceptionHandler
        End If
    End Sub

    Private Shared Sub SetupHelpSystem()
        ' Make sure the writable Data Path exists before trying to copy an available latest version of HelpData.xml into that Writable
        If Not Directory.Exists(PathUtilities.WritableDataPath) Then PathUtilities.CreateFolder(PathUtilities.WritableDataPath)
        HelpSystem.HelpManager.Default = New HelpSystem.HelpManager("PublishingAssistant61", Path.Combine(PathUtilities.WritableDataPath, "HelpData.xml"),
                    InternetAccess.Status <> InternetAccessStatus.Enabled)
        HelpSystem.HelpManager.Default.User = SystemInformation.UserName
        HelpSystem.HelpManager.Default.Language = NetLoc.Localizer.Default.LanguageId
        HelpSystem.HelpManager.Default.GuidesEnabled = True
        ' The installed HelpData.xml replaces the user's copy when that copy is missing or older
        ' by write time.
        If Not File.Exists(Path.Combine(PathUtilities.WritableDataPath, "HelpData.xml")) _
        OrElse File.GetLastWriteTime(Path.Combine(PathUtilities.AppPath, "HelpData.xml")) > File.GetLastWriteTime(Path.Combine(PathUtilities.WritableDataPath, "HelpData.xml")) Then
            HelpSystem.HelpManager.Default.UpdateHelpFile(Path.Combine(PathUtilities.AppPath, "HelpData.xml"))

        End If
    End Sub

    Private Shared Sub SetupUpdater()
        If Not DebugUtilities.TestingOrDebugging() Then
            '' Setup BITS updater with PA update server
            If InternetAccess.Status <> InternetAccessStatus.Enabled Then Exit Sub
            Dim releaseStage = ""
            If File.Exists(PathUtilities.ReleaseStagePath()) Then
                releaseStage = File.ReadAllText(PathUtilities.ReleaseStagePath()).Trim
            End If
            ' An empty release stage gives the file name "UpdateInfo6.1.xml". A stage of "Beta"
            ' gives "UpdateInfoBeta6.1.xml".
            Dim updateUrl = String.Format("http://update.example/PublishingAssistant/UpdateInfo{0}6.1.xml", releaseStage)
            Dim downloadPath = Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistantUpdate")
            UpdateInfo.Setup("Publishing Assistant", updateUrl, downloadPath,
                             {New UpdateInfo.Product("PublishingAssistant6.1", AppVersion)})
            BITSUpdater.Setup("Publishing Assistant", "PublishingAssistantUpdate", downloadPath,
                              My.Settings.ProxyHost, My.Settings.ProxyPort, My.Settings.ProxyUsername, My.Settings.ProxyPassword)
            ' Do following update if we just downloaded an update - otherwise the updates happen at startup time.
            If BITSUpdater.HasDownloadedUpdates Then BITSUpdater.ApplyDownloadedUpdates()
        End If
    End Sub

    ''' <summary>
    ''' Setup the interface localization. This is done once when the program first starts up.
    ''' </summary>
    ''' <remarks>This must be called before creating any forms or PABook jobs, and after loading the Application
    ''' Settings</remarks>
    Private Sub SetupLocalizer()
        Dim LocData As String = Path.Combine(PathUtilities.WritableDataPath, "LocData") ' User PA settings accessible here.
        Dim LocDataSourceFolder As String = Path.Combine(PathUtilities.AppPath, "LocData") ' Main PA program files reside here (Read Only).
        If PADeveloper.IsDeveloper Then
            LocDataSourceFolder = PathUtilities.DevelopmentSourceFolder(PathUtilities.AppPath, "LocData", LocData)
        End If
        ' This makes sure that the default Language files are always updated when WritableDataPath is deleted or when
        ' copying old user settings when upgrading to a new version.
        ' Check for 1) LocDataSourceFolder exists; 2) WritableDataPath/LocData exists; and copy from LocDataSourceFolder files
        ' to WritableDataPath/LocData files when WritableDataPath files don't exist or are older (for developers)
        If Not Directory.Exists(LocData) Then Directory.CreateDirectory(LocData)
        ' Only top-level files are copied, and subfolders are ignored.
        For Each fileName In Directory.GetFiles(LocDataSourceFolder)
            Dim destFileName = Path.Combine(LocData, Path.GetFileName(fileName))
            ' A file is copied only when the destination is missing or older. An existing
            ' destination is first saved as ".bak", and any previous ".bak" is overwritten, so
            ' only one prior copy is kept.
            If Not File.Exists(destFileName) OrElse File.GetLastWriteTime(fileName) > File.GetLastWriteTime(destFileName) Then
                If File.Exists(destFileName) Then
                    File.Copy(destFileName, destFileName & ".bak", True)
                End If
                File.Copy(fileName, destFileName, True)
            End If
        Next
        ' Developers load localization directly from the source folder, not from the copies just
        ' made.
        If PADeveloper.IsDeveloper Then LocData = LocDataSourceFolder

        m_Localizer = New NetLoc.ParatextLocalizer(LocData, AppSettings.InterfaceLanguageId, True)
        ' MissingLocalization in NetLoc relies on a custom delegate function be assigned to this delegate
        m_Localizer.recordMissingLocalization = AddressOf PAUtilities.RecordMissingLocalizations
        '' NetLoc recommends that a custom ParatextLocalizer be set as the default Localizer.
        NetLoc.Localizer.Default = m_Localizer
    End Sub

    ''' <summary>
    ''' All styles and templates will be stored in the Paratext settings folder, under the _PA_StylesAndTemplates directory.
    ''' If the "_PA_StylesAndTemplates" folder does not exist, create it.
    ''' If styles and templates exist in the previous settings folder and not yet in "_PA_StylesAndTemplates", copy them there.
    ''' </summary>
    Private Shared Sub SetupStylesAndTemplates()
        ' Setup where InDesign styles and templates files will be stored: where the program's stylesheets and template
        ' lists are read from (PathUtilities: _PA_StylesAndTemplates\PublishingAssistant70), so a template made is found.
        StylesAndTemplatesFolder = PathUtilities.StylesAndTemplatesDirectory
        If Not Directory.Exists(StylesAndTemplatesFolder) Then PathUtilities.CreateFolder(StylesAndTemplatesFolder)
        ' Enable active Paratext projects to access InDesign styles files and templates files from compatible previous version of Paratext.
        Dim oldStylesAndTemplatesFolder = RegistryWOW6432.GetP7SettingsFolder()
        ' A blank or missing old settings folder leaves the new folder as it is.
        If String.IsNullOrWhiteSpace(oldStylesAndTemplatesFolder) Then Exit Sub
        If Not Directory.Exists(oldStylesAndTemplatesFolder) Then Exit Sub
        ' Migration from the old folder happens only while the new folder has no "*.isty*" files,
        ' so later runs never copy over existing styles.
        If FileUtils.FilesExistInFolder(oldStylesAndTemplatesFolder, "*.isty*") AndAlso
           Not FileUtils.FilesExistInFolder(StylesAndTemplatesFolder, "*.isty*") Then
            FileUtils.CopyFiles(oldStylesAndTemplatesFolder, StylesAndTemplatesFolder, "*.isty*")
            FileUtils.CopyFiles(oldStylesAndTemplatesFolder, StylesAndTemplatesFolder, "*.tb")
            FileUtils.CopyFiles(oldStylesAndTemplatesFolder, StylesAndTemplatesFolder, "*.isty.jpg")
        End If
    End Sub

    Private Sub frmPublishingAssistant_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Exiting is set first, before settings are saved and CloseProgram runs.
        Exiting = True
        ' Position and icon settings are saved before CloseProgram.
        AppSettings.SaveFormPosition(Me)
        AppSettings.SaveSetting("Current", "ShowIcons", ShowIconsToolStripMenuItem.Checked.ToString)
        CloseProgram()
    End Sub

    Private Sub frmPublishingAssistant_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        DebugUtilities.CatchClickExceptions(
            Sub()
                ' Since Special Character Selection has been removed from AutoCorrect options, remove here also SC
                If 31 < e.KeyValue AndAlso Char.ConvertFromUtf32(e.KeyValue) = "^" Then Exit Sub
                If Control.ModifierKeys = DoubleKeyPress.Ctrl Then ProcessKeyPress(CoupletResult.ControlOnly,
                                                                                   e.KeyValue)
                If e.Shift AndAlso Not e.Alt AndAlso
                    Not ParaMarkInSubForm Then ProcessKeyPress(CoupletResult.ShiftOnly, e.KeyValue)

            End Sub)
    End Sub

    Private Sub ToolStripButtonParaShrink_Click(sender As Object, e As EventArgs) Handles _
        ToolStripButtonParaShrink.Click
        PageToolsExecute(AddressOf ClickParaShrink)
    End Sub

    Private Sub frmPublishingAssistant_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeMe()
    End Sub


#End Region


End Class
End Namespace
