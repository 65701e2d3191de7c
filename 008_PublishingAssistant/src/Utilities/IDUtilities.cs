using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Base;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using Paratext.Data.Users;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using PublishingAssistant.PAForms;
using Application = InDesign.Application;
using Book = InDesign.Book;
using Condition = InDesign.Condition;

namespace PublishingAssistant.Utilities
{
	// InDesign's Documents collection, not the namespace PublishingAssistant.Documents
	using Documents = InDesign.Documents;
    public static partial class IDUtilities
    {
        static bool typeLibraryFixAlreadyTried;

        public const string ID_DOCUMENT_FILE_EXTENSION = ".indd";
        public const string ID_BOOK_FILE_EXTENSION = ".indb";

        public const string HIDDEN_CAPTION_OBJECT_STYLE = "ImageHiddenCaption";
        public const string EMPTY_CAPTION_OBJECT_STYLE = "ImageEmptyCaption";
        private const string HIDDEN_CAPTION_PARAGRAPH_STYLE = "imageHiddenCaption";
        private const string EMPTY_CAPTION_PARAGRAPH_STYLE = "imageEmptyCaption";

        public enum ParaModificationTypes { PmtShrink = 1, PmtExpand = 2 }

        public const string ID_PAGE_NUMBER = "\u0018";
        public const string PA_EDITING_USERNAME = "PA_BOT";

        private static int tooManyChanges;
        private static int maxIgnoredChanges;
        private static string mostChangedStoryContents;

        /// <summary>Try to connect to InDesign.</summary>
        public static bool IsIDAppRunning()
        {
            IDApplicationVersion unused;
            return IsIDAppRunning(out unused);
        }

        /// <summary>Try to connect to InDesign.</summary>
        private static bool IsIDAppRunning(out IDApplicationVersion idVersion)
        {
            if (ValidateCachedIDApp(out idVersion)) return true;

            var process = LookForRunningIDProcess();
            if (process == null) return false;

            IDApplicationVersion desiredIDVersion;
            try
            {
                desiredIDVersion = new IDApplicationVersion(process.MainModule.FileVersionInfo.ProductVersion, "");
            }
            catch (Win32Exception e)
            {
                if (e.ErrorCode == unchecked((int)0x80004005))
                {
                    // This happens when we try to access a 64-bit process from a 32-bit process or vice versa.
                    if (Platform.OSArchitecture == 64 & Platform.ApplicationArchitecture == 32)
                    {
                        // give ID time to start, then double check user didn't leave
                        Thread.Sleep(10);
                        if (!process.HasExited)
                        {
                            throw new InvalidPADataException("The 32-bit version of Publishing Assistant does not work with a 64-bit version of InDesign.",
                                Localizer.Str("The 32-bit version of Publishing Assistant does not work with a 64-bit version of InDesign."));
                        }
                    }
                    PAGlobal.IDApp = null;
                    return false;
                }
                throw;
            }

            Application idApp;
            try
            {
                idApp = CreateIDApplicationCOMObject(desiredIDVersion.COMName);
            }
            catch (InvalidCastException e)
            {
                e.LogException();
                PAGlobal.IDApp = null;
                return false;
            }
            catch (COMException e)
            {
                if (Platform.ApplicationArchitecture == 64 && e.ErrorCode == unchecked((int)0x80080005))
                {
                    // "Server execution failed"
                    throw new InvalidPADataException("The 64-bit version of Publishing Assistant does not work with a 32-bit version of InDesign.",
                        Localizer.Str("The 64-bit version of Publishing Assistant does not work with a 32-bit version of InDesign."));
                }
                throw;
            }

            desiredIDVersion = new IDApplicationVersion(idApp);
            CreateIdAppObject(desiredIDVersion); // This will get the docs and books
            idVersion = PAGlobal.IDVersion;
            return true;
        }

        ///<summary> Start or error </summary>
        public static void WarnIfIDAppNotRunning()
        {
            if (IsIDAppRunning()) return;

            const string kmessage =
                "It appears that InDesign is not running. You should not close InDesign when Publishing Assistant is running. If InDesign crashed or froze, it is not your fault. You can open InDesign and try this operation again.";
            var localizedMessage = Localizer.Str(kmessage);
            throw new InvalidPADataException(kmessage, localizedMessage);
        }

        ///<summary> Don't use this unless you have a good reason </summary>
        private static Process LookForRunningIDProcess()
        {
            List<Process> idProcesses = LookForRunningIDProcesses();

            Process idProcess = null;
            int shortestWindowChain = int.MaxValue;

            // if there are multiple InDesign processes running take the one with the shortest window chain
            if (idProcesses.Count > 1)
            {
                foreach (Process curProcess in idProcesses)
                {
                    // if there is no main window it's not the right process
                    if (StillRunning(curProcess))
                    {
                        IntPtr curHandle = curProcess.MainWindowHandle;
                        int windowChainLength = 0;
                        // loop through and count the length of the window chain
                        do
                        {
                            windowChainLength++;
                            curHandle = WindowUtilities.GetWindow(curHandle, 3); // GW_HWNDPREV
                        } while (curHandle != IntPtr.Zero);

                        if (windowChainLength < shortestWindowChain)
                        {
                            idProcess = curProcess;
                            shortestWindowChain = windowChainLength;
                        }
                    }
                }
            }

            if (idProcess == null)
            {
                if (idProcesses.Count > 0 && StillRunning(idProcesses[0]))
                {
                    idProcess = idProcesses[0];
                }
                else
                {
                    // application doesn't exist so set to null so that another one will be created
                    PAGlobal.IDApp = null;
                }
            }

            return idProcess;
        }

        public static List<Process> LookForRunningIDProcesses()
        {
            List<Process> idProcesses = Process.GetProcessesByName("indesign").ToList();
            idProcesses.AddRange(Process.GetProcessesByName("indesign (prerelease)"));
            idProcesses.AddRange(Process.GetProcessesByName("indesign (beta)"));
            return idProcesses;
        }

        ///<summary> Don't use this unless you have a good reason </summary>
        private static Process LookForHidingIDProcess()
        {
            foreach (Process curProcess in LookForRunningIDProcesses())
            {
                if (StillHiding(curProcess))
                    return curProcess;
            }

            return null;
        }

        private static bool StillRunning(Process process)
        {
            try
            {
                return process.MainWindowHandle != IntPtr.Zero && !process.HasExited;
            }
            catch (Win32Exception e)
            {
                e.LogException();
                return false;
            }
        }

        private static bool StillHiding(Process process)
        {
            try
            {
                return process.MainWindowHandle == IntPtr.Zero || process.HasExited;
            }
            catch (Win32Exception e)
            {
                e.LogException();
                return false;
            }
        }

        /// <summary> Check to see if the cached InDesign process still exists
        /// and is the correct version.
        /// </summary>
        private static bool ValidateCachedIDApp(out IDApplicationVersion idVersion)
        {
            if (PAGlobal.IDApp != null)
            {
                IDApplicationVersion currentIDVersion = CurrentRunningVersion_ErrorMasked();

                if (currentIDVersion == null)
                {
                    // The InDesign application was closed, so the IDApp reference is invalid
                    PAGlobal.IDApp = null;
                }
                else if (currentIDVersion.Equals(PAGlobal.IDVersion))
                {
                    idVersion = PAGlobal.IDVersion;
                    return true;
                }
                else
                {
                    // The user may have opened InDesign with a different version, so the reference should be closed.
                    PAGlobal.IDApp = null;
                }
            }

            idVersion = null;
            return false;
        }

        /// <summary> Returns the version of InDesign currently running; or null if InDesign is no
        /// longer running.
        /// </summary>
        [DebuggerNonUserCode]
        private static IDApplicationVersion CurrentRunningVersion_ErrorMasked()
        {
            try
            {
                return new IDApplicationVersion(PAGlobal.IDApp.Version, PAGlobal.IDApp.FeatureSet);
            }
            catch (COMException e)
            {
                if (e.ObjectDisconnectedOrNoRPCServer())
                {
                    return null; // InDesign was closed.
                }
                if (e.ErrorCode == unchecked((int) 0x80004002))
                {
                    // "No such interface supported"
                    return null;
                }
                if (e.ErrorCode == 0x00000002)
                {
                    // InDesign is in a modal state and doesn't respond right away.
                    return null;
                }

                throw;
            }
            catch (TargetException)
            {
                return null;
            }
        }

        /// <summary>Open InDesign.</summary>
        public static void CreateIdAppObject()
        {
            // if InDesign is already running we're done here
            if (IsIDAppRunning()) return;
            const string kmessage = "InDesign should be running. Start it and try again.";
            var localizedMessage = Localizer.Str(kmessage);
            throw new InvalidPADataException(kmessage, localizedMessage);
        }

        public static bool CreateIdAppObject(IDApplicationVersion requestedIDVersion)
        {
            if (PAGlobal.IDApp != null)
            {
                try
                {
                    PAGlobal.IDVersion = new IDApplicationVersion(PAGlobal.IDApp);
                    if (requestedIDVersion.Equals(PAGlobal.IDVersion))
                    {
                        return true;
                    }

                    if (PAGlobal.AppSettings.AttemptOpenCorrectIDVersion && !IDRegionRegistry.UserRefused)
                    {
                        ShutdownInDesign(idSaveOptions.idAsk);
                    }
                    else
                    {
                        PAGlobal.IDApp = null;
                    }
                }
                catch (COMException e)
                {
                    if (e.ObjectDisconnectedOrNoRPCServer())
                    {
                        PAGlobal.IDApp = null; // InDesign was closed.
                    }
                    else
                    {
                        throw;
                    }
                }
            }

            if (!CreateIdAppObject_ErrorMasked(requestedIDVersion)) return false;

            PAGlobal.IDVersion = new IDApplicationVersion(PAGlobal.IDApp);
            UsageTracker.TrackUsage("IDVersionRaw", PAGlobal.IDVersion.FullReleaseNumber, "OpenID");
            UsageTracker.TrackUsage("IDVersion", PAGlobal.IDVersion.ReleaseName + PAGlobal.IDVersion.RegionKey, "OpenID");

            if (!UI.TestMode)
            {
                try
                {
                    FontCatalog.Start(PAGlobal.IDApp);
                }
                catch (COMException e)
                {
                    if (!e.ObjectDisconnectedOrNoRPCServer())
                        ErrorReporter.Default.ReportException(e);
                }
                catch (Exception e)
                {
                    ErrorReporter.Default.ReportException(e);
                }
            }

            PAGlobal.PAEventFilter?.DisableInDesignEventHandler();
            PAGlobal.PAEventFilter = new EventFilter();
            PAGlobal.PAEventFilter.InitializeInDesignEventHandler();

            ResizeID();

            PAGlobal.IDApp.ScriptPreferences.Version = PAGlobal.IDVersion.ReleaseNumber;
            PAGlobal.IDApp.PublishTerminology(PAGlobal.IDVersion.TerminologyNumber);

            // Verify authorization
            var paRegInfo = RegistrationInfo.IsValid;
            if (!paRegInfo)
            {
                if (WindowsUtilities.IsWindowsAdministrator())
                {
                    ShutdownInDesign(idSaveOptions.idAsk); // so that TypLib will be written for non-special user
                    throw new QuietPACancel(
                        "The InDesign type library has been created. From now on you should not run InDesign or Publishing Assistant as administrator.",
                        Localizer.Str("The InDesign type library has been created. From now on you should not run InDesign or Publishing Assistant as administrator."));
                }

                throw new QuietPACancel(
                    "There was an unexpected problem with your Paratext registration. Try again.",
                    Localizer.Str("There was an unexpected problem with your Paratext registration. Try again."));
            }
            PAGlobal.IDApp.UserName = RegistrationInfo.UserName;
            return true;
        }

        private static bool CreateIdAppObject_ErrorMasked(IDApplicationVersion requestedIDVersion)
        {
            var maxTries = UI.TestMode ? 3 : 1;
            while (true)
            {
                try
                {
                    if (PAGlobal.IDApp == null)
                    {
                        if (PAGlobal.AppSettings.AttemptOpenCorrectIDVersion && !IDRegionRegistry.UserRefused)
                        {
                            SetRegIdFeatureSet(requestedIDVersion);
                        }
                        CreateIDApplicationCOMObject_ErrorMasked(requestedIDVersion.COMName);
                        if (PAGlobal.IDApp == null)
                        {
                            string mainInstruction = $"There was a problem starting and/or connecting to InDesign {requestedIDVersion.ReleaseName}. Is InDesign {requestedIDVersion.ReleaseName} {requestedIDVersion.RegionName} the correct version?";
                            string localizedMainInstruction = string.Format(Localizer.Str("There was a problem starting and/or connecting to InDesign {0}. Is InDesign {0} {1} the correct version?"), requestedIDVersion.ReleaseName, requestedIDVersion.RegionName);

                            if (UI.TestableMessageBox(mainInstruction,
                                    localizedMainInstruction,
                                    Localizer.Str("Publishing Assistant"),
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                            {
                                throw new QuietPACancel("Wrong version of InDesign", null);
                            }

                            if (!TryToFixIdProblem(requestedIDVersion))
                            {
                                UI.TestableMessageBox("Failed to initialize InDesign.",
                                    Localizer.Str("Failed to initialize InDesign."),
                                    Localizer.Str("Publishing Assistant"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }

                            PAGlobal.IDApp = null;
                            return false;
                        }
                    }

                    if (!Debugger.IsAttached)
                    {
                        PAGlobal.IDApp = TransparentProxy.CreateProxy<Application>(PAGlobal.IDApp);
                    }
                    else
                    {
                        if (UI.TestMode)
                        {
                            // tests can be run using Debug or Release
                            if (!File.Exists(@"M:\Temp\Transparent.txt"))
                            {
                                PAGlobal.IDApp = TransparentProxy.CreateProxy<Application>(PAGlobal.IDApp);
                            }
                        }
                        else if (PADeveloper.IsBev || PADeveloper.IsRobert)
                        {
                            if (!File.Exists(@"M:\Temp\Transparent.txt"))
                            {
                                PAGlobal.IDApp = TransparentProxy.CreateProxy<Application>(PAGlobal.IDApp);
                            }
                        }
                    }
                    return true;
                }
                catch (COMException e)
                {
                    e.LogException();
                    PAGlobal.IDApp = null;

                    if (--maxTries <= 0 || !e.ObjectDisconnectedOrNoRPCServer())
                    {
                        if (UI.TestMode) throw;
                        return false;
                    }
                }
            }
        }

        private static void ResizeID()
        {
            if (!PAGlobal.MinimizeID && !PAGlobal.MaximizeID) return;

            var cmd = PAGlobal.MaximizeID ? WindowUtilities.SW_MAXIMIZE : WindowUtilities.SW_MINIMIZE;

            Process iProcess = Process.GetProcessesByName("InDesign").FirstOrDefault();

            if (iProcess != null)
            {
                if (PAGlobal.MaximizeID) WindowUtilities.SetFocusToId();
                WindowUtilities.ShowWindow(iProcess.MainWindowHandle, cmd);
            }
        }

        public static List<IDApplicationVersion> GetAllInstalledIDVersions()
        {
            var installedVersions = new List<IDApplicationVersion>();
            foreach (IDReleases idRelease in Enum.GetValues(typeof(IDReleases)).Cast<IDReleases>())
            {
                foreach (IDRegions idRegion in Enum.GetValues(typeof(IDRegions)).Cast<IDRegions>())
                {
                    if (idRelease <= IDReleases.Common || idRegion == IDRegions.None) continue; // None, Default and Common name no installed release (no COM name)
                    var idVersion = new IDApplicationVersion(idRelease, idRegion);
                    if (TypeFromProgId(idVersion.COMName) != null)
                        installedVersions.Add(idVersion);
                }

            }
            return installedVersions;
        }

        [DebuggerNonUserCode]
        private static Application CreateIDApplicationCOMObject(string inDesignApplicationName)
        {
            for (var count = 0; true; count++)
            {
                try
                {
                    var type = Microsoft.VisualBasic.Interaction.CreateObject(inDesignApplicationName);

                    if (type == null) // don't even bother if InDesign isnt installed
                    {
                        var kmessage = $"It appears that this version of InDesign is not installed. Or else the registry entry for \"{inDesignApplicationName}\" is corrupted. Try installing InDesign again.";
                        string localizedMessage = string.Format(Localizer.Str("It appears that this version of InDesign is not installed. Or else the registry entry for \"{0}\" is corrupted. Try installing InDesign again."), inDesignApplicationName);
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }

                    return (Application)type;
                }
                catch (COMException e)
                {
                    // 0x80080005 - server execution failed; 0x800702E4 - the requested operation requires elevation
                    if (e.ErrorCode == unchecked((int)0x80080005) || e.ErrorCode == unchecked((int)0x800702E4))
                    {
                        if (count >= 3)
                        {
                            throw new InvalidPADataException("Publishing Assistant was not able to connect to InDesign. Try closing all open copies of InDesign and make sure it is not set to \"Run as Administrator\".",
                                Localizer.Str("Publishing Assistant was not able to connect to InDesign. Try closing all open copies of InDesign and make sure it is not set to \"Run as Administrator\"."));
                        }
                        continue;
                    }
                    throw;
                }
            }
        }

        private static void SetRegIdFeatureSet(IDApplicationVersion idVersion)
        {
            if (idVersion.IDRegion == IDRegions.CJK)
            {
                InstallCJKInDesignFilesIfNecessary(idVersion);
            }
            IDRegionRegistry.SetIdFeatureSet(idVersion);
        }

        private static void InstallCJKInDesignFilesIfNecessary(IDApplicationVersion idVersion)
        {
            string pathname;
            string zipFile = "";

            #region Set pathname and zipFile for the version of InDesign that's running

            if (Platform.ApplicationArchitecture == 64)
            {
                pathname = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), @"Adobe\");

                switch (idVersion.IDRelease)
                {
                    case IDReleases.CC2015:
                        pathname += @"Adobe InDesign CC 2015\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "11.0":
                            case "11.1":
                            case "11.2":
                                zipFile = "CC 2015 64-bit CJK.zip";
                                break;
                            case "11.3":
                                zipFile = "CC 2015.3 64-bit CJK.zip";
                                break;
                            case "11.4":
                                zipFile = "CC 2015.4 64-bit CJK.zip";
                                break;
                        }
                        break;
                    case IDReleases.CC2014:
                        pathname += @"Adobe InDesign CC 2014\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "10.0":
                                zipFile = "CC 2014 64-bit CJK.zip";
                                break;
                            case "10.1":
                                zipFile = "CC 2014.1 64-bit CJK.zip";
                                break;
                        }
                        break;
                    case IDReleases.CCv9:
                        pathname += @"Adobe InDesign CC (64 bit)\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "9.0":
                            case "9.1":
                            case "9.2":
                                zipFile = "CC (v9) 64-bit CJK.zip";
                                break;
                            case "9.3":
                                zipFile = "CC (v9).3 64-bit CJK.zip";
                                break;
                        }
                        break;

                    case IDReleases.CS6:
                        pathname = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), @"Adobe\Adobe InDesign CS6\");
                        zipFile = "CS6 CJK.zip";
                        break;
                    case IDReleases.CC2017:
                    case IDReleases.CC2018:
                    case IDReleases.CC2019:
                    case IDReleases.ID2020:
                        zipFile = "";
                        break;
                    default:
                        return;
                }
            }
            else
            {
                if (Platform.OSArchitecture == 64)
                {
                    pathname = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), @"Adobe\");
                }
                else
                {
                    pathname = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), @"Adobe\");
                }

                switch (idVersion.IDRelease)
                {
                    case IDReleases.CC2015:
                        pathname += @"Adobe InDesign CC 2015 (32-bit)\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "11.0":
                            case "11.1":
                            case "11.2":
                                zipFile = "CC 2015 32-bit CJK.zip";
                                break;
                            case "11.3":
                                zipFile = "CC 2015.3 32-bit CJK.zip";
                                break;
                            case "11.4":
                                zipFile = "CC 2015.4 32-bit CJK.zip";
                                break;
                        }
                        break;
                    case IDReleases.CC2014:
                        pathname += @"Adobe InDesign CC 2014 (32-bit)\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "10.0":
                                zipFile = "CC 2014 32-bit CJK.zip";
                                break;
                            case "10.1":
                                zipFile = "CC 2014.1 32-bit CJK.zip";
                                break;
                        }
                        break;
                    case IDReleases.CCv9:
                        pathname += @"Adobe InDesign CC\";
                        switch (GetIdFileReleaseNumberString(pathname + "InDesign.exe"))
                        {
                            case "9.0":
                            case "9.1":
                            case "9.2":
                                zipFile = "CC (v9) 32-bit CJK.zip";
                                break;
                            case "9.3":
                                zipFile = "CC (v9).3 32-bit CJK.zip";
                                break;
                        }
                        break;
                    case IDReleases.CS6:
                        pathname += @"Adobe InDesign CS6\";
                        zipFile = "CS6 CJK.zip";
                        break;
                    case IDReleases.CC2017:
                    case IDReleases.CC2018:
                    case IDReleases.CC2019:
                    case IDReleases.ID2020:
                    case IDReleases.ID2021:
                    case IDReleases.ID2022:
                        zipFile = "";
                        break;
                    default:
                        return;
                }
            }
            #endregion

            if (zipFile != ""
                && !File.Exists(pathname + @"Required\CJKLayout.rpln")
                && !Directory.Exists(pathname + @"Plug-Ins\CJK")
                && MessageBox.Show(Localizer.Str(string.Format(Localizer.Str("The CJK files for InDesign {0} have not been installed on you system. Would you like PA to download and install them for you?"), idVersion)), Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                DownloadAndInstallCJKZipFile(pathname, zipFile);
            }
        }

        public static string GetIdFileReleaseName(string fileName)
        {
            return new IDApplicationVersion(IDFileVersionChecker.GetIdFileVersion(fileName), "").ReleaseName;
        }

        private static string GetIdFileReleaseNumberString(string fileName)
        {
            return new IDApplicationVersion(FileVersionInfo.GetVersionInfo(fileName).ProductVersion, "").ReleaseNumberString;
        }

        public static void SaveDocument(Document idDoc, string location = null)
        {
            if (location != null)
            {
                idDoc.Save(location, false, Type.Missing, false); // from SaveACopy()
            }
            else if (idDoc.Modified)
            {
                idDoc.Save(Type.Missing, false, Type.Missing, false); // Non-SaveACopy
            }
        }

        private static void SaveAll()
        {
            // Save the documents that need saving
            foreach (Document doc in PAGlobal.IDApp.Documents.IDToList().Where(doc => doc.Modified))
            {
                doc.Save(Type.Missing, false, Type.Missing, false); // Non-SaveACopy
            }

            // Save the Book Files
            foreach (Book book in PAGlobal.IDApp.Books.IDToList().Where(book => book.Modified))
            {
                // The Save method for a book doesn't share the same parameter definition as Save for a document.
                book.Save(Type.Missing, Type.Missing, false);
            }
        }

        public static void ShutdownInDesign(idSaveOptions save)
        {
            if (save == idSaveOptions.idYes && IsIDAppRunning()) SaveAll();

            Process process;
            var processId = -1;

            int timeLimitInMilliseconds;
            if (UI.TestMode)
                timeLimitInMilliseconds = 300000; // 5 minutes
            else if (save == idSaveOptions.idAsk)
                timeLimitInMilliseconds = 60000; // 1 minute
            else
                timeLimitInMilliseconds = 30000; // 30 seconds.
            var firstTickTime = DateTime.Now;


            while ((process = LookForRunningIDProcess()) != null && (DateTime.Now - firstTickTime).TotalMilliseconds < timeLimitInMilliseconds)
            {
                // If a new PID shows up we reset the wait time.
                if (process.Id != processId)
                {
                    processId = process.Id;
                    if (IsIDAppRunning())
                    {
                        WindowUtilities.SetFocusToId();
                        PAGlobal.IDApp.Quit(save);
                    }
                    firstTickTime = DateTime.Now;
                }
                Thread.Sleep(100);
            }

            if (IsIDAppRunning()) throw new InvalidPADataException("Please close InDesign.",
                Localizer.Str("Please close InDesign."));

            // It's a good idea to wait a few seconds after quitting.
            Thread.Sleep(2500);
            firstTickTime = DateTime.Now;
            // wait for PID to go away
            processId = -1;
            while ((process = LookForHidingIDProcess()) != null && (DateTime.Now - firstTickTime).TotalMilliseconds < timeLimitInMilliseconds)
            {
                if (process.Id != processId)
                {
                    processId = process.Id;
                    KillProcess_ErrorMasked(process);
                    firstTickTime = DateTime.Now;
                }
                Thread.Sleep(100);
            }
        }

        [DebuggerNonUserCode]
        private static void KillProcess_ErrorMasked(Process process)
        {
            try
            {
                process.Kill();
            }
            catch (Win32Exception)
            {
                // "Access is denied"
                // this can happen if InDesign is running as administrator and this program isn't.
            }
            catch (InvalidOperationException)
            {
                // The process has already exited; this is safe to ignore.
            }
        }

        [DebuggerNonUserCode]
        private static void CreateIDApplicationCOMObject_ErrorMasked(string indesignApplicationName)
        {
            try
            {
                PAGlobal.IDApp = CreateIDApplicationCOMObject(indesignApplicationName);
            }
            catch (InvalidCastException e)
            {
                e.LogException();
                PAGlobal.IDApp = null;
            }
            catch (Exception e)
            {
                if (e.Message == "Cannot create ActiveX component.")
                {
                    Trace.TraceWarning("Could not create ActiveX component for {0}.", indesignApplicationName);
                    try
                    {
                        PAGlobal.IDApp = CreateIDApplicationCOMObject(indesignApplicationName);
                    }
                    catch (Exception ex)
                    {
                        if (ex.Message == "Cannot create ActiveX component.")
                            Trace.TraceWarning("Could not create ActiveX component for {0}.", indesignApplicationName);
                        else
                            throw;
                    }
                }
                else
                    throw;
            }
        }

        private static bool TryToFixIdProblem(IDApplicationVersion idVersion)
        {
            if (typeLibraryFixAlreadyTried)
            {
                return false;
            }

            if (UI.TestableMessageBox(
                "There appears to be a problem connecting to InDesign. Would you like Publishing Assistant to attempt to fix the problem?",
                Localizer.Str("There appears to be a problem connecting to InDesign. Would you like Publishing Assistant to attempt to fix the problem?"),
                Localizer.Str("Publishing Assistant"),
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                var instructionsToFixLocalized = Localizer.Str("1. Exit InDesign if it is running.") + Environment.NewLine +
                        Localizer.Str("2. Right click on the InDesign menu item and then click 'Run as administrator'. Follow the prompts until InDesign is running.") + Environment.NewLine +
                        Localizer.Str("3. Exit Publishing Assistant.") + Environment.NewLine +
                        Localizer.Str("4. Right click on the Publishing Assistant menu item and then click 'Run as administrator'. Follow the prompts until Publishing Assistant is running.") + Environment.NewLine +
                        Localizer.Str("5. Exit both InDesign and Publishing Assistant.") + Environment.NewLine +
                        Environment.NewLine +
                        Localizer.Str("Note! You do not need to 'Run as administrator' again. The problem should now be resolved.");

                // Delete the Scripting Support folder because it might be mismanaging itself.
                try
                {
                    string personalAppDir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), @"Adobe\InDesign");
                    if (personalAppDir == "")
                    {
                        return false;
                    }
                    foreach (DirectoryInfo directory in FileUtils.GetFolders(personalAppDir, $"Version {idVersion.ReleaseNumberString}*"))
                    {
                        string thisFolder = "";
                        try
                        {
                            foreach (DirectoryInfo subDirectory in directory.GetDirectories("Scripting Support", SearchOption.AllDirectories))
                            {
                                thisFolder = subDirectory.FullName;
                                subDirectory.Delete(true);
                            }
                        }
                        catch (Exception)
                        {
                            Trace.TraceError($"There was an error trying to delete \"{thisFolder}\".");
                            throw;
                        }
                    }

                    UI.TestableMessageBox(
                        "All InDesign type library files have been deleted. Now, please perform the following steps ...",
                        Localizer.Str("All InDesign type library files have been deleted. Now, please perform the following steps:") + Environment.NewLine +
                        Environment.NewLine +
                        instructionsToFixLocalized,
                        Localizer.Str("Publishing Assistant"),
                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                catch (Exception e)
                {
                    e.LogException();

                    UI.TestableMessageBox(
                        "Sorry, Publishing Assistant was not able to resolve the problem ...",
                        Localizer.Str("Sorry, Publishing Assistant was not able to resolve the problem. Please perform the following steps:") + Environment.NewLine +
                        Environment.NewLine +
                        instructionsToFixLocalized,
                        Localizer.Str("Publishing Assistant"),
                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }

                typeLibraryFixAlreadyTried = true;
            }
            else
            {
                return false;
            }

            return true;
        }

        private static void DownloadAndInstallCJKZipFile(string inDesignProgramFolder, string zipFile)
        {
            string zipfilename = zipFile;

            WebClient wc = new WebClient();
            string StringFileDownloadString = @"https://updates.example/PublishingAssistant/IDCJK/" + zipfilename;

            try
            {
                wc.DownloadFile(StringFileDownloadString, zipfilename);
            }
            catch (WebException e) // it might be an http error
            {
                e.LogException();
                MessageBox.Show(Localizer.Str("There was an Internet error trying to download the CJK files."), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                Trace.TraceInformation(@"~~~ There was an Internet error trying to download the CJK files.");
                return;
            }

            Paratext.Base.Unzip.ExtractToBaseFolder(zipfilename, Path.Combine(inDesignProgramFolder, "Plug-Ins"));
            File.Move(
                Path.Combine(inDesignProgramFolder, @"Plug-Ins\CJKLayout.rpln"),
                Path.Combine(inDesignProgramFolder, @"Required\CJKLayout.rpln"));
        }

        public static int MapFeatureSetToRegValue(IDRegions idRegion)
        {
            switch (idRegion)
            {
                case IDRegions.Roman: return 0x100;
                case IDRegions.CJK: return 0x101;
                case IDRegions.ME: return 0x103;
                default:
                    throw new ArgumentOutOfRangeException(nameof(idRegion), idRegion, null);
            }
        }

        public static IDRegions MapRegValueToFeatureSet(int regFeatureSet)
        {
            switch (regFeatureSet)
            {
                case 0x100: return IDRegions.Roman;
                case 0x101: return IDRegions.CJK;
                case 0x103: return IDRegions.ME;
                default:
                    Trace.TraceInformation("Feature Set registry value -- not necessarily an error, depending on architecture: " + regFeatureSet);
                    return IDRegions.None;
            }
        }

        /// <summary> Attempt to open InDesign with the given job (jobDirectory: the folder of an older version's job, the VB program's).
        /// </summary>
        public static void OpenJobInId(ScrText project, string jobName, IDApplicationVersion idVersion, string jobDirectory = null)
        {

            if (project == null)
            {
                MessageBox.Show(Localizer.Str("Please select a Paratext Project."), Localizer.Str("Open Error"), MessageBoxButtons.OK);
                return;
            }

            if (String.IsNullOrEmpty(jobName))
            {
                MessageBox.Show(Localizer.Str("Please select a Publishing Assistant Job to open in InDesign."), Localizer.Str("Open Error"), MessageBoxButtons.OK);
                return;
            }

            if (!CreateIdAppObject(idVersion))
            {
                MessageBox.Show(Localizer.Str("Could not open InDesign."), Localizer.Str("Open Error"),
                    MessageBoxButtons.OK);
                return;
            }

            if (!idVersion.Equals(PAGlobal.IDVersion))
            {
                switch (PAGlobal.AppSettings.AttemptOpenCorrectIDVersion)
                {
                    case true:
                        throw new InvalidPADataException(
                            "The wrong version of InDesign is open.",
                            Localizer.Str("The wrong version of InDesign is open."));
                    case false:
                        throw new InvalidPADataException(
                            "The wrong version of InDesign is open. You can resolve this by going Tools > Options > \"Attempt to open the correct version of InDesign\".",
                            Localizer.Str("The wrong version of InDesign is open. You can resolve this by going Tools > Options > \"Attempt to open the correct version of InDesign\"."));
                }
            }

            var bookFilePath = jobDirectory == null ? PathUtilities.GetBookFilePath(project, jobName) : Path.Combine(jobDirectory, jobName + ".indb");

            try
            {
                var openBookPath = GetOpenBookPath(); // no special error handling here

                var projectBookPath = PathUtilities.GetJobPath(project, jobName);

                if (openBookPath != null && openBookPath == projectBookPath)
                {
                    throw new InvalidPADataException(
                        "This job is already open in InDesign.",
                        Localizer.Str("This job is already open in InDesign."));
                }

                if (PAGlobal.IDApp.Books.Count > 0)
                {
                    foreach (var curBook in PAGlobal.IDApp.Books.IDToList())
                    {
                        if (curBook.FullName == bookFilePath)
                        {
                            throw new InvalidPADataException(
                                "This job is already open in InDesign.",
                                Localizer.Str("This job is already open in InDesign."));
                        }
                    }
                }

                PAGlobal.IDApp.Open(bookFilePath, true, idOpenOptions.idDefaultValue);

                PAGlobal.AppSettings.SaveSetting("Current", "LastPtwProject", project.Settings.AnnotatedName);
                PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", project.Settings.Guid.ToString());
                PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", jobName);
            }
            catch (COMException e)
            {
                if (!e.ObjectDisconnectedOrNoRPCServer() && e.ErrorCode != unchecked((int) 0x00000002))
                {
                    e.LogException();
                    MessageBox.Show(Localizer.Str("Problem opening the book."), Localizer.Str("Open Error"),
                        MessageBoxButtons.OK);
                }
            }
        }

        private static string GetOpenBookPath()
        {
            try
            {
                return PAGlobal.IDApp.Books.Count > 0 ? PAGlobal.IDApp.ActiveBook.FilePath : null;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 20)
                {
                    return null;
                }
                throw;
            }
        }

        public static IDReleases IDScriptVersion => new IDApplicationVersion(PAGlobal.IDApp.ScriptPreferences.Version.ToString(), "").IDRelease;

        /// <summary>
        /// Returns true if the cached app object is the desired version.
        /// </summary>
        public static bool ValidateIdAppObject(IDApplicationVersion desiredVersion)
        {
            return desiredVersion.Equals(new IDApplicationVersion(PAGlobal.IDApp));
        }

        public static void CloseIDLibraries()
        {
            try
            {
                for (var i = PAGlobal.IDApp.Libraries.Count; i >= 1; i--)
                {
                    // Give InDesign 1/4 of a second after closing each library.
                    PAGlobal.IDApp.Libraries.IDItem(i).Close();
                    Thread.Sleep(250);
                }
            }
            catch (COMException e)
            {
                if (e.ObjectDisconnectedOrNoRPCServer())
                {
                    throw;
                }
            }
        }

        public static Document IsDocOpen(string documentName)
        {
            for (var i = PAGlobal.IDApp.Documents.Count; i >= 1; i--)
            {
                Document currentDoc;
                try
                {
                    currentDoc = PAGlobal.IDApp.Documents.IDItem(i);
                }
                catch (COMException e)
                {
                    if (e.ErrorCode == 30475)
                    {
                        // some windows should not be considered documents
                        continue;
                    }
                    throw;
                }

                // Make sure InDesign has saved the document before comparing its name.
                if (currentDoc.Saved && documentName.Equals(currentDoc.FullName, StringComparison.CurrentCultureIgnoreCase)) return currentDoc;
            }

            return null; // not open
        }

        public static List<IDTextFrame> GetBodyFrames(Page pg)
        {
            var bodyFrames = new List<IDTextFrame>();
            for (var i = 1; i <= pg.TextFrames.Count; i++)
            {
                // some body frames are split into "body" and "body_1"
                var tf = pg.TextFrames.IDItem(i);
                if (tf.Label.Substring(0, Math.Min(4, tf.Label.Length)).ToLowerInvariant() == "body") bodyFrames.Add(tf);
            }
            return bodyFrames;
        }

        public static bool CJKIdInstalled() => PAGlobal.IDApp.FeatureSet == idFeatureSetOptions.idJapanese;

        public static bool ParaMayBeModified(Paragraph p, ParaModificationTypes typeOfMod)
        {
            string paraStyle = p.IDAppliedParagraphStyle().Name.ToLowerInvariant();

            if (typeOfMod == ParaModificationTypes.PmtExpand)
            {
                switch (paraStyle)
                {
                    case "mt": // Main Title
                    case "mt1":
                    case "mt2":
                    case "mt3":
                    case "mt4":
                    case "mte":
                    case "mte1":
                    case "mte2":
                    case "ms": // Major Section Title
                    case "ms1":
                    case "ms2":
                    case "ms3":
                    case "ms4":
                    case "mr": // Major Section Reference
                    case "imt": // Intro Main Title
                    case "imt1":
                    case "imt2":
                    case "imt3":
                    case "imt4":
                    case "is": // Intro Section Title
                    case "is1":
                    case "is2":
                    case "is3":
                    case "is4":
                    case "c":
                    case "s": // Section Title
                    case "s1":
                    case "s2":
                    case "s3":
                    case "s4":
                    case "sp": // Speaker
                    case "d": // Descriptive Title
                    case "sr": // Section Reference
                    case "r": // Reference
                    case "s after c":
                    case "s1 after c":
                    case "s2 after c":
                    case "s3 after c":
                    case "s4 after c":
                    case "sp after s":
                        return false;
                }
            }

            if (paraStyle == "intro rule" || paraStyle == "mt space before" || paraStyle == "enablecoltopextraspace")
            {
                return false;
            }

            Character firstChar = p.Characters.IDFirst();

            string charStyle = firstChar.IDAppliedCharacterStyle().Name;

            double pointSize = 0, defaultPointSize = 0;

            if (StringUtilities.Left(charStyle, 4).ToLowerInvariant() == "cnum" || StringUtilities.Left(charStyle, 1).ToLowerInvariant() == "v")
            {
                // these paras are more reliably expandable by font size than paragraph default settings
                Document idDoc = IDParentUntilClassEncountered<Document>(p);

                TextStyleRanges tsrs = p.TextStyleRanges;

                for (var i = 1; i <= tsrs.Count; i++)
                {
                    TextStyleRange tsr = tsrs.IDItem(i);
                    if (tsr != null && tsr.IDAppliedCharacterStyle().Name == idDoc.CharacterStyles.IDItem(1).Name &&
                        tsr.Characters.Count != 1)
                    {
                        pointSize = tsr.IDPointSize();
                        break;
                    }
                    else if (defaultPointSize == 0 && tsr != null && !tsr.IDAppliedCharacterStyle().Name.StartsWith("hidden", StringComparison.InvariantCulture)
                        && !tsr.IDAppliedCharacterStyle().Name.StartsWith("cnum", StringComparison.InvariantCulture) && !tsr.IDAppliedCharacterStyle().Name.StartsWith("v", StringComparison.InvariantCulture)
                        && tsr.Characters.Count != 1)
                    {
                        defaultPointSize = tsr.IDPointSize();
                    }
                }
            }
            else
            {
                pointSize = p.IDPointSize();
            }

            if (pointSize == 0)
            {
                pointSize = defaultPointSize;
            }

            return pointSize == p.IDAppliedParagraphStyle().IDPointSize();
        }

        public static void ResetSearchReplace(bool forceReset = false)
        {
            if (!PAGlobal.FindPreferencesWereReset|forceReset)
            {
                WaitWhileInModalState();

                if ((int)IDScriptVersion > 1)
                {
                    PAGlobal.IDApp.FindGrepPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.ChangeGrepPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindChangeGrepOptions = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindGlyphPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.ChangeGlyphPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindChangeObjectOptions = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindTextPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.ChangeTextPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindChangeTextOptions = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindObjectPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.ChangeObjectPreferences = idNothingEnum.idNothing;
                    PAGlobal.IDApp.FindChangeObjectOptions = idNothingEnum.idNothing;
                }
                else
                {
                    IDO.SetChangePreferencesToNothing(PAGlobal.IDApp);
                    IDO.SetFindPreferencesToNothing(PAGlobal.IDApp);
                }

                PAGlobal.FindPreferencesWereReset = true;
            }
        }

        public static void SetupGraphicsObjectStyleDefaults(ObjectStyle objStyle, Document iddoc)
        {
            // Adjust InDesign's defaults
            objStyle.EnableFill = true;
            objStyle.FillColor = "Paper";
            objStyle.EnableStroke = true;
            objStyle.StrokeColor = iddoc.Swatches.FirstItem();
        }

        public static ObjectStyle CreateNewObjectStyle(string styleName, Document iddoc)
        {
            ObjectStyle myObjectStyle = iddoc.ObjectStyles.Add();

            myObjectStyle.Name = styleName;
            myObjectStyle.EnableAnchoredObjectOptions = false;
            if ((int)IDScriptVersion < 2) IDO.SetEnableDropShadowAndFeather(myObjectStyle, false);
            myObjectStyle.EnableFill = false;
            myObjectStyle.EnableParagraphStyle = false;
            myObjectStyle.EnableStoryOptions = false;
            myObjectStyle.EnableStroke = false;
            if ((int)IDScriptVersion < 2) IDO.SetEnableStrokeAndCornerEffects(myObjectStyle, false);
            myObjectStyle.OverprintStroke = false;
            myObjectStyle.EnableTextFrameBaselineOptions = false;
            myObjectStyle.EnableTextFrameGeneralOptions = false;
            myObjectStyle.EnableTextWrapAndOthers = false;
            if ((int)IDScriptVersion < 2) IDO.SetEnableTransparency(myObjectStyle, false);

            return myObjectStyle;
        }

        public static double GetBaseline(object o)
        {
            if (o == null)
                return 0;
            if (o is Line l) // includes anchored frames or inline graphics
            {
                if (IDO.ParentTextFramesOrNull(l).Count == 0)
                    return 0;
                for (var i = 1; i <= l.TextStyleRanges.Count; i++)
                {
                    TextStyleRange curTextStyleRange = l.TextStyleRanges.IDItem(i);
                    if (curTextStyleRange.IDBaselineShift() == 0 && curTextStyleRange.IDContents().Replace("\ufeff", "").Replace("\u0003", "").Trim() != "")
                    {
                        string appliedCharStyleName =
                            curTextStyleRange.IDAppliedCharacterStyle().Name;
                        if (appliedCharStyleName != "cnum" && appliedCharStyleName != "cnum_Diglot" && !appliedCharStyleName.StartsWith("hidden", StringComparison.Ordinal))
                        {
                            return (double)curTextStyleRange.Baseline;
                        }
                    }
                }

                var lowestBaseLine = l.IDBaseline() + UnitUtilities.ConvertUnits(
                                         l.IDBaselineShift(),
                                         MeasuringUnits.MuPoints,
                                         MeasuringUnits.MuRulerUnits,
                                         2,
                                         IDParentUntilClassEncountered<Document>(l));
                for (var i = 1; i <= l.TextStyleRanges.Count; i++)
                {
                    TextStyleRange tsr = l.TextStyleRanges.IDItem(i);
                    if (tsr.IDBaseline() > lowestBaseLine)
                        lowestBaseLine = tsr.IDBaseline();
                }
                return lowestBaseLine;
            }
            if (o is InsertionPoint ip)
            {
                if (IDO.ParentTextFramesOrNull(ip).Count == 0)
                    return 0;

                return InOverflow(ip)
                    ? 0
                    : ip.IDBaseline() + UnitUtilities.ConvertUnits(
                          ip.IDBaselineShift(),
                          MeasuringUnits.MuPoints,
                          MeasuringUnits.MuRulerUnits,
                          2,
                          IDParentUntilClassEncountered<Document>(ip));
            }
            if (o is Character c)
            {
                return c.IDBaseline() +
                    UnitUtilities.ConvertUnits(
                      c.IDBaselineShift(),
                      MeasuringUnits.MuPoints,
                      MeasuringUnits.MuRulerUnits,
                      2,
                      IDParentUntilClassEncountered<Document>(c));
            }

            if (o is TextStyleRange range)
            {
                return range.IDBaseline() +
                       UnitUtilities.ConvertUnits(
                           range.IDBaselineShift(),
                           MeasuringUnits.MuPoints,
                           MeasuringUnits.MuRulerUnits,
                           2,
                           IDParentUntilClassEncountered<Document>(range));
            }

            if (o is Group group)
            {
                return group.IDGeometricBounds()[2];
            }

            if (ErrorUtils.IsFirstTime())
                Trace.Fail("IDUtilities GetBaseline()");

            return 0;
        }

        public static double GetBaseline(object o, bool includeBottomOffsetIfPic)
        {
            if (includeBottomOffsetIfPic
                && o is Group group)
            {
                double[] offset = MyTextWrapOffset(group.TextWrapPreferences.TextWrapOffset);
                return IDO.GeometricBounds(group)[2] + offset[2];
            }
            return GetBaseline(o);
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static double GetTracking(Paragraph paragraph)
        {
            foreach (TextStyleRange curRange in paragraph.TextStyleRanges.IDToEnumerable())
            {
                if (curRange.IDContents().Replace("\ufeff", "").Replace("\u0003", "").Trim() != ""
                    && IDO.IsIDNothing(curRange.IDAppliedCharacterStyle().Tracking))
                {
                    return (double)curRange.Tracking;
                }
            }
            return paragraph.Tracking;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static double[] MyTextWrapOffset(object textWrapOffset)
        {
            if (textWrapOffset is Array array)
            {
                double[] arr = new double[4];
                if (array.GetValue(0) is string)
                {
                    for (var i = 0; i < 4; i++)
                    {
                        arr[i] = ParseUtilities.ParseDouble(array.GetValue(i).ToString());
                    }
                }
                else
                {
                    for (var i = 0; i < 4; i++)
                    {
                        arr[i] = (double) array.GetValue(i);
                    }
                }
                return arr;
            }
            if (IDO.IsIDNothing(textWrapOffset))
                return new double[4];
            if (textWrapOffset is string)
                return new[] {ParseUtilities.ParseDouble(textWrapOffset.ToString()), 0d, 0d, 0d};
            if (textWrapOffset is double d)
                return new[] {d, 0, 0, 0};

            if (ErrorUtils.IsFirstTime())
                Trace.Fail("IDUtilities MyTextWrapOffset()");
            throw new ArgumentException("The argument is not convertible to a double array.");
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static IDTextFrame MyParentTextFrame(object obj)
        {
            if (obj is TextFrame || obj is EndnoteTextFrame)
                return new IDTextFrame(obj, false);

            if (obj is Group pic)
            {
                if (pic.TextFrames.Count > 0) return pic.TextFrames.IDFirst();

                if (pic.Parent is Character character) return MyParentTextFrame(character);
            }

            if (obj is Rectangle rectangle)
            {
                if (rectangle.TextFrames.Count > 0) return rectangle.TextFrames.IDFirst();

                return null;
            }

            if (obj is InsertionPoint ip)
            {
                List<IDTextFrame> tfs = IDO.ParentTextFramesOrNull(ip);
                return tfs?.Count > 0 ? tfs.First() : null;
            }

            try
            {
                List<IDTextFrame> tfs = IDO.ParentTextFramesOrNull(obj);
                return tfs?.Count > 0 ? tfs.First() : null;
            }
            catch (MissingMemberException)
            {
                return null;
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static IDTextFrame ContainingTextFrame(object o, Page page)
        {
            double[] oGb = IDO.GeometricBounds(o);               // geometric bounds of the origin object

            List<IDTextFrame> textFrames = page.TextFrames.IDToList(); // list of all textframes in the page

            IDTextFrame containerTF = null;

            double largestIntersection = 0d;
            foreach (var tf in textFrames)
            {
                double thisIntersectionArea = GeometryUtilities.GbIntersectionArea(oGb, tf.IDGeometricBounds());
                // keep the text frame with the largest intersection area

                if (thisIntersectionArea > largestIntersection)
                {
                    largestIntersection = thisIntersectionArea;
                    containerTF = tf;
                }
            }
            return containerTF;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        private static TextColumn MyParentTextColumn(InsertionPoint ip)
        {
            if (ip.IDParentTextFrames().Count > 0) return ip.TextColumns.IDFirst();
            return null;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static T IDParentUntilClassEncountered<T>(object o)
        {
            if (o is T t) return t;

            object parentObject = o;
            while (parentObject != null && !(parentObject is InDesign.Application))
            {
                parentObject = IDO.Parent(parentObject);
                if (parentObject is T result)
                    return result;
            }

            return default(T);
        }
#endif

        public static Page GetSelectedPage(IDocument doc, bool preferActivePageIfSelectionIsOnDifferentSpread = false)
        {
            Page selectedPage = null;

            if (doc.IdDoc.IDSelection().Count > 0)
            {
                // first see if a page was selected
                selectedPage = GetSelectedPage(doc.IdDoc);

                // then, if it wasn't, see if one of its sub-objects were.
                if (selectedPage == null)
                {
                    object selectedObject;
                    try
                    {
                        selectedObject = doc.IdDoc.IDSelection().IDFirst();
                    }
                    catch (COMException e)
                    {
                        if (e.ErrorCode != 30475)
                        {
                            throw e;
                        }
                        selectedObject = null;
                    }

                    if (selectedObject != null)
                    {
                        IDTextFrame tf = MyParentTextFrame(selectedObject);
                        if (tf != null) selectedPage = IDParentUntilClassEncountered<Page>(tf);
                    }
                }

                // if the active page is in a different spread it doesn't always work to return the selection page.
                if (selectedPage != null)
                {
                    if (preferActivePageIfSelectionIsOnDifferentSpread)
                    {
                        object win = PAGlobal.IDApp.ActiveWindow;
                        InvalidPADataException.CheckAndScoldForStoryEditor(win);

                        // if the spread id's aren't the same
                        if (selectedPage.IDParentID() != IDO.ActivePage(win).IDParentID()) selectedPage = null;
                    }
                }
            }

            if (selectedPage == null)
            {
                object win = PAGlobal.IDApp.ActiveWindow;
                InvalidPADataException.CheckAndScoldForStoryEditor(win);
                selectedPage = IDO.ActivePage(win);
            }

            if (selectedPage == null)
            {
                throw new InvalidPADataException("You must have a document open and have clicked in a page before using this command", Localizer.Str("You must have a document open and have clicked in a page before using this command"));
            }
            ActiveCacheUtilities.RecordActivePage(selectedPage.Name);
            WarnMasterPage(selectedPage, doc.IdDoc);
            return selectedPage;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static Page GetSelectedPage(Document idDoc)
        {
            if (idDoc.IDSelection().Count > 0)
            {
                return MyParentPage(idDoc.IDSelection().IDFirst());
            }

            return null;
        }
#endif

        /// <summary> GetSelectedNoteFrame
        /// </summary>
        public static IDTextFrame GetSelectedNoteFrame(IDocument doc, bool suppressError = false)
        {
            IDTextFrame selectedNoteFrame = null;
            if (doc.IdDoc.IDSelection().Count > 0)
            {
                object obj = doc.IdDoc.IDSelection().IDFirst();

                if (obj is Page)
                {
                    return null;
                }
                if (obj is Rectangle)
                {
                    // a note cannot be a rectangle
                    return null;
                }
                if (!(obj is TextFrame) && !(obj is Group) && IDO.InsertionPoints(obj).Count > 0)
                {
                    obj = IDO.InsertionPoints(obj).IDFirst();
                }

                if (obj is InsertionPoint ip)
                {
                    if (ip.Paragraphs.Count > 0)
                        selectedNoteFrame = MyParentTextFrame(ip);
                }
                else if (obj is TextFrame || obj is EndnoteTextFrame)
                {
                    selectedNoteFrame = new IDTextFrame(obj, false);
                }
                else if (obj is Group group)
                {
                    if (doc.DocIsStudyBible
                        && group.TextFrames.Count > 1
                        && !string.IsNullOrWhiteSpace(group.TextFrames.IDLast().ParentStory.IDContents()))
                    {
                        // the note region is the last text frame in the group
                        selectedNoteFrame = group.TextFrames.IDLast();
                    }

                    if (selectedNoteFrame == null)
                    {
                        selectedNoteFrame = MyParentTextFrame(group);
                    }
                }
            }

            if (!suppressError)
            {
                if (selectedNoteFrame == null || selectedNoteFrame.Label.StartsWith("body", StringComparison.Ordinal))
                {
                    MessageBox.Show(Localizer.Str("You must have a document open and click in a note frame before using this command"));
                    selectedNoteFrame = null;
                }
            }

            if (selectedNoteFrame == null || selectedNoteFrame.Label.StartsWith("body", StringComparison.Ordinal))
                return null;
            Trace.TraceInformation("Selected Note Frame = " + selectedNoteFrame.PrintLine());
            return selectedNoteFrame;
        }

        public static IDTextFrame GetSelectedColumn(IDocument doc)
        {
            IDTextFrame selectedColumn = null;
            if (doc.IdDoc.IDSelection().Count > 0)
            {
                object obj = doc.IdDoc.IDSelection().IDFirst();
                if (obj is InsertionPoint ip)
                {
                    if (ip.Paragraphs.Count > 0)
                        selectedColumn = MyParentTextFrame(ip);
                }
                else if (obj is TextFrame || obj is EndnoteTextFrame)
                {
                    selectedColumn = new IDTextFrame(obj, false);
                }
            }
            if (selectedColumn == null)
                MessageBox.Show(Localizer.Str("You must have a document open and click in a column before using this command."));
            else
                Trace.TraceInformation("Selected Column = " + selectedColumn.PrintLine());
            return selectedColumn;
        }

        public static Paragraph GetSelectedPara(IDocument doc)
        {
            if (doc.IdDoc.IDSelection().Count > 0)
            {
                object obj = doc.IdDoc.IDSelection().IDFirst();
                Paragraphs paragraphs = IDO.ParagraphsOrNull(obj);

                if (paragraphs != null && paragraphs.Count == 1)
                {
                    Paragraph selectedPara = IDO.Paragraphs(obj).IDFirst();
                    Trace.TraceInformation("Selected Paragraph = " + selectedPara.PrintLine());
                    return selectedPara;
                }
            }

            MessageBoxOptions flip = PAGlobal.UiIsRTL
                ? MessageBoxOptions.RtlReading
                : 0;

            MessageBox.Show(Localizer.Str("You must have a document open and click in a paragraph before using this command."), 
                Localizer.Str("Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Hand,
                MessageBoxDefaultButton.Button1, flip);

            return null;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        private static void WarnMasterPage(Page pg, Document idDoc)
        {
            if (!IsMasterPage(pg, idDoc)) return;
            throw new InvalidPADataException("The selected page is a master page and you cannot perform this operation on it.",
                Localizer.Str("The selected page is a master page and you cannot perform this operation on it."));
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        private static bool IsMasterPage(Page pg, Document idDoc)
        {
            for (var i = 1; i <= idDoc.MasterSpreads.Count; i++)
            {
                for (var j = 1; j <= idDoc.MasterSpreads.IDItem(i).Pages.Count; j++)
                {
                    if (pg.Id == idDoc.MasterSpreads.IDItem(i).Pages.IDItem(j).Id) return true;
                }
            }
            return false;
        }
#endif

        /// <summary> GetSelectedTextColumn
        /// </summary>
        public static TextColumn GetSelectedTextColumn(IDocument doc)
        {
            TextColumn selectedCol = null;
            if (doc.IdDoc.IDSelection().Count > 0)
            {
                object obj = doc.IdDoc.IDSelection().IDFirst();
                if (obj is InsertionPoint ip)
                {
                    if (ip.Paragraphs.Count > 0)
                        selectedCol = MyParentTextColumn(ip);
                }
                else if (obj is TextColumn column)
                {
                    selectedCol = column;
                }
                else if (IDO.InsertionPoints(obj).Count > 0)
                {
                    selectedCol = MyParentTextColumn(IDO.InsertionPoints(obj).IDFirst());
                }
            }
            if (selectedCol == null)
                MessageBox.Show(Localizer.Str("You must have a document open and click in a column before using this command"), Localizer.Str("Selection Error"), MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            else
                Trace.TraceInformation("Selected Text Column = " + selectedCol.PrintLine());
            return selectedCol;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> Check InOverflow. </summary>
        public static bool InOverflow(Line l)
        {
            return PrivateInOverflow(l);
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> Check InOverflow. </summary>
        public static bool InOverflow(Character c)
        {
            return PrivateInOverflow(c);
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> Check InOverflow. </summary>
        public static bool InOverflow(InsertionPoint ip)
        {
            return PrivateInOverflow(ip);
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> Checks if InOverflow.</summary>
        public static bool InOverflow(TextStyleRange tsr)
        {
            return PrivateInOverflow(tsr);
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> Check InOverflow: text in overflow has no measurable baseline.
        /// </summary>
        [DebuggerNonUserCode]
        private static bool PrivateInOverflow(object o)
        {
            if (o == null) throw new NullReferenceException();
            
            try
            {
                IDO.Baseline(o);
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30615)
                {
                    return true;
                }
                throw;
            }
            return false;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static List<TextStyleRange> MyInDesignSearchForTextStyleRanges(object o, string charStyleName, Document iddoc)
        {
            var result = SearchAndFixTextStyleRanges(o, charStyleName, iddoc, out var errorWord);
            if (errorWord == null)
            {
                return result;
            }

            result = SearchAndFixTextStyleRanges(o, charStyleName, iddoc, out errorWord);
            if (errorWord == null)
            {
                return result;
            }

            var kmessage = string.Format(
                "Searching for the \"{0}\" style on page \"{2}\" returned a problem: \"{1}\". If you can't solve this problem in the story editor you may need to recreate the document.",
                charStyleName, errorWord, MyParentPage(o).Name);
            var localizedMessage =
                string.Format(
                    Localizer.Str(
                        "Searching for the \"{0}\" style on page \"{2}\" returned a problem: \"{1}\". If you can't solve this problem in the story editor you may need to recreate the document."),
                    charStyleName, errorWord, MyParentPage(o).Name);
            throw new InvalidPADataException(kmessage, localizedMessage);
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        private static List<TextStyleRange> SearchAndFixTextStyleRanges(object o, string charStyleName, Document iddoc, out string errorWord)
        {
            errorWord = null;
            List<object> objects = MyInDesignSearch(o, "", charStyleName, "", iddoc);

            var textStyleRanges = new List<TextStyleRange>();

            foreach (var o1 in objects)
            {
                if (o1 is TextStyleRange tsr)
                    textStyleRanges.Add(tsr);
                else
                {
                    object o2 = o1 as InDesign.Text;
                    if (o2 == null) o2 = o1 as Word;
                    if (o2 == null) o2 = o1 as Line;
                    if (o2 == null) o2 = o1 as Paragraph;
                    if (o2 == null) o2 = o1 as TextColumn;
                    if (o2 == null)
                    {
                        if (o1 is Character c)
                        {
                            if (c.Contents is idSpecialCharacters idChar && idChar == idSpecialCharacters.idForcedLineBreak)
                            {
                                // don't worry about forced line breaks.
                                continue;
                            }
                            o2 = c;
                        }
                    }

                    if (o2 != null && IDO.TextStyleRanges(o2).Count == 1)
                    {
                        textStyleRanges.Add(IDO.TextStyleRanges(o2).IDItem(1));
                    }
                    // sometimes the result is returned as the character and the "space" right after it, which is not part of the character formatting
                    else if (o2 != null && IDO.TextStyleRanges(o2).Count == 2 && IDO.TextStyleRanges(o2).IDItem(1).IDContents().Trim() == "")
                    {
                        IDO.TextStyleRanges(o2).IDFirst().AppliedCharacterStyle = iddoc.CharacterStyles.IDFirst();
                        textStyleRanges.Add(IDO.TextStyleRanges(o2).IDItem(2));
                    }
                    else if (o2 != null && IDO.TextStyleRanges(o2).Count == 2 && IDO.TextStyleRanges(o2).IDItem(1).IDContents().Trim() == IDO.Contents(o2).Trim())
                    {
                        textStyleRanges.Add(IDO.TextStyleRanges(o2).IDItem(1));
                    }
                    else if (o2 != null)
                    {
                        string fullWord = IDO.Contents(o2);
                        for (var i = IDO.TextStyleRanges(o2).Count; i >= 2; i--)
                        {
                            // delete the contents in several steps
                            IDO.TextStyleRanges(o2).IDItem(i).Contents = "";
                        }
                        TextStyleRange firstRange = IDO.TextStyleRanges(o2).IDItem(1);
                        firstRange.Contents = fullWord.Trim();
                        textStyleRanges.Add(firstRange);
                        errorWord = fullWord;
                    }
                    else
                    {
                        o1.LogObject();
                        if (ErrorUtils.IsFirstTime())
                            Trace.Fail("IDUtilities SearchAndFixTextStyleRanges 1516");
                    }
                }
            }
            return textStyleRanges;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> MyInDesignSearch
        /// </summary>
        public static List<object> MyInDesignSearch(object o, string text, string charStyleName, string paraStyleName, Document iddoc, bool resetSearch = false, bool wholeWord = false, bool caseSensitive=false)
        {
            ResetSearchReplace(resetSearch);
            
            object foundObject;
            if ((int)IDScriptVersion > 1)
            {
                // If the existing ParaStyle was set and the new one is "" InDesign reuses the old style, so reset it.
                if (resetSearch == false)
                {
                    PAGlobal.IDApp.FindTextPreferences = idNothingEnum.idNothing;
                }

                FindTextPreference idFindTextPrefs = (FindTextPreference)PAGlobal.IDApp.FindTextPreferences;

                if (idFindTextPrefs.IDAppliedCharacterStyle() != charStyleName)
                {
                    CharacterStyle charStyle = IDItemOrNothing(iddoc.CharacterStyles, charStyleName);
                    if (charStyle == null)
                    {
                        if (charStyleName == "") charStyle = iddoc.CharacterStyles.IDFirst();
                        else
                        {
                            return new List<object>();
                        }
                    }
                    idFindTextPrefs.AppliedCharacterStyle = charStyle;
                }
                if (idFindTextPrefs.IDAppliedParagraphStyle() != paraStyleName)
                {
                    ParagraphStyle paraStyle = IDItemOrNothing(iddoc.ParagraphStyles, paraStyleName);
                    if (paraStyle == null)
                    {
                        if (paraStyleName == "") paraStyle = iddoc.ParagraphStyles.IDFirst();
                        else
                        {
                            return new List<object>();
                        }
                    }

                    idFindTextPrefs.AppliedParagraphStyle = paraStyle;
                }

                if (idFindTextPrefs.FindWhat.ToString() != text) idFindTextPrefs.FindWhat = text;
                FindChangeTextOption idFdChTxtOptions = (FindChangeTextOption)PAGlobal.IDApp.FindChangeTextOptions;
                if (idFdChTxtOptions.CaseSensitive != caseSensitive) idFdChTxtOptions.CaseSensitive = caseSensitive;
                if (idFdChTxtOptions.WholeWord != wholeWord) idFdChTxtOptions.WholeWord = wholeWord;
                if ((int)IDScriptVersion > 9)
                {
                    if (idFdChTxtOptions.SearchBackwards) idFdChTxtOptions.SearchBackwards = false;
                }

                foundObject = IDO.FindTextOrNull(o);
            }
            else
            {
                object findPreferences = IDO.FindPreferences(PAGlobal.IDApp);
                if (paraStyleName == "" && IDO.AppliedParagraphStyle(findPreferences).ToString() != "")
                {
                    ResetSearchReplace(true);
                    findPreferences = IDO.FindPreferences(PAGlobal.IDApp);
                }

                if (IDO.AppliedCharacterStyle(findPreferences).ToString() != charStyleName)
                {
                    CharacterStyle charStyle = IDItemOrNothing(iddoc.CharacterStyles, charStyleName);
                    if (charStyle == null)
                    {
                        if (charStyleName == "") charStyle = iddoc.CharacterStyles.IDFirst();
                        else
                        {
                            // this character style does not exist so we aren't going to find anything
                            return new List<object>();
                        }
                    }
                    IDO.SetAppliedCharacterStyle(findPreferences, charStyle);
                }

                if (IDO.AppliedParagraphStyle(findPreferences).ToString() != paraStyleName)
                {
                    ParagraphStyle paraStyle = IDItemOrNothing(iddoc.ParagraphStyles, paraStyleName);
                    if (paraStyle == null)
                    {
                        if (paraStyleName == "") paraStyle = iddoc.ParagraphStyles.IDFirst();
                        else
                        {
                            // this paragraph style does not exist so we aren't going to find anything
                            return new List<object>();
                        }
                    }

                    IDO.SetAppliedParagraphStyle(findPreferences, paraStyle);
                }

                if (IDO.FindText(findPreferences).ToString() != "") IDO.SetFindText(findPreferences, "");

                foundObject = IDO.Search(o, text, wholeWord, caseSensitive);
            }

            if (foundObject == null) return new List<object>();

            return ((Objects)foundObject).IDToList();
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> MyInDesignSearchForStrings
        /// </summary>
        public static List<string> MyInDesignSearchForStrings(object o, string text, string charStyleName, string paraStyleName, Document iddoc, bool resetSearch = false, bool wholeWord = false, bool caseSensitive=false)
        {
            List<object> objects = MyInDesignSearch(o, text, charStyleName, paraStyleName, iddoc, resetSearch, wholeWord, caseSensitive);

            var strings = new List<string>();
            foreach (var o1 in objects)
            {
                string s = "";
                foreach (TextStyleRange tsr in IDO.TextStyleRanges(o1).IDToList())
                {
                    // this skips the word joiner and note characters
                    string tsrCharStyleName = tsr.IDAppliedCharacterStyle().Name;
                    if (tsrCharStyleName != "wordJoiner" && tsrCharStyleName != "noteText")
                    {
                        s += tsr.IDContents();
                    }
                }
                strings.Add(s);
            }

            return strings;
        }
#endif

        /// <summary> MyInDesignSearchForParagraphs
        /// </summary>
        public static List<Paragraph> MyInDesignSearchForParagraphs(object o, string paraStyleName, Document idDocument)
        {
            List<object> objects = MyInDesignSearch(o, "", "", paraStyleName, idDocument, true);

            var paragraphs = new List<Paragraph>();

            foreach (var o1 in objects)
            {
                if (o1 is Paragraph printablePara) paragraphs.Add(printablePara);
                else
                {
                    Paragraphs paras = IDO.Paragraphs(o1);
                    if (paras != null)
                        paragraphs.AddRange(paras.IDToList());
                    else
                    {
                        o1.LogObject();
                        throw new InvalidCastException("The search result could not be cast to a Paragraph.");
                    }
                }
            }
            return paragraphs;
        }

        public static BookContent IDItemOrNothing(BookContents col, string key)
        {
            return (BookContent)ItemFromCollection_ErrorMasked(col, key);
        }

        public static CharacterStyle IDItemOrNothing(CharacterStyles col, string key)
        {
            return (CharacterStyle)ItemFromCollection_ErrorMasked(col, key);
        }

        public static Document IDItemOrNothing(Documents col, string key)
        {
            return (Document)ItemFromCollection_ErrorMasked(col, key);
        }

        public static ObjectStyle IDItemOrNothing(ObjectStyles col, string key)
        {
            return (ObjectStyle)ItemFromCollection_ErrorMasked(col, key);
        }

        public static ParagraphStyle IDItemOrNothing(ParagraphStyles col, string key)
        {
            return (ParagraphStyle)ItemFromCollection_ErrorMasked(col, key);
        }

        private static Condition IDItemOrNothing(InDesign.Conditions col, string key)
        {
            return (Condition)ItemFromCollection_ErrorMasked(col, key);
        }

        public static StrokeStyle IDItemOrNothing(InDesign.StrokeStyles col, string key)
        {
            return (StrokeStyle)ItemFromCollection_ErrorMasked(col, key);
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        [DebuggerNonUserCode]
        public static object ItemFromCollection_ErrorMasked(object col, string key)
        {
            try
            {
                return IDO.ItemFromCollection(col, key);
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30475)
                    return null; // object does not exist
                throw;
            }
            catch (NullReferenceException)
            {
                key.LogParameters();
                col.LogObject();
                if (ErrorUtils.IsFirstTime())
                    Trace.Fail("Solve this null reference.");
                return null;
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static double UsableFrameHeight(IDTextFrame tf)
        {
            double[] tfGB = tf.IDGeometricBounds();

            return tfGB[2] - tfGB[0] - InSetSpacingTop(tf) - InSetSpacingBottom(tf) - FrameStrokeWeight(tf) * 2;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static double FrameStrokeWeight(IDTextFrame tf)
        {
            Document doc = IDParentUntilClassEncountered<Document>(tf);
            return UnitUtilities.ConvertUnits(tf.IDStrokeWeight(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits,
                2, doc);
        }
#endif

#if false // repeat: 011's IDUtilities holds these members (InsetSpacingTop/Bottom)
        public static double InSetSpacingTop(IDTextFrame tf)
        {
            return tf.TextFramePreferences.IDInsetSpacing()[0];
        }

        public static double InSetSpacingBottom(IDTextFrame tf)
        {
            return tf.TextFramePreferences.IDInsetSpacing()[2];
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        [DebuggerNonUserCode]
        public static Document GetActiveIdDoc()
        {
            try
            {
                if (PAGlobal.IDApp.Documents.Count == 0) return null;
                if (PAGlobal.IDApp.Documents.IDFirst().Visible)
                    return PAGlobal.IDApp.ActiveDocument;
                return PAGlobal.IDApp.Documents.Count == 1 ? null : PAGlobal.IDApp.ActiveDocument;
            }

            // This error happens if you run a script when InDesign has a modal dialog box open.
            catch (COMException e)
            {
                if (e.ErrorCode == 25348)
                {
                    return null;
                }
                throw;
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static IDTextFrame GetFrameByLabel(string name, Page pg, bool matchPartialName = true)
        {
            foreach (var tf in pg.TextFrames.IDToList())
            {
                if (matchPartialName)
                {
                    if (tf.Label.StartsWith(name, StringComparison.InvariantCultureIgnoreCase)) return tf;
                }
                else
                {
                    if (string.Equals(tf.Label, name, StringComparison.InvariantCultureIgnoreCase)) return tf;
                }
            }

            foreach (var group in pg.Groups.IDToList())
            {
                foreach (var tf in group.TextFrames.IDToList())
                {
                    if (matchPartialName)
                    {
                        if (tf.Label.StartsWith(name, StringComparison.InvariantCultureIgnoreCase)) return tf;
                    }
                    else
                    {
                        if (string.Equals(tf.Label, name, StringComparison.InvariantCultureIgnoreCase)) return tf;
                    }
                }
            }

            return null;
        }
#endif

        /// <summary> GetActivePicGrp()
        /// returns picture group object even when the text within has been selected.
        /// returns null if the app is not running or the selection is not a graphic.
        /// </summary>
        public static Group GetActivePicGrp()
        {
            object activeObj;
            try
            {
                if (IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0 && GetActiveIdDoc() != null && PAGlobal.IDApp.Selection != null)
                {
                    activeObj = PAGlobal.IDApp.Selection;
                }
                else return null;
            }
            catch (InvalidCastException)
            {
                // "Unable to cast object of type 'System.__ComObject' to type 'InDesign.Application'."
                return null;
            }
            catch (COMException e)
            {
                // "The document object model must be disconnected while the UI Language is changed."
                if (e.ErrorCode == 25350)
                {
                    return null;
                }
                if (e.ErrorCode == 25348)
                {
                    return null;
                }
                throw;
            }
            try
            {
                while (activeObj != null && !(activeObj is Group))
                {
                    switch (activeObj)
                    {
                        case Objects objs when objs.Count > 0:
                            activeObj = objs.FirstItem();
                            break;

                        case Objects objs when objs.Count == 0:
                            return null;

                        default:
                        {
                            activeObj = IDO.Parent(activeObj);
                            // you can't have groups without page or document parents
                            switch (activeObj)
                            {
                                case Page _:
                                case Document _:
                                    return null;
                            }

                            break;
                        }
                    }
                }
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30476)
                    return null;
                if (e.ErrorCode == unchecked((int)0x80131603))
                {
                    return null;
                }

                if (e.ErrorCode == unchecked((int)0x80010105))
                {
                    // "The server threw an exception."
                    return null;
                }
                throw;
            }
            catch (TargetException)
            {
                // "The object invoked has disconnected from its clients."
                return null;
            }

            return (Group)activeObj;
        }

        public static Group GetPicGrpFromImage(object activeObj)
        {
            if (PAGlobal.IDApp == null || PAGlobal.IDApp.Documents.Count == 0) return null;

            while (!(activeObj is Group))
            {
                switch (activeObj)
                {
                    case Objects objs when objs.Count > 0:
                        try
                        {
                            activeObj = objs.FirstItem();
                        }
                        catch (COMException e)
                        {
                            if (e.ErrorCode == 30476)
                                return null;

                            throw;
                        }
                        break;

                    case Objects objs when objs.Count == 0:
                        return null;

                    default:
                        {
                            activeObj = IDO.Parent(activeObj);
                            if (activeObj is Page || activeObj is Document)
                                return null;
                            break;
                        }
                }
            }

            return (Group) activeObj;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary>GetActivePicImage() returns rectangle object.
        /// returns null if the app is not running or the selection cannot be traced back to a rectangle.
        /// </summary>
        public static Rectangle GetActivePicImage()
        {
            object activeObj;
            try
            {
                if (IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0 && PAGlobal.IDApp.Selection != null)
                {
                    activeObj = PAGlobal.IDApp.Selection;
                }
                else return null;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 25350)
                {
                    return null;
                }
                throw;
            }
            // You can't have Rectangles without page or document parents.
            try
            {
                while (!(activeObj is Rectangle))
                {
                    switch (activeObj)
                    {
                        case Objects objs when objs.Count > 0:
                            activeObj = objs.FirstItem();
                            break;

                        case Objects objs when objs.Count == 0:
                            return null;

                        default:
                        {
                            activeObj = IDO.Parent(activeObj);
                            switch (activeObj)
                            {
                                case Page _:
                                case Document _:
                                    return null;
                            }

                            break;
                        }
                    }
                }
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30476)
                {
                    return null;
                }
                throw;
            } catch (TargetException)
            {
                // "The object invoked has disconnected from its clients."
                return null;
            }

            if (((Rectangle)activeObj).AllGraphics.Count == 0)
            {
                return null;
            }
            return (Rectangle)activeObj;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static idTextWrapModes MyTextWrapTypes(string twType)
        {
            if ((int)IDScriptVersion < 3)
            {
                switch (twType)
                {
                    case "idBoundingBoxTextWrap":
                        return idTextWrapModes.idBoundingBoxTextWrap;
                    case "idJumpObjectTextWrap":
                        return idTextWrapModes.idJumpObjectTextWrap;
                    case "idNone":
                        return idTextWrapModes.idNone;
                    default:
                        if (ErrorUtils.IsFirstTime())
                            Trace.Fail("Module1 2325");
                        return 0;
                }
            }
            switch (twType)
            {
                case "idBoundingBoxTextWrap":
                    return idTextWrapModes.idBoundingBoxTextWrap;
                case "idContour":
                    return idTextWrapModes.idContour;
                case "idJumpObjectTextWrap":
                    return idTextWrapModes.idJumpObjectTextWrap;
                case "idNextColumnTextWrap":
                    return idTextWrapModes.idNextColumnTextWrap;
                case "idNone":
                    return idTextWrapModes.idNone;
                default:
                    if (ErrorUtils.IsFirstTime())
                        Trace.Fail("Module1 2341");
                    return 0;
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary>
        /// Sets ActivePage and Selection to given page.
        /// </summary>
        public static void MySetActivePage(Page pg)
        {
            try
            {
                InvalidPADataException.CheckAndScoldForStoryEditor(PAGlobal.IDApp.ActiveWindow);
                
                if (PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage.Id != pg.Id)
                {
                    PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage = pg;
                }
                ActiveCacheUtilities.RecordActivePage(pg.Name);

                Page currentSelection = GetSelectedPage(IDParentUntilClassEncountered<Document>(pg));
                if (currentSelection == null || currentSelection.Id != pg.Id)
                {
                    if ((int)IDScriptVersion > 3)
                    {
                        pg.Select(idSelectionOptions.idReplaceWith);
                    }
                    else
                    {
                        PAGlobal.IDApp.IDActiveLayoutWindow().Selection = pg;
                    }
                }
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30621)
                {
                    throw new InvalidPADataException(
                        "This operation is being aborted because the active InDesign document changed.  Please don't make any changes in InDesign while Publishing Assistant is processing.",
                        Localizer.Str(
                            "This operation is being aborted because the active InDesign document changed.  Please don't make any changes in InDesign while Publishing Assistant is processing."));
                }
                if (e.ErrorCode == 30476)
                {
                    return;
                }
                throw;
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static void CreateNoteErrorColor(Document iddoc)
        {
            if (ItemFromCollection_ErrorMasked(iddoc.Colors, "Note Error") == null)
            {
                Color myColor = iddoc.Colors.Add();

                myColor.Name = "Note Error";
                myColor.Space = idColorSpace.idCMYK;
                myColor.ColorValue = new double[] { 0, 0, 100, 0 };
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static bool TextFrameIsEmpty(IDTextFrame tf)
        {
            if (tf == null) return true;

            if (tf.IDContents().Length > 0) return false;
            if (tf.Characters.Count == 0 && tf.Paragraphs.Count > 0 &&
                tf.Paragraphs.IDFirst().Characters.Count > 0 &&
                tf.Paragraphs.IDFirst().Characters.IDFirst().IDContents() == "\u0016")
            {
                return false;
            }

            return true;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        [DebuggerNonUserCode]
        private static double LineDescent_ErrorMasked(Line l)
        {
            double lineDescent = 0;
            try
            {
                lineDescent = (double)l.Descent;
            }
            catch (Exception)
            {
                // there may be no descent, or it is not measurable since the line is not visible
            }

            return lineDescent;
        }
#endif

        /// <summary> A line is visible if it has a parent text frame.
        /// </summary>
        public static bool LineIsVisible(Line l)
        {
            return MyParentTextFrame(l) != null;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        /// <summary> ExportStoryToFile
        /// </summary>
        public static bool ExportStoryToFile(Story story, string filename, bool convertHiddenNotes = false)
        {
            if (convertHiddenNotes)
            {
                UnhideConditionalText(story);
            }
            PAGlobal.IDApp.TaggedTextExportPreferences.CharacterSet =
                idTagTextExportCharacterSet.idUnicode;
            PAGlobal.IDApp.TaggedTextExportPreferences.TagForm = idTagTextForm.idVerbose;
            story.Export(idExportFormat.idTaggedText, filename, false, Type.Missing, Type.Missing, false);
            return true;
        }
#endif

        /// <summary> Export a textframe to string.
        /// </summary>
        /// <param name="textFrame">The textframe to export.</param>
        /// <returns>The textframe contents as a string.</returns>
        public static string ExportFrameToString(IDTextFrame textFrame)
        {
            // Get a temporary filename
            var tempTaggedTextFilename = Path.GetTempFileName();
            // Export the text to the temp file
            ExportStoryToFile(textFrame.ParentStory, tempTaggedTextFilename);
            // Read the whole temp file into a string
            var result = File.ReadAllText(tempTaggedTextFilename, Encoding.Unicode);
            // Delete the temp file
            File.Delete(tempTaggedTextFilename);

            return result;
        }

        public static bool IsPicture(object o)
        {
            return o is Image || o is PDF || o is EPS || o is PICT || o is ImportedPage;
        }

        public static Asset MoveAsset(Group grp, Library sourceLib, Library destLib)
        {
            // The group should be named the same as the asset.
            Asset destAsset = destLib.Store(grp);
            Asset sourceAsset = sourceLib.AssetGet(grp.Name);

            destAsset.Name = sourceAsset.Name;
            destAsset.Description = sourceAsset.Description;
            destAsset.Label = sourceAsset.Label;
            destAsset.ReferenceSet(sourceAsset.ReferenceGet());
            destAsset.StatusSet(sourceAsset.StatusGet());
            if (destAsset.StatusGet() == IDExtensionsForSBAssets.AssetStatusTypes.NoWarning)
                destAsset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NoStatus);
            destAsset.KeySet(sourceAsset.KeyGet());
            destAsset.TypeSet(sourceAsset.TypeGet());
            destAsset.IdentifyingTextSet(sourceAsset.IdentifyingTextGet());

            sourceAsset.Delete();

            return destAsset;
        }

        public static Asset MoveAsset(Asset asset, Library sourceLib, Library destLib)
        {
            var otherAsset = destLib.AssetGet(asset.KeyGet());
            if (otherAsset != null)
            {
                const string containsFormat = "\"{0}\" contains \"{1}\".";
                string kmessage =
                    string.Format(containsFormat, sourceLib.Name, asset.Name + asset.Description) + "\r\n\r\n" +
                    string.Format(containsFormat, destLib.Name, otherAsset.Name + otherAsset.Description) +
                    "\r\n\r\nThese conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries.";
                string localizedMessage =
                    string.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), sourceLib.Name, asset.Name + asset.Description) + "\r\n\r\n" +
                    string.Format(Localizer.Str("\"{0}\" contains \"{1}\"."), destLib.Name, otherAsset.Name + otherAsset.Description) + "\r\n\r\n" +
                    Localizer.Str(
                        "These conflict with each other. You should use Menu > Tools > Library Manager > Refresh Libraries.");
                throw new InvalidPADataException(kmessage, localizedMessage);
            }

            // Place the asset in the active document, then move it and delete the placed copy
            var grp = (Group)IDO.FirstItem(asset.PlaceAsset(PAGlobal.IDApp.ActiveDocument));

            var idLibAsset = MoveAsset(grp, sourceLib, destLib);

            grp.Delete();

            return idLibAsset;
        }

        public static void SetupEmptyCaptionParagraphStyle(Document idDoc)
        {
            var objectStyle = idDoc.ObjectStyles.IDItem(EMPTY_CAPTION_OBJECT_STYLE);
            if (objectStyle.AppliedParagraphStyle == null || objectStyle.IDAppliedParagraphStyle().Name !=
                EMPTY_CAPTION_PARAGRAPH_STYLE)
            {
                objectStyle.AppliedParagraphStyle = EMPTY_CAPTION_PARAGRAPH_STYLE;
                objectStyle.EnableParagraphStyle = true;
            }
        }

        public static void SetupHiddenCaptionParagraphStyle(Document idDoc)
        {
            var objectStyle = idDoc.ObjectStyles.IDItem(HIDDEN_CAPTION_OBJECT_STYLE);
            if (objectStyle.AppliedParagraphStyle == null || objectStyle.IDAppliedParagraphStyle().Name !=
                HIDDEN_CAPTION_PARAGRAPH_STYLE)
            {
                objectStyle.AppliedParagraphStyle = HIDDEN_CAPTION_PARAGRAPH_STYLE;
                objectStyle.EnableParagraphStyle = true;
            }
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static double[] MyGetGeometricBounds(IDTextFrame tf)
        {
            if (tf.Parent is Group group)
                return group.IDGeometricBounds();

            return tf.IDGeometricBounds();
        }
#endif

#if false // repeats: 011 IDUtilities.FramesAndAdjustments.cs holds the newer copies of these members (with the document preferences)
        public static bool ResetPara(Document idDoc, Paragraph idPara)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));

            var pp = new PAParagraph(idPara, props);
            return pp.ResetToDefaultValues();
        }

        public static bool ShrinkPage(Document idDoc, Page idPg)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));

            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }

            var pp = new PageParas(idPg, props, true);
            
            if (pp.Shrink(false, true) == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        public static bool ResetPage(Document idDoc, Page idPg)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            var pp = new PageParas(idPg, props, true);
            return pp.ResetToDefaultValues(false);
        }

        public static bool ExpandPage(Document idDoc, Page idPg)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));

            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }

            var pp = new PageParas(idPg, props, true);

            if (pp.Expand(true, 90) == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        public static bool ExpandPara(Document idDoc, Paragraph idSel)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }
            var pp = new PAParagraph(idSel.Paragraphs.IDFirst(), props);
            if (pp.ExpandOneLine() == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        public static bool ResetColHeight(Document idDoc, IDTextFrame idCol)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            var cp = new PAColumn(idCol, props);
            return cp.ResetColHeight();
        }

        public static bool ResetCol(Document idDoc, IDTextFrame idCol)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            var cp = new PAColumn(idCol, props);
            return cp.ResetToDefaultValues();
        }

        public static bool ExpandCol(Document idDoc, IDTextFrame idCol, bool onlyOneLine)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            var cp = new PAColumn(idCol, props);
            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }
            if (cp.Expand(false, onlyOneLine, false, true) == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        public static bool ShrinkCol(Document idDoc, IDTextFrame idCol, bool onlyOneLine)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));

            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }

            var cp = new PAColumn(idCol, props);
            if (cp.Shrink(false, onlyOneLine, true) == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        public static bool ShrinkPara(Document idDoc, Paragraph idPara)
        {
            var props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (props.AllowWordSpacing == false && props.AllowTracking == false && props.AllowGlyphScale == false)
            {
                return false;
            }
            var pp = new PAParagraph(idPara, props);
            if (pp.Shrink() == false)
            {
                UI.Beep();
                return false;
            }

            return true;
        }
#endif

        public static bool FigureInColumn(Group figureGrp, IDTextFrame tf)
        {
            double[] gbFigure = figureGrp.IDGeometricBounds();

            return GeometryUtilities.GbIntersection(tf.IDGeometricBounds(), gbFigure) != null;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static void SetFrameHeightToMinimumAllowedSize(IDTextFrame tf)
        {
            double[] distances = tf.IDGeometricBounds();
            distances[2] = distances[0] + 0.0000001;
            tf.GeometricBounds = distances;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        // 'Bottom Offset' in the 'Text Wrap' dialog is set to 1pt by default for rectangles containing a photo.
        public static void RemoveRectangleBottomOffset(Group grp)
        {
            for (var i = 1; i <= grp.AllPageItems.Count; i++)
            {
                object pageItem = grp.AllPageItems[i];

                if (IDO.AppliedObjectStyle(pageItem).Name == "ImageRectangle")
                {
                    double[] twOffset = MyTextWrapOffset(IDO.TextWrapPreferences(pageItem).TextWrapOffset);
                    if (twOffset[2] != 0)
                    {
                        twOffset[2] = 0;
                        IDO.TextWrapPreferences(pageItem).TextWrapOffset = twOffset;
                    }
                }
            }
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static void MySetGeometricBounds(IDTextFrame tf, double[] gb)
        {
            try
            {
                if (GetAutoSizingType_ErrorMasked(tf))
                {
                    // Auto-sizing overrides the geometry values, so the frame doesn't size as requested.
                    string frameName = tf.AppliedObjectStyle.Name;
                    if (string.IsNullOrWhiteSpace(frameName)) frameName = tf.Name;
                    if (string.IsNullOrWhiteSpace(frameName)) frameName = tf.Label;
                    var kmessage =
                        $"The \"{frameName}\" frame cannot be properly resized since it has auto-sizing turned on. Would you like Publishing Assistant to turn it off?";
                    var localizedMessage = string.Format(
                        Localizer.Str(
                            "The \"{0}\" frame cannot be properly resized since it has auto-sizing turned on. Would you like Publishing Assistant to turn it off?"),
                        frameName);
                    DialogResult answer = UI.TestableMessageBox(kmessage,
                        localizedMessage, Localizer.Str("Frame Sizing Problem"),
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error);
                    if (answer == DialogResult.Yes)
                    {
                        tf.TextFramePreferences.AutoSizingType = idAutoSizingTypeEnum.idOff;
                    }
                    else if (answer == DialogResult.No)
                    {
                        throw new QuietPACancel("The user chose not to turn off auto-sizing.", Localizer.Str("The operation cannot continue."));
                    }
                    else
                    {
                        throw new QuietPACancel("The user chose not to cancel the operation.", null);
                    }
                }

                Document iddoc = IDParentUntilClassEncountered<Document>(tf);
                var minHeightInPoints = 3d;
                var minHeight = UnitUtilities.ConvertUnits(minHeightInPoints,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, iddoc);

                // scales height up to OK size
                if (gb[2] <= gb[0] || MathUtilities.DoubleEquals(gb[0], gb[2], minHeight))
                {
                    gb[2] = gb[0] + minHeight;
                }

                if (tf.Parent is Group group)
                    group.GeometricBounds = gb;
                else
                    tf.GeometricBounds = gb;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 11270)
                {
                    // The height can't be adjusted; this is acceptable.
                    return;
                }
                throw;
            }
        }
#endif

        private static bool GetAutoSizingType_ErrorMasked(IDTextFrame tf)
        {
            if ((int)IDScriptVersion > 6)
            {
                try
                {
                    return tf.TextFramePreferences.AutoSizingType != idAutoSizingTypeEnum.idOff;
                }
                catch (COMException e)
                {
                    if (e.ErrorCode == unchecked((int)0x80020003))
                    {
                        // "Member not found"
                        Trace.Fail("IDUtilities.cs line 2838");
                        return false;
                    }
                    throw;
                }
            }
            return false;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static Paragraph GetFirstParagraphInStoryThatIsNotInAFrame(IDTextFrame tfintro)
        {
            Paragraphs paras = tfintro.ParentStory.Paragraphs;
            for (var i = 1; i <= paras.Count; i++)
            {
                Paragraph paragraph = paras.IDItem(i);
                if (MyParentTextFrame(paragraph) == null) return paragraph;
            }
            return null;
        }
#endif

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static bool EnoughRoomForTextUnderFrame(Page pg, IDTextFrame tf, double requiredAmount)
        {
            double lastVisibleBaseline = tf.IDGeometricBounds()[2];

            IDTextFrame tfnote = GetFrameByLabel("note", pg);
            if (tfnote == null)
            {
                throw new InvalidPADataException("The last page in your document doesn't have a note frame. You need to completely validate your document before you can append to it.",
                    Localizer.Str("The last page in your document doesn't have a note frame. You need to completely validate your document before you can append to it."));
            }

            // measure to the start of the note frame
            double autoSizeRange = tfnote.IDGeometricBounds()[0] - lastVisibleBaseline;

            return autoSizeRange >= requiredAmount;
        }
#endif

        public static double ParaLeading(Paragraph p)
        {
            double leading = Convert.ToDouble(p.Leading);

            if (leading == 1635019116) // auto leading
            {
                return p.IDPointSize() * (p.AutoLeading / 100.0);
            }

            return leading;
        }

        public static double ParaLeading(ParagraphStyle p)
        {
            double leading = Convert.ToDouble(p.Leading);

            // For auto leading, calculate the value by multiplying the size times the percentage.
            if (leading == 1635019116)
            {
                return p.IDPointSize() * (p.AutoLeading / 100.0);
            }

            return leading;
        }

#if false // repeat: 011's IDUtilities holds the newer copy of this member
        public static Document MyParentDocument(object o)
        {
            if (o is Document doc) return doc;

            object ob = IDO.Parent(o);
            while (!(ob is InDesign.Application))
            {
                if (ob is Document) break;

                ob = IDO.Parent(ob);
            }

            return ob as Document;
        }
#endif

        public static Page MyParentPage(object o)
        {
            Thread.Sleep(40);

            if ((int)IDScriptVersion > 3)
            {
                var tryPage = IDO.TryParentPage(o);
                if (tryPage.Item2)
                {
                    return tryPage.Item1;
                }

                if (o is Page page) return page;
                
                List<IDTextFrame> tfs = IDO.ParentTextFramesOrNull(o);
                if (tfs != null)
                {
                    if (tfs.Count == 0) return null;
                    return tfs.First().ParentPage;
                }

                Characters localTextPlusCharacter = IDO.CharactersOrNull(o);
                if (localTextPlusCharacter != null && localTextPlusCharacter.Count > 0)
                {
                    List<IDTextFrame> tfs2 = localTextPlusCharacter.IDFirst().IDParentTextFrames();
                    if (tfs2 != null && tfs2.Count == 0) return null;
                    if (tfs2 != null) return tfs2.First().ParentPage;
                }

                InsertionPoint selectedLocation = IDO.StoryOffsetOrNull(o);
                if (selectedLocation != null)
                {
                    return MyParentPage(selectedLocation);
                }

                if (o is InsertionPoint)
                {
                    return null;
                }
                o.LogObject();
                if (ErrorUtils.IsFirstTime())
                    Trace.Fail("IDUtilities 2313");
                return null;

            }
            if (o is Rectangle)
            {
                return IDO.ParentPage(o);
            }
            if (o is Group)
            {
                return (Page)IDO.Parent(o);
            }

            if (o is Image)
            {
                object memo = o;
                while (!(o is InDesign.Application))
                {
                    if (o is Page p) return p;

                    o = IDO.Parent(o);
                }

                o = memo;
                while (!(o is InDesign.Application))
                {
                    ErrorUtils.LogParameters("PAE-4744");
                    o.LogObject();
                    
                    if (o is Page page) return page;

                    o = IDO.Parent(o);
                }

                return null;
            }

            object tf = MyParentTextFrame(o);
            if (tf == null)
            {
                if (o is InsertionPoint insertionPoint)
                {
                    if (insertionPoint.Lines.Count > 0 && insertionPoint.Lines.IDFirst().IDParentTextFrames().Count == 0)
                        return null;

                    tf = insertionPoint.IDParentTextFrames().First().ParentPage;
                }
                else if (o is Page)
                {
                    return (Page) o;
                }
                else if (o is TextFrame || o is EndnoteTextFrame)
                {
                    var idtf = new IDTextFrame(o, false);
                    return (Page) idtf.Parent;
                }
                else if (o is TextStyleRange)
                {
                    return null;
                }
                else
                {
                    // the parents may not have a PageItems member
                    try
                    {
                        tf = IDO.Parent(o);
                    }
                    catch (MissingMemberException)
                    {
                        return null;
                    }
                }
            }

            Thread.Sleep(40);
            while (true)
            {
                if (tf is TextFrame || tf is EndnoteTextFrame)
                {
                    var idtf = new IDTextFrame(tf, false);
                    object parent = idtf.Parent;
                    if (parent is Group tfParentGroup) return (Page) tfParentGroup.Parent;
                    return (Page) parent;
                }

                if (tf is Page tfPage)
                {
                    return tfPage;
                }

                if (tf is Document)
                {
                    Trace.TraceWarning("No parent page found. Document found instead:");
                    o.LogObject();
                    return null;
                }

                if (tf is InDesign.Application)
                {
                    Trace.TraceWarning("No parent page found. Application found instead:");
                    o.LogObject();
                    if (ErrorUtils.IsFirstTime())
                        Trace.Fail("IDUtilities 2394");
                    return null;
                }

                tf = MyParentTextFrame(tf) ?? IDO.Parent(tf);
            }
        }

        /// <summary> Returns the overflow text from a frame.
        /// </summary>
        private static InDesign.Text OverflowText(IDTextFrame tf)
        {
            Story story = tf.ParentStory;
            InsertionPoint startInsertionPoint = tf.InsertionPoints.IDLast();
            InsertionPoint endInsertionPoint = story.InsertionPoints.IDLast();
            InDesign.Text overflowText = story.Texts.IDItemByRange(startInsertionPoint, endInsertionPoint).First();
            return overflowText;
        }

        public static bool OverflowTextIsImportant(IDTextFrame tf)
        {
            InDesign.Text overflowText = OverflowText(tf);
            if (overflowText.Characters.Count > 0)
            {
                if (overflowText.Characters.IDLast().IDAppliedParagraphStyle().Name == "intro rule")
                    return true;
                if (overflowText.IDContents().Trim().Length > 0)
                    return true;
            }
            // look at the last table in the frame if its cells have any content
            if (tf.Tables.Count == 0)
                return false;

            if (tf.Tables.IDLast().StoryOffset.Index < tf.InsertionPoints.IDItem(tf.InsertionPoints.Count - 1).Index)
                return false;

            foreach (Cell c in ListUtilities.ListReverse(tf.Tables.IDLast().Cells.IDToList()))
            {
                if (c.Characters.Count > 0)
                {
                    if (!InOverflow(c.Characters.IDLast()))
                        return false;
                    if (c.IDContents().Trim().Length > 0)
                        return true;
                }
            }

            return false;
        }

        public static object GetMasterPageItem(Page pg, string label, bool partialMatchOK = false)
        {
            MasterSpread ms = pg.IDAppliedMaster();

            Page msPg = null;
            for (var i = 1; i <= ms.Pages.Count; i++)
            {
                msPg = ms.Pages.IDItem(i);
                if (pg.Side == msPg.Side) break;
            }

            if (msPg == null)
                return null;
            for (var i = 1; i <= msPg.PageItems.Count; i++)
            {
                object obj = msPg.PageItems[i];
                string mspgLabel = IDO.Label(obj);
                if (partialMatchOK)
                {
                    if (mspgLabel.Length > label.Length && mspgLabel.Substring(0, label.Length).Equals(label, StringComparison.OrdinalIgnoreCase)) return obj;
                }
                else
                {
                    if (mspgLabel.Equals(label, StringComparison.OrdinalIgnoreCase)) return obj;
                }
            }

            return null;
        }

        public static void AdjustGbLeftRightMargins(Page pg, double[] gb, bool docIsRTL)
        {
            if (pg.Side == idPageSideOptions.idRightHand)
            {
                if (docIsRTL && gb[1] >= pg.IDBounds()[1])
                {
                    gb[1] = pg.IDBounds()[1] + pg.MarginPreferences.IDLeft();
                    gb[3] = pg.IDBounds()[3] - pg.MarginPreferences.IDRight();
                }
                else
                {
                    gb[1] = pg.MarginPreferences.IDLeft();
                    gb[3] = pg.IDBounds()[3] - pg.IDBounds()[1] - pg.MarginPreferences.IDRight();
                }
            }
            else
            {
                gb[1] = pg.MarginPreferences.IDRight();
                gb[3] = pg.IDBounds()[3] - pg.MarginPreferences.IDLeft();
            }
        }

        public static int ParaMaxKeepTogetherLines(Paragraph p)
        {
            return p.KeepFirstLines + (p.KeepLastLines - 1);
        }

        public static bool FrameIsFull(IDTextFrame tf, double defaultLeadingInRulerUnits)
        {
            if (!tf.Overflows) return true;

            var tfWasBottom = tf.TextFramePreferences.VerticalJustification == idVerticalJustification.idBottomAlign;
            if (tfWasBottom) tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign;
            Document doc = IDParentUntilClassEncountered<Document>(tf);

            double frameCapacity = tf.TextFramePreferences.TextColumnCount == 2 ? UsableFrameHeight(tf) * 2 : UsableFrameHeight(tf);

            WaitForFrameToSettle(tf);

            double lastTextBaseline = 0;
            Line lastNonemptyLine = null;
            var firstBaseline = tf.IDGeometricBounds()[0] + InsetSpacingTop(tf);
            if (tf.Lines.Count > 0 && LineIsVisible(tf.Lines.IDFirst()))
            {
                lastNonemptyLine = tf.Lines.IDLast();
                if (!LineIsVisible(lastNonemptyLine))
                    lastNonemptyLine = tf.Lines.IDPrevious(lastNonemptyLine);

                lastTextBaseline = lastNonemptyLine.IDBaseline() + lastNonemptyLine.IDDescent() - firstBaseline;
            }

            try
            {
                var remainingVerticalRoom = frameCapacity - lastTextBaseline;

                // Add the descent of the last line in the body.
                double lastlineDescent = LineDescent_ErrorMasked(lastNonemptyLine);

                if (remainingVerticalRoom < defaultLeadingInRulerUnits + lastlineDescent) return true;


                if (lastNonemptyLine != null)
                {
                    var anotherLineFollows = 0.0;
                    Paragraph lastPara = lastNonemptyLine.Paragraphs.IDFirst();
                    if (lastNonemptyLine.Index != lastPara.Lines.IDLast().Index)
                    {
                        var linesFollowing = 1; // 1 means the line immediately following
                        Line nextline = lastPara.Lines.IDNext(lastNonemptyLine);
                        anotherLineFollows += UnitUtilities.ConvertUnits(
                            nextline.IDAutoLeading(),
                            MeasuringUnits.MuPoints,
                            MeasuringUnits.MuRulerUnits,
                            2,
                            doc);
                        while (nextline.Index < lastPara.Lines.IDLast().Index)
                        {
                            nextline = lastPara.Lines.IDNext(nextline);
                            linesFollowing += 1;
                            anotherLineFollows += UnitUtilities.ConvertUnits(
                                nextline.IDAutoLeading(),
                                MeasuringUnits.MuPoints,
                                MeasuringUnits.MuRulerUnits,
                                2,
                                doc);
                        }

                        if (lastPara.KeepAllLinesTogether || lastPara.KeepLastLines >= linesFollowing)
                        {
                            if (anotherLineFollows > remainingVerticalRoom) return true;
                        }
                    }

                    if (lastPara.KeepWithNext > 0 && lastPara.Index != tf.ParentStory.Paragraphs.IDLast().Index)
                    {
                        Paragraph nextPara = tf.ParentStory.Paragraphs.IDNext(lastPara);
                        for (var i = 1; i <= nextPara.Lines.Count; i++)
                        {
                            Line localNextLine = nextPara.Lines.IDItem(i);
                            anotherLineFollows += UnitUtilities.ConvertUnits(
                                localNextLine.IDAutoLeading(),
                                MeasuringUnits.MuPoints,
                                MeasuringUnits.MuRulerUnits,
                                2,
                                doc);
                        }

                        if (anotherLineFollows > remainingVerticalRoom) return true;
                    }
                }

                return remainingVerticalRoom < defaultLeadingInRulerUnits;
            }
            finally
            {
                if (tfWasBottom) tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idBottomAlign;
            }
        }

        public static object MyRectanglePlace(Rectangle r, string fileName)
        {
            try
            {
                if ((int)IDScriptVersion > 1)
                {
                    object iObject = IDO.FirstItem(r.Place(fileName, false));
                    if (iObject is Story)
                    {
                        string kmessage =
                            $"{fileName} does not contain a figure; it contains text. Try downloading it again.";
                        string localizedMessage =
                            string.Format(
                                Localizer.Str(
                                    "{0} does not contain a figure; it contains text. Try downloading it again."),
                                fileName);
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }
                    return iObject;
                }

                return r.Place(fileName, false);
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 10753 || e.ErrorCode == 37382)
                {
                    string kmessage =
                        $"InDesign could not read {fileName}. Try opening and saving it with a graphics editor. If this is a TIFF file it should not be compressed.";
                    string localizedMessage =
                        string.Format(
                            Localizer
                                .Str("InDesign could not read {0}. Try opening and saving it with a graphics editor. If this is a TIFF file it should not be compressed."),
                            fileName);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }
                if (e.ErrorCode == 5890)
                {
                    string kmessage =
                        $"InDesign could not read {fileName}. The image may be damaged or incompatible. Try saving the image with different settings.";
                    string localizedMessage =
                        string.Format(
                            Localizer.Str(
                                "InDesign could not read {0}. The image may be damaged or incompatible. Try saving the image with different settings."),
                            fileName);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }
                if (e.ErrorCode == 29441)
                {
                    throw new InvalidPADataException("InDesign tried to place " + fileName +
                                                     " but doesn't know how to place a file of this type.",
                        string.Format(
                            Localizer.Str(
                                "InDesign tried to place {0} but doesn't know how to place a file of this type."),
                            fileName));
                }

                if (e.ErrorCode == 29442 &&
                    fileName.EndsWith(IDUtilities.ID_DOCUMENT_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                {
                    throw new InvalidPADataException("InDesign tried to place " + fileName +
                                                     " but it might be corrupted or it might be from a later version of InDesign.",
                        string.Format(
                            Localizer.Str(
                                "InDesign tried to place {0} but it might be corrupted or it might be from a later version of InDesign."),
                            fileName));
                }
                if (e.ErrorCode == 2)
                {
                    throw new QuietPACancel("The user cancelled the operation.", null);
                }

                fileName.LogParameters();
                throw;
            }
        }

        public static Story MyTextFramePlace(IDTextFrame tf, string fileName)
        {
            object tfResult = null;
            try
            {
                tfResult = MyTextFramePlace_ErrorMasked(tf, fileName);
            }
            catch (COMException e)
            {
                if (e.ErrorCode == unchecked((int)0x80010105))
                {
                    string kmessage =
                        $"There was a syntax error importing \"{fileName}\". Check your changes.txt and finalChanges.txt. {fileName} = {File.ReadAllText(fileName)}";
                    string localizedMessage =
                        string.Format(
                            Localizer.Str(
                                "There was a syntax error importing \"{0}\". Check your changes.txt and finalChanges.txt."),
                            fileName);
                    throw new PlaceException(kmessage, localizedMessage);
                }
            }

            WaitWhileInModalState();

            // Text frames are not always recognized immediately.
            System.Windows.Forms.Application.DoEvents();

            Story tfStory;
            if (tfResult is Story story)
            {
                tfStory = story;
            }
            else if (IDO.FirstItem(tfResult) is Story objectAsStory)
            {
                tfStory = objectAsStory;
            }
            else
            {
                throw new InvalidPADataException(
                    "The result of placing this file was not an InDesign Story. Maybe there is a problem with your finalChanges.txt?",
                    Localizer.Str("The result of placing this file was not an InDesign Story. Maybe there is a problem with your finalChanges.txt?"));
            }

            tfStory.TrackChanges = true;

            return tfStory;
        }

        private static void WaitWhileInModalState()
        {
            // The InDesign object model doesn't have a native way to check if a modal dialog is open.
            if (PADeveloper.IsDeveloper)
            {
                while (PAGlobal.IDApp.ModalState)
                {
                    Thread.Sleep(500);
                    PAGlobal.CheckCancel();
                }
            }
        }

        [DebuggerNonUserCode]
        private static object MyTextFramePlace_ErrorMasked(IDTextFrame tf, string fileName)
        {
            var tries = 0;
            var sleepTime = 100;
            while (true)
            {
                try
                {
                    return tf.Place(fileName);
                }
                catch (COMException e)
                {
                    var localizedMessage = string.Format(Localizer.Str("There was a problem importing {0} into a frame."), fileName);

                    ThrowPlaceException(e, fileName, localizedMessage);

                    if (e.ErrorCode == 11265)
                    {
                        string kmessage =
                            $"There is a problem with the \"{tf.Label}\" frame on page {MyParentPage(tf).Name}. Maybe it is on the pasteboard.";
                        string localizedMessage1 =
                            string.Format(
                                Localizer.Str(
                                    "There is a problem with the \"{0}\" frame on page {1}. Maybe it is on the pasteboard."),
                                tf.Label, MyParentPage(tf).Name);
                        throw new InvalidPADataException(kmessage, localizedMessage1);
                    }
                    if (e.ErrorCode != 29446)
                    {
                        throw;
                    }
                    Trace.TraceError("There was a problem with filename = {0}", fileName);
                    if (tries == 7)
                    {
                        if (File.Exists(fileName))
                        {
                            var fileStuff = "";
                            PtxUtils.ErrorUtils.IgnoreErrors("This is debugging code and throwing exceptions is unhelpful.",
                                () => fileStuff = File.ReadAllText(fileName, Encoding.Unicode), true);
                            Trace.TraceInformation("### {0} contains {1} bytes of data.", fileName,
                                fileStuff.Length);
                        }
                        else
                        {
                            Trace.TraceInformation("### {0} does not exist.", fileName);
                        }
                        throw;
                    }
                    e.LogException();
                }
                Thread.Sleep(sleepTime);
                sleepTime *= 2;
                sleepTime = Math.Max(sleepTime, 2500);
                tries++;
            }
        }

        private static void ThrowPlaceException(COMException e, string fileName, string localizedMessage)
        {
            if (e.ErrorCode == 29442)
            {
               throw new PlaceException($"~~~ There was a problem importing {fileName}.  {fileName} = {File.ReadAllText(fileName)}", localizedMessage);
            }
        }

        public static Story MyPagePlace(Page page, string fileName, double[] placePoint, object destinationLayer = null, bool showingOptions = false, bool autoFlowing = false)
        {
            object img;

            var tries = 0;
            var sleepTime = 100;
            while (true)
            {
                try
                {
                    if (destinationLayer == null)
                    {
                        // This optional argument forces InDesign to use the default layer
                        img = page.Place(fileName, placePoint, Type.Missing, showingOptions, autoFlowing);
                    }
                    else
                    {
                        img = page.Place(fileName, placePoint, destinationLayer, showingOptions, autoFlowing);
                    }
                    break;
                }
                catch (COMException e)
                {
                    string localizedMessage = string.Format(Localizer.Str("There was a problem importing {0} into a page."), fileName);
                    string kmessage = string.Format("There was a problem importing {0} into a page.", fileName);

                    ThrowPlaceException(e, fileName, localizedMessage);

                    if (e.ErrorCode == unchecked((int)0x800706BE))
                    {
                        kmessage += "\r\nThere may be a problem with your changes.txt, finalChanges.txt, current.txt, PA stylesheet, or PA template. You can try removing them, or removing recently added lines from them, to see if the problem goes away.";
                        localizedMessage += "\r\n" + Localizer.Str("There may be a problem with your changes.txt, finalChanges.txt, current.txt, PA stylesheet, or PA template. You can try removing them, or removing recently added lines from them, to see if the problem goes away.");
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }
                    if (e.ErrorCode != 29446)
                    {
                        throw;
                    }
                    Trace.TraceError("There was a problem with filename = {0}", fileName);
                    if (tries == 7)
                    {
                        throw;
                    }
                    e.LogException();
                }
                Thread.Sleep(sleepTime);
                sleepTime *= 2;
                sleepTime = Math.Max(sleepTime, 2500);
                tries++;
            }

            IDBugFixUtilities.FixCS6CrashIssue(page);

            Story story;
            if (img is Story image)
            {
                story = image;
            }
            else if (IDO.FirstItem(img) is Story storyImage)
            {
                story = storyImage;
            }
            else
            {
                throw new Exception("The place result did not return a story.");
            }

            story.TrackChanges = true;

            if (story.Paragraphs.Count == 0)
            {
                string localizedMessage = string.Format(Localizer.Str("There was a problem importing {0} into a page."), fileName);
                throw new InvalidPADataException(string.Format("There was a problem importing {0} into a page.", fileName), localizedMessage);
            }

            IDTextFrame tf = MyParentTextFrame(story.Paragraphs.IDFirst());
            if (PAGlobal.IDVersion.IDRegion == IDRegions.ME && (int)PAGlobal.IDVersion.IDRelease >= 6 &&
                IDO.DocumentPreferences(story.Parent).PageBinding == idPageBindingOptions.idLeftToRight)
            {
                // Make sure the placed frame starts at the place point; the rest flows into a new frame.
                double[] gb = tf.IDGeometricBounds();
                double[] originalGb = tf.IDGeometricBounds();
                if (!MathUtilities.PrettyDarnClose(gb[1], placePoint[0]))
                {
                    double width = gb[3] - gb[1];
                    gb[1] = placePoint[0];
                    gb[3] = gb[1] + width;
                    tf.GeometricBounds = gb;
                    IDTextFrame newFrame = page.TextFrames.IDAdd();
                    newFrame.GeometricBounds = originalGb;
                    tf.NextTextFrame = newFrame;
                }
            }

            return story;
        }

        public static void WaitForDocToSettle(Document idDocument)
        {
            WaitForPageToSettle(idDocument.Pages.IDLast());
        }

        public static void WaitForPageToSettle(Page pg)
        {
            foreach (var tf in pg.TextFrames.IDToList())
            {
                WaitForFrameToSettle(tf);
            }
        }

        public static void WaitForFrameToSettle(IDTextFrame tf)
        {
            System.Windows.Forms.Application.DoEvents();
            if (tf.IDContents() != "")
            {
                try
                {
                    object unused = tf.Lines.IDLast().Baseline;
                }
                catch (COMException e)
                {
                    if (e.ErrorCode != 30615)
                    {
                        throw;
                    }
                }
            }
            System.Windows.Forms.Application.DoEvents();
        }

        public static void TellUserColsAreNotBalanced(Document idDoc, Page page)
        {
            var kmessage = $"The columns are not balanced on page \"{page.Name}\".";
            var localizedMessage = string.Format(Localizer.Str("The columns are not balanced on page \"{0}\"."), page.Name);
            if (PAGlobal.AppSettings.AutoColumnBalance == false)
            {
                localizedMessage += "\r\n\r\n" + Localizer.Str("You have turned off automatic column balancing. You could turn it on or balance the pages yourself.");
                kmessage += "\r\n\r\nYou have turned off automatic column balancing. You could turn it on or balance the pages yourself.";
            }
            if (PAGlobal.IgnoreProblems == false)
            {
                UI.Beep();
                UI.TestableMessageBox(
                    kmessage,
                    localizedMessage,
                    Localizer.Str("Publishing Assistant"),
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                RecordIgnoredProblem(idDoc.Name, page, localizedMessage);
            }
        }

        public static void RecordIgnoredProblem(string docName, Page pg = null, string s = "", bool initialize = false, string jobName = "")
        {
            // A text log that itemizes the issues that were ignored while running.
            var pgName = pg is null ? "" : pg.Name;
            string filePath = Path.Combine(ScrTextCollection.SettingsDirectory, "IgnoredProblemsLog.txt");
            if (initialize)
            {
                File.AppendAllText(filePath, "\r\n\r\n", Encoding.UTF8);
                jobName = StringUtilities.Left(jobName, jobName.ToLowerInvariant().IndexOf(ID_BOOK_FILE_EXTENSION, StringComparison.Ordinal) - 1);
                File.AppendAllText(filePath, $"Ignored Problems Log: {jobName} - {DateTime.Now}");
            }
            else
            {
                File.AppendAllText(filePath, "\r\n* " + docName + " p" + pgName + ": " + s, Encoding.UTF8);
                PAGlobal.IgnoreProblemsReportWrittenTo = true;
            }
        }

        public static void MyApplyParagraphStyle(Paragraph p, ParagraphStyle style, bool clearingOverrides = true)
        {
            if ((int)IDScriptVersion < 2)
            {
                IDO.ApplyStyle(p, style, clearingOverrides);
            }
            else
            {
                p.ApplyParagraphStyle(style, clearingOverrides);
            }
        }

        public static void MyApplyCharacterStyle(object o, CharacterStyle style)
        {
            if ((int)IDScriptVersion < 3)
            {
                IDO.ApplyStyle(o, style, true);
            }
            else
            {
                IDO.ApplyCharacterStyle(o, style);
            }
        }

        public static bool ApplyObjectStyleToObject(Document idDoc, object obj, string styleName, bool clearOverrides = false, bool clearOverridesThruRootStyle = false, bool forceApply = false)
        {
            var newObjStyleCreated = false;
            if (!string.Equals(IDO.AppliedObjectStyle(obj).Name, styleName, StringComparison.InvariantCultureIgnoreCase) || forceApply)
            {
                ObjectStyle objStyle = IDItemOrNothing(idDoc.ObjectStyles, styleName);
                if (objStyle == null)
                {
                    objStyle = CreateNewObjectStyle(styleName, idDoc);
                    newObjStyleCreated = true;
                }
                ApplyObjectStyleToObject(idDoc, obj, objStyle, true, clearOverridesThruRootStyle, forceApply);
            }
            return newObjStyleCreated;
        }

        public static bool ApplyObjectStyleToObjectKeepingBottom(Document idDoc, IDTextFrame tf, string styleName, bool clearOverrides = false, bool clearOverridesThruRootStyle = false, bool forceApply = false)
        {
            var originalGb = tf.IDGeometricBounds();
            bool newObjStyleCreated = ApplyObjectStyleToObject(idDoc, tf, styleName, clearOverrides, clearOverridesThruRootStyle, forceApply);
            double[] newGb = tf.IDGeometricBounds();

            // Preserve bottom edge position if it was moved
            if (originalGb[2] != newGb[2])
            {
                newGb[0] -= (newGb[2] - originalGb[2]);
                newGb[2] = originalGb[2];
                tf.GeometricBounds = newGb;
            }

            return newObjStyleCreated;
        }

        public static void ApplyObjectStyleToObject(Document idDoc, object obj, ObjectStyle objStyle, bool clearOverrides = false, bool clearOverridesThruRootStyle = false, bool forceApply = false)
        {
            if (!string.Equals(IDO.AppliedObjectStyle(obj).Name, objStyle.Name, StringComparison.InvariantCultureIgnoreCase) || forceApply)
            {
                var tf = new IDTextFrame(obj, true);
                if (tf.IsValid)
                {
                    double[] gb = tf.IDGeometricBounds();
                    double frameHeight = gb[2] - gb[0];

                    // Handle case where text frame will have negative height after the object style is applied
                    double[] insetSpacing = objStyle.TextFramePreferences.IDInsetSpacing();
                    var totalInsetSpacing = insetSpacing[0] + insetSpacing[2];
                    if (totalInsetSpacing > frameHeight)
                    {
                        var minHeightInPoints = 3d;
                        var minHeight = UnitUtilities.ConvertUnits(minHeightInPoints,
                            MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
                        gb[2] = gb[0] + minHeight + totalInsetSpacing;
                        MySetGeometricBounds(tf, gb);
                    }
                }

                IDO.ApplyObjectStyle(obj, objStyle, true, clearOverridesThruRootStyle);
            }

            if (clearOverrides)
            {
                IDBugFixUtilities.FixTextFrameApplyObjectStyleWithOverridesBug(obj, idDoc);
            }
        }

        public static ParagraphStyle EnsureParagraphStyleExists(string styleName, Document idDoc, string sourceStyleName)
        {
            try
            {
                ParagraphStyle ps = IDItemOrNothing(idDoc.ParagraphStyles, styleName);
                if (ps == null)
                {
                    ParagraphStyle style = IDItemOrNothing(idDoc.ParagraphStyles, sourceStyleName);
                    if (style == null)
                    {
                        string kmessage = $"The paragraph style \"{sourceStyleName}\" is missing from your document.";
                        string localizedMessage =
                            string.Format(
                                Localizer.Str(
                                    "The paragraph style \"{0}\" is missing from your document."),
                                sourceStyleName);
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }

                    ps = idDoc.ParagraphStyles.Add();
                    ps.Name = styleName;
                    ps.BasedOn = style;
                }
                return ps;
            }
            catch (COMException e)
            {
                e.LogException();
                if (e.ErrorCode == 517)
                {
                    // "An object of this type already exists."
                    ErrorUtils.LogParameters("styleName", styleName, "sourceStyleName", sourceStyleName);

                    idDoc.ParagraphStyles.LogObject();
                    foreach (ParagraphStyle ps in idDoc.ParagraphStyles.IDToList())
                    {
                        var name = ps.Name;
                        ErrorUtils.LogParameters("name", name, "styleName", styleName, "name == styleName", name == styleName);

                        if (ps.Name == styleName)
                        {
                            ErrorUtils.FirstTimeTraceFail("IDUtilities 3878");
                            return ps;
                        }
                    }
                }
                throw;
            }
        }

        public static CharacterStyle EnsureCharacterStyleExists(string styleName, Document idDoc, string parentParaStyle)
        {
            CharacterStyle charStyle = IDItemOrNothing(idDoc.CharacterStyles, styleName);
            if (charStyle == null)
            {
                charStyle = idDoc.CharacterStyles.Add();
                if (!string.IsNullOrEmpty(parentParaStyle))
                {
                    ParagraphStyle paraStyle = IDItemOrNothing(idDoc.ParagraphStyles, parentParaStyle);
                    if (paraStyle == null)
                    {
                        throw new InvalidPADataException($"The \"{parentParaStyle}\" paragraph style is missing. You can create your document again.",
                            string.Format(Localizer.Str("The \"{0}\" paragraph style is missing. You can create your document again."), parentParaStyle));
                    }

                    charStyle.AppliedFont = paraStyle.AppliedFont;
                }

                charStyle.Name = styleName;
            }
            return charStyle;
        }

        public static bool ParaStyleExists(string styleName, Document idDoc)
        {
            ParagraphStyle ps = IDItemOrNothing(idDoc.ParagraphStyles, styleName);
            return ps != null;
        }

        private static bool CharStyleExists(string styleName, Document idDoc)
        {
            CharacterStyle cs = IDItemOrNothing(idDoc.CharacterStyles, styleName);
            return cs != null;
        }

        /// <summary>
        /// This function can either take an open document to get the book file, or a book file spec for a document that isn't open.
        /// Supply at least one of the parameters!
        /// </summary>
        public static Book GetInDesignBook(Document idDoc, string fileSpec = "")
        {
            var projName = "";
            var jobName = "";
            var bookDir = "";
            var inDesignFolder = Path.DirectorySeparatorChar + "InDesign";

            if (idDoc != null)
            {
                string docPath = idDoc.FullName;

                if (!string.IsNullOrWhiteSpace(PAGlobal.P7SettingsFolder) && docPath.StartsWith(PAGlobal.P7SettingsFolder, StringComparison.Ordinal))
                {
                    var kmessage = $"The open document ({docPath}) is located in Paratext 7 folder.";
                    var localizedMessage = string.Format(Localizer.Str("The open document ({0}) is located in Paratext 7 folder."), docPath);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }
                if (!docPath.StartsWith(ScrTextCollection.SettingsDirectory, StringComparison.CurrentCultureIgnoreCase))
                {
                    var kmessage = $"The open document ({docPath}) is not located in a Paratext project folder.";
                    var localizedMessage = string.Format(Localizer.Str("The open document ({0}) is not located in a Paratext project folder."), docPath);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }

                if (!docPath.ToLowerInvariant().Contains(inDesignFolder.ToLowerInvariant()))
                {
                    if (docPath.ToUpperInvariant().Contains(Path.DirectorySeparatorChar + "PA7" + Path.DirectorySeparatorChar))
                    {
                        var kmessage = $"The open document ({docPath}) is a Publishing Assistant 7.x document.";
                        var localizedMessage = string.Format(Localizer.Str("The open document ({0}) is a Publishing Assistant 7.x document."), docPath);
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }
                    else
                    {
                        var kmessage = $"The open document ({docPath}) is not located in a Publishing Assistant job folder.";
                        var localizedMessage = string.Format(
                            Localizer.Str("The open document ({0}) is not located in a Publishing Assistant job folder."),
                            docPath);
                        throw new InvalidPADataException(kmessage, localizedMessage);
                    }
                }

                projName = PathUtilities.ProjectNameFromPath(docPath);

                if (!File.Exists(Path.Combine(PathUtilities.GetProjectPath(projName), "Settings.xml")))
                {
                    var kmessage = $"The open document ({docPath}) is not located in a Paratext project folder.";
                    var localizedMessage = string.Format(Localizer.Str("The open document ({0}) is not located in a Paratext project folder."), docPath);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }

                // figure out which job this idDoc is for
                jobName = PathUtilities.JobNameFromPath(docPath);

                bookDir = Path.Combine(ScrTextCollection.SettingsDirectory, projName, "InDesign", jobName);

                if (!File.Exists(PathUtilities.GetJobSpecsFile(bookDir, false)) && !File.Exists(Path.Combine(bookDir, "JobSpecs.ini")))
                {
                    var kmessage = $"The open document ({docPath}) is not located in a Publishing Assistant job folder.";
                    var localizedMessage = string.Format(Localizer.Str("The open document ({0}) is not located in a Publishing Assistant job folder."), docPath);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }

                // see if this document is in a subfolder of the job folder
                if (docPath.Substring(bookDir.Length + 1).Contains(Path.DirectorySeparatorChar.ToString()))
                {
                    var kmessage = $"The open document ({docPath}) is located in a sub-folder of a Publishing Assistant job folder.";
                    var localizedMessage =  string.Format(Localizer.Str("The open document ({0}) is located in a sub-folder of a Publishing Assistant job folder."), docPath);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }
            }

            string inDesignBookFilespec;
            if (fileSpec != "")
            {
                inDesignBookFilespec = fileSpec;
            }
            else
            {
                inDesignBookFilespec = Path.Combine(bookDir, jobName + IDUtilities.ID_BOOK_FILE_EXTENSION);
            }

            if (!File.Exists(inDesignBookFilespec))
            {
                if (idDoc == null)
                {
                    string kmessage = string.Format("The InDesign book \"{0}\" does not exist.", inDesignBookFilespec);
                    string localizedMessage = string.Format(Localizer.Str("The InDesign book \"{0}\" does not exist."), inDesignBookFilespec);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }

                var errorMsgInDesignBookFilespec = StringUtilities.Left(inDesignBookFilespec, inDesignBookFilespec.IndexOf(inDesignFolder, StringComparison.CurrentCultureIgnoreCase)) + inDesignFolder + Path.DirectorySeparatorChar + PathUtilities.JobNameFromPath(inDesignBookFilespec) + IDUtilities.ID_BOOK_FILE_EXTENSION;
                if (!File.Exists(errorMsgInDesignBookFilespec))
                {
                    string kmessage = string.Format("The InDesign book \"{0}\" does not exist. Check to make sure that the book and the document \"{1}\" are in the correct locations.", inDesignBookFilespec, idDoc.FullName);
                    string localizedMessage = string.Format(Localizer.Str("The InDesign book \"{0}\" does not exist. Check to make sure that the book and the document \"{1}\" are in the correct locations."), inDesignBookFilespec, idDoc.FullName);
                    throw new InvalidPADataException(kmessage, localizedMessage);
                }

                inDesignBookFilespec = errorMsgInDesignBookFilespec;
            }

            for (var i = 1; i <= PAGlobal.IDApp.Books.Count; i++)
            {
                Book bk = PAGlobal.IDApp.Books.IDItem(i);
                if (bk.FullName.Equals(inDesignBookFilespec, StringComparison.CurrentCultureIgnoreCase))
                {
                    return bk;
                }
            }

            try
            {
                Book result = PAGlobal.IDApp.IDOpenBook(inDesignBookFilespec);
                return result;
            }
            catch (COMException)
            {
                string kmessage = string.Format("Can't open {0} as the book file. Maybe it is corrupted or from another version of InDesign.", inDesignBookFilespec);
                string localizedMessage = string.Format(Localizer.Str("Can't open {0} as the book file. Maybe it is corrupted or from another version of InDesign."), inDesignBookFilespec);
                throw new InvalidPADataException(kmessage, localizedMessage);
            }
        }

        public static idTextWrapModes MyGetTextWrapType(object o)
        {
            if ((int)IDScriptVersion < 3)
            {
                return IDO.TextWrapType(IDO.TextWrapPreferences(o));
            }
            return IDO.TextWrapPreferences(o).TextWrapMode;
        }

        public static void MySetTextWrapType(object o, string twtype)
        {
            idTextWrapModes tw = MyTextWrapTypes(twtype);
            MySetTextWrapType(o, tw);
        }

        public static void MySetTextWrapType(object o, idTextWrapModes tw)
        {
            if ((int)IDScriptVersion < 3)
            {
                IDO.SetTextWrapType(IDO.TextWrapPreferences(o), tw);
            }
            else
            {
                IDO.TextWrapPreferences(o).TextWrapMode = tw;
            }
        }

        /// <summary> Add the place holder code to the document tf.parentstory.contents.
        /// </summary>
        /// <param name="job">The object containing the Paratext Job definition.</param>
        /// <param name="tf">The object containing the text frame in which the header or footer is found.</param>
        /// <param name="text">The chapter number, etc</param>
        /// <param name="isHeader">A bool indicating whether the header or footer is needed</param>
        /// <param name="page">The page that the header or footer is being applied to.  Used to determine even or odd.</param>
        /// <param name="paraStyle">The paragraph style to use.</param>
        /// <remarks>
        /// The content is imported as text with codes on the page and then the stylesheet is applied.
        /// </remarks>
        public static void MapAndPlaceHeaderFooter(Job job, IDTextFrame tf, string text, bool isHeader, Page page, string paraStyle = "")
        {
            // Clear out contents to prevent formatting the place holder codes in the styles specified in the stylesheet.
            tf.ParentStory.Contents = "";

            var headerFormat = PAUtilities.LeadingFormatting(isHeader, page, paraStyle);

            // Map the header/footer and convert the quotes into typesetter's quotes.
            text = PAUtilities.HeaderChanges(headerFormat + text, job, isHeader);

            if (text == headerFormat)
            {
                tf.Contents = "";
                return;
            }

            string tempFile = Path.GetTempFileName();
            try
            {
                File.WriteAllText(tempFile, text, Encoding.Unicode);
                System.Windows.Forms.Application.DoEvents();
                IDUtilities.MyTextFramePlace(tf, tempFile);
            }
            catch (PlaceException pe)
            {
                pe.ReportToUser();
                tf.Contents = PAUtilities.HeaderChanges(text, job, isHeader);
            }

            File.Delete(tempFile);
        }

        /// <summary> Check the mapped header footer.</summary>
        public static bool CheckMappedHeaderFooter(Page page, IDTextFrame tf, Job job, string contents, bool isHeader, out string details)
        {
            string expected = PAUtilities.HeaderChanges(PAUtilities.LeadingFormatting(isHeader, page, "") + contents, job, isHeader);
            expected = TaggedTextUtilities.RemoveTaggedTextFormatting(expected);
            if (tf.ParentStory.IDContents() == expected)
            {
                details = "";
                return true;
            }

            details = PAUtilities.FormatHeaderDifferences(tf.ParentStory.IDContents(), expected, isHeader).Localized;
            return false;
        }

        public static bool LastLineInTfIsAtBottom(IDTextFrame tf, double defaultLeadingInRulerUnits)
        {
            return (tf.Lines.Count > 2 && !String.IsNullOrWhiteSpace(tf.IDContents()) &&
                    tf.TextFramePreferences.VerticalJustification == idVerticalJustification.idTopAlign &&
                    MathUtilities.DoubleEquals(GetBaseline(tf.Lines.IDLast()),
                        tf.IDGeometricBounds()[2] - InsetSpacingBottom(tf),
                        defaultLeadingInRulerUnits)
                    );
        }

        public static TextStyleRange GetFirstOverflowTsr(IDTextFrame tf, Document iddoc, out double widthInPointsOfVisibleCharsInTsr)
        {
            TextStyleRange result;
            TextStyleRanges tsrs = tf.ParentStory.TextStyleRanges;
            if (tf.IDContents() == "")
            {
                result = tsrs.IDFirst();
            }
            else if (tf.TextStyleRanges.Count > 1)
            {
                result = tf.TextStyleRanges.IDLast();
            }
            else
            {
                result = tsrs.IDFirst();
            }

            while (result != null)
            {
                if (MyParentTextFrame(result.Characters.IDLast()) != null)
                {
                    result = tsrs.IDNext(result);
                }
                else
                {
                    break;
                }
            }

            if (result == null)
            {
                throw new InvalidPADataException("All text style ranges are visible on the page.",
                    Localizer.Str("All text style ranges are visible on the page."));
            }

            widthInPointsOfVisibleCharsInTsr = 0;
            foreach (Character c in result.Characters.IDToList())
            {
                if (MyParentTextFrame(c) == null)
                {
                    break;
                }
                widthInPointsOfVisibleCharsInTsr += c.IDEndHorizontalOffset() - c.IDHorizontalOffset();
            }

            widthInPointsOfVisibleCharsInTsr = UnitUtilities.ConvertUnits(widthInPointsOfVisibleCharsInTsr,
                MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 1, iddoc);
            return result;
        }

        public static TextStyleRange GetFirstOverflowTsr(IDTextFrame tf)
        {
            TextStyleRange result;
            TextStyleRanges tsrs = tf.ParentStory.TextStyleRanges;
            if (tf.IDContents() == "")
            {
                result = tsrs.IDFirst();
            }
            else if (tf.TextStyleRanges.Count > 1)
            {
                result = tf.TextStyleRanges.IDLast();
            }
            else
            {
                result = tsrs.IDFirst();
            }

            while (result != null)
            {
                if (MyParentTextFrame(result.Characters.IDLast()) != null)
                {
                    result = tsrs.IDNext(result);
                }
                else
                {
                    break;
                }
            }

            return result;
        }

        public static double FrameDefaultLeadingInPoints(IDTextFrame tf)
        {
            Story story = tf.ParentStory;

            double leadingAuto = 0.0;
            double leadingBody = 0.0;
            foreach (var paraStyle in story.Paragraphs.IDToList().Select(x => x.IDAppliedParagraphStyle()))
            {
                if (paraStyle.Index >= 2 && paraStyle.Name.IndexOf("rule", StringComparison.OrdinalIgnoreCase) < 0 && !ParaStyleIsBasedOnDefaultHeadings(paraStyle))
                {
                    if (paraStyle.IDIsAutoLeading())
                    {
                        leadingAuto = paraStyle.IDPointSize() * paraStyle.AutoLeading / 100;
                    }
                    else if (paraStyle.IDLeading() > 0)
                    {
                        return paraStyle.IDLeading();
                    }
                }
                else
                {
                    if (paraStyle.IDIsAutoLeading())
                    {
                        leadingBody = paraStyle.IDPointSize() * paraStyle.AutoLeading / 100;
                    }
                    else if (paraStyle.IDLeading() > 0)
                    {
                        leadingBody = paraStyle.IDLeading();
                    }
                }

                PAGlobal.CheckCancel();
            }

            // return either autoleading or body leading
            if (leadingAuto == 0.0)
            {
                return leadingBody;
            }

            return leadingAuto;
        }

        private static bool ParaStyleIsBasedOnDefaultHeadings(ParagraphStyle ps)
        {
            // if any ancestor of this paragraph style is "defaultheadings", assume it means "heading"
            ParagraphStyle temp = ps;
            while (temp.IDBasedOn() != null)
            {
                if (temp.IDBasedOn().Name.Equals("default", StringComparison.OrdinalIgnoreCase)) break;

                temp = temp.IDBasedOn();

                if (temp.Name.Equals("defaultheadings", StringComparison.OrdinalIgnoreCase))
                    return true;
            }

            return false;
        }

        public static Line GetLastLineInTf(IDTextFrame tf)
        {
            Table rowsParent = null;
            Line oddLine = tf.Lines.IDLast();
            if (tf.Tables.Count > 0)
            {
                rowsParent = tf.Tables.IDLast();
            }
            else
            {
                List<Table> tables = TablesOnPage(MyParentPage(tf));
                if (tables.Count > 0) rowsParent = tables.Last();
            }

            if (rowsParent == null)
            {
                List<IDTextFrame> tfs = oddLine.IDParentTextFrames();
                if (tfs.Count > 0 && tfs[0].Index == tf.Index)
                {
                    // the last line is in this text frame
                    return oddLine;
                }

                return null;
            }

            Line firstVisibleRowInRows = null;

            for (int i = 1; firstVisibleRowInRows == null && i <= rowsParent.Rows.Count; i++)
            {
                firstVisibleRowInRows = LowestVisibleLineInRow(rowsParent.Rows.IDItem(i));
            }

            int firstVisibleInRows = MyParentTextFrame(firstVisibleRowInRows).Id;

            int lastVisibleInRows;
            IDTextFrame lastVisibleFrame = MyParentTextFrame(LowestVisibleLineInRow(rowsParent.Rows.IDLast()));
            if (lastVisibleFrame == null)
            {
                lastVisibleInRows = int.MaxValue;
            }
            else
            {
                lastVisibleInRows = lastVisibleFrame.Id;
            }


            int tfId = tf.Id;
            if (firstVisibleInRows < tfId && lastVisibleInRows < tfId || firstVisibleInRows > tfId && lastVisibleInRows > tfId)
            {
                // all rows occur before or after tf
                return oddLine;
            }

            // else just look for the last visible line on any row in this tf

            Line resultLine = LowestVisibleLineInRow(rowsParent.Rows.IDLast());
            if (tfId == lastVisibleInRows)
            {
                if (GetBaseline(resultLine) > GetBaseline(oddLine))
                {
                    return resultLine;
                }

                return oddLine;
            }

            if (lastVisibleInRows > tfId)
            {
                foreach (Row r in ListUtilities.ListReverse(rowsParent.Rows.IDToList()))
                {
                    resultLine = LowestVisibleLineInRow(r);
                    if (resultLine != null)
                    {
                        IDTextFrame foundFrame = MyParentTextFrame(resultLine);
                        if (foundFrame != null)
                        {
                            if (foundFrame.Id == tfId)
                            {
                                return resultLine;
                            }
                        }
                    }
                }
            }

            return oddLine;
        }

        private static Line LowestVisibleLineInRow(Row r)
        {
            InsertionPoint insertionPoint = null;
            if (r == null) return null;

            foreach (Cell c in r.Cells.IDToList())
            {
                InsertionPoint currentInsertionPoint = null;
                if (c.Overflows)
                {
                    for (int i = 1; i <= c.InsertionPoints.Count; i++)
                    {
                        currentInsertionPoint = c.InsertionPoints.IDItem(i);
                        if (MyParentTextFrame(currentInsertionPoint) == null)
                        {
                            currentInsertionPoint = i > 1 ? c.InsertionPoints.IDItem(i - 1) : null;
                            break;
                        }
                    }
                }
                else
                {
                    currentInsertionPoint = c.InsertionPoints.IDLast();
                }

                if (insertionPoint == null)
                {
                    insertionPoint = currentInsertionPoint;
                }
                else if (GetBaseline(currentInsertionPoint) > GetBaseline(insertionPoint))
                {
                    insertionPoint = currentInsertionPoint;
                }
            }

            return insertionPoint?.Lines.IDLast();
        }

        static List<Table> TablesOnPage(Page pg)
        {
            var tables = new List<Table>();
            foreach (var tf in pg.TextFrames.IDToList())
            {
                if (tf.Label.StartsWith("body", StringComparison.Ordinal))
                {
                    foreach (Table t in tf.Tables.IDToList()) tables.Add(t);
                }
            }
            return tables;
        }

        private static void UnhideConditionalText(Story s)
        {
            SetConditionalTextVisibility(s, true);
        }

        private static void HideConditionalText(Story s)
        {
            SetConditionalTextVisibility(s, false);
        }

        public static void SetConditionalTextVisibility(Story s, bool value)
        {
            var conditions = new[] {
                "HiddenAttribute", "HiddenMilestone",
                "HiddenRuby"
            };
            foreach (var conditionName in conditions)
            {
                Condition condition = IDItemOrNothing(s.IDParent().Conditions, conditionName);
                if (condition != null)
                {
                    condition.Visible = value;
                }
            }
        }

        public static Line FirstLine(object o)
        {
            return IDO.Lines(o).IDFirst();
        }

        public static void AcceptAllChanges(Book b)
        {
            AcceptAllChanges(b.BookContents.IDToList().Select(c => c.FullName).ToList());
        }

        /// <summary>
        /// The in-RAM document objects can become stale, so this function takes a list of doc paths.
        /// </summary>
        public static void AcceptAllChanges(List<string> documentNames)
        {
            StartChangesCounter();
            Document idDoc = PAGlobal.IDApp.ActiveDocument;
            var startingDocFullName = idDoc.FullName;

            using (ProgressForm pf = ProgressForm.Reinitialize())
            {
                pf.Show();
                pf.ProgressSetMax(documentNames.Count, Localizer.Str("Accepting all PA changes in the book."));
                pf.ProgressSetValue(0);

                foreach (string docName in documentNames)
                {
                    pf.ProgressIncrementValue();

                    Document curIdDoc = PAGlobal.IDApp.IDOpenDocument(docName);
                    Trace.TraceInformation("Active Doc (sort of ...): " + curIdDoc.FullName);

                    // Progress is updated by book contents count.
                    AcceptAllChangesWithoutProgressBar(curIdDoc);

                    curIdDoc.Save();
                    curIdDoc.Close(idSaveOptions.idAsk);

                    LocalCheckCancel(null, 0);
                }
            }

            PAGlobal.IDApp.IDOpenDocument(startingDocFullName);
            StopChangesCounter();
        }

        private static void StopChangesCounter()
        {
            if (mostChangedStoryContents.Length > tooManyChanges)
            {
                string kmessage =
                    "Publishing Assistant is running slower because you have made some changes in one of the stories in this document. Publishing Assistant will run faster if you use InDesign to review and accept your changes. See Edit > Edit In Story Editor, then Window > Editorial > Track Changes.\r\n\r\n" +
                    $"The story with your changes begins this way: {mostChangedStoryContents}";
                string localizedMessage =
                    Localizer.Str(
                        "Publishing Assistant is running slower because you have made some changes in one of the stories in this document. Publishing Assistant will run faster if you use InDesign to review and accept your changes. See Edit > Edit In Story Editor, then Window > Editorial > Track Changes.") +
                    "\r\n\r\n" +
                    string.Format(Localizer.Str("The story with your changes begins this way: {0}"),
                        mostChangedStoryContents);
                UI.TestableMessageBox(kmessage, localizedMessage, Localizer.Str("Accepting Changes"),
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                tooManyChanges = mostChangedStoryContents.Length + 50;
            }
        }

        private static void StartChangesCounter()
        {
            maxIgnoredChanges = 0;
            mostChangedStoryContents = "";
        }

        public static void AcceptAllChanges(Document document)
        {
            StartChangesCounter();
            using (ProgressForm pf = ProgressForm.Reinitialize())
            {
                List<Story> stories = document.Stories.IDToList();
                pf.Show();
                pf.ProgressSetMax(stories.Count, Localizer.Str("Accepting all PA changes in the document."));
                pf.ProgressSetValue(0);
                foreach (Story story in stories)
                {
                    pf.ProgressIncrementValue();
                    AcceptAllChanges(story, 0, 0);
                    LocalCheckCancel(null, 0);
                }
            }
            StopChangesCounter();
        }

        /// <summary>
        /// AcceptAllChangesWithoutProgressBar doesn't use the progress bar since the caller uses it for the higher level (book).
        /// </summary>
        private static void AcceptAllChangesWithoutProgressBar(Document document)
        {
            foreach (Story story in document.Stories.IDToList())
            {
                AcceptAllChanges(story, 0, 0);
            }
        }

        public static void AcceptAllChanges(Page p)
        {
            StartChangesCounter();
            using (ProgressForm pf = ProgressForm.Reinitialize())
            {
                List<Story> stories = p.TextFrames.IDToList().Select(x => x.ParentStory).ToList();

                pf.Show();
                pf.ProgressSetMax(stories.Count, Localizer.Str("Accepting all PA changes on this page."));
                pf.ProgressSetValue(0);
                
                foreach (Story story in stories)
                {
                    pf.ProgressIncrementValue();
                    AcceptAllChanges(story, 0, 0);
                    LocalCheckCancel(null, 0);
                }
            }
            StopChangesCounter();
        }

        [DebuggerNonUserCode]
        private static void AcceptAllChanges(Story story, int ignoredChanges, int acceptedChanges)
        {
            var recursionCalled = false;
            var acceptedChange = false;

            Changes changes;
            try
            {
                changes = story.Changes;
            }
            catch (COMException)
            {
                return;
            }

            foreach (Change change in changes.IDToEnumerableReversed())
            {
                try
                {
                    if ((ignoredChanges + acceptedChanges) % 10 == 0) LocalCheckCancel(story, ignoredChanges);

                    if (change.UserName == PA_EDITING_USERNAME)
                    {
                        change.Accept();
                        acceptedChange = true;
                        acceptedChanges = acceptedChanges + 1;
                    }
                    else
                    {
                        ignoredChanges = ignoredChanges + 1;
                    }
                }
                catch (COMException)
                {
                    // Some changes cannot be accepted until others have been accepted; try again afterward.
                    recursionCalled = true;
                }
            }

            if (recursionCalled && acceptedChange)
            {
                AcceptAllChanges(story, ignoredChanges, acceptedChanges);
            }
            else
            {
                UpdateChangesCounter(story, ignoredChanges);
            }
        }

        static private void UpdateChangesCounter(Story story, int ignoredChanges)
        {
            if (ignoredChanges > Math.Max(50, maxIgnoredChanges))
            {
                string temp = "";
                TextStyleRange range = story.TextStyleRanges.IDFirst();
                while (temp.Length < 80)
                {
                    if (range.IDPointSize() > 2)
                    {
                        temp += range.IDContents();
                    }
                    if (range.Index == story.TextStyleRanges.IDLast().Index)
                        break;

                    range = story.TextStyleRanges.IDNext(range);
                }
                mostChangedStoryContents = temp;
                maxIgnoredChanges = ignoredChanges;
            }
        }

        static private void LocalCheckCancel(Story story, int ignoredChanges)
        {
            if (PAGlobal.SafeCheckCancel())
            {
                PAGlobal.ProgressCancel = false;
                UpdateChangesCounter(story, ignoredChanges);
                DialogResult response = DialogResult.No;
                if (mostChangedStoryContents.Length > tooManyChanges)
                {
                    var kmessage =
                        "Publishing Assistant is running slower because you have made some changes in one of the stories in this document. You should probably allow Publishing Assistant to continue accepting the changes that it has made. Afterward you can use InDesign to review and accept your changes. See Edit > Edit In Story Editor, then Window > Editorial > Track Changes. This will make Publishing Assistant run faster. Would you like to continue accepting the changes made by Publishing Assistant?\r\n\r\n" +
                        $"The story with your changes begins this way: {mostChangedStoryContents}";
                    var localizedMessage =
                        Localizer.Str(
                            "Publishing Assistant is running slower because you have made some changes in one of the stories in this document. You should probably allow Publishing Assistant to continue accepting the changes that it has made. Afterward you can use InDesign to review and accept your changes. See Edit > Edit In Story Editor, then Window > Editorial > Track Changes. This will make Publishing Assistant run faster. Would you like to continue accepting the changes made by Publishing Assistant?") +
                        "\r\n\r\n" +
                        string.Format(Localizer.Str("The story with your changes begins this way: {0}"), mostChangedStoryContents);
                    response = UI.TestableMessageBox(kmessage, localizedMessage, Localizer.Str("Continue accepting changes?"),
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    tooManyChanges = mostChangedStoryContents.Length + 50;
                }
                if (response == DialogResult.No)
                    throw new PACancelledException("User cancelled the operation.", Localizer.Str("User cancelled the operation."));
            }
        }

        public static string BookIdFromFileName(string name)
        {
            switch (name.Substring(0, name.IndexOf(ID_DOCUMENT_FILE_EXTENSION, StringComparison.OrdinalIgnoreCase)))
            {
                case "conc": return "CNC";
                case "nidx": return "NDX";
            }

            if (name.Length == 8)
                return name.Substring(0, 3);
            return name.Substring(2, 3);
        }

        public static void FitFrameBottomToText(IDTextFrame tf, Page pg, IDocPreferences docPreferences)
        {
            // Move the bottom edge of the frame with a binary search until the text just fits.
            double oneTenthOfAPoint = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<Document>(pg)) / 10d;

            double[] gb = tf.IDGeometricBounds();
            double bottomLimit = gb[0] + oneTenthOfAPoint;
            double pgBottomLimit = pg.IDBounds()[2] - pg.MarginPreferences.IDBottom();

            double exp;
            double lastExp;
            double smaller;
            if (tf.Overflows)
            {
                exp = gb[2];
                lastExp = exp + docPreferences.BodyLineSize;
                if (lastExp > pgBottomLimit)
                    lastExp = pgBottomLimit;
                gb[2] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows)
                {
                    gb[2] = pgBottomLimit;
                    tf.GeometricBounds = gb;
                    if (tf.Overflows) return;
                    smaller = pgBottomLimit;
                }
                else smaller = lastExp;
            }
            else
            {
                smaller = gb[2];
                lastExp = smaller - docPreferences.BodyLineSize;
                if (lastExp < bottomLimit)
                    lastExp = bottomLimit;
                gb[2] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else
                {
                    gb[2] = bottomLimit;
                    tf.GeometricBounds = gb;
                    if (!tf.Overflows) return;
                    exp = bottomLimit;
                }
            }

            while (smaller - exp > oneTenthOfAPoint)
            {
                lastExp = (smaller + exp) / 2;
                gb[2] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else smaller = lastExp;
            }

            gb[2] = smaller;
            tf.GeometricBounds = gb;
        }

        public static void FitFrameTopToText(IDTextFrame tf, Page pg, IDocPreferences docPreferences)
        {
            double oneTenthOfaPoint = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<Document>(pg));
            double[] gb = tf.IDGeometricBounds();
            double pgTopLimit = pg.IDBounds()[0] + pg.MarginPreferences.IDTop();
            double bottomLimitInPageSize = gb[2] - oneTenthOfaPoint;

            double exp;
            double lastExp;
            double smaller;
            if (tf.Overflows)
            {
                exp = gb[0];
                lastExp = exp - docPreferences.BodyLineSize;
                if (lastExp < pgTopLimit)
                    lastExp = pgTopLimit;
                gb[0] = lastExp;
                tf.GeometricBounds = gb;

                if (tf.Overflows)
                {
                    gb[0] = pgTopLimit;
                    tf.GeometricBounds = gb;
                    if (tf.Overflows) return;
                    smaller = pgTopLimit;
                }
                else smaller = lastExp;
            }
            else
            {
                smaller = gb[0];
                lastExp = smaller + docPreferences.BodyLineSize;
                if (lastExp > bottomLimitInPageSize)
                    lastExp = bottomLimitInPageSize;
                gb[0] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else
                {
                    gb[0] = bottomLimitInPageSize;
                    tf.GeometricBounds = gb;
                    if (!tf.Overflows) return;
                    exp = bottomLimitInPageSize;
                }
            }

            while (exp - smaller > oneTenthOfaPoint)
            {
                lastExp = (smaller + exp) / 2;
                gb[0] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else smaller = lastExp;
            }

            gb[0] = smaller;
            tf.GeometricBounds = gb;
        }

        public static void FitFrameRightToText(IDTextFrame tf, Page pg)
        {
            double oneTenthOfaPoint = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<Document>(pg));
            double[] gb = tf.IDGeometricBounds();
            double pgRightLimit = pg.IDBounds()[3];
            double leftLimit = gb[1] + oneTenthOfaPoint;
            double exp;
            double lastExp;
            double smaller;

            if (tf.Overflows)
            {
                exp = gb[3];
                lastExp = exp + 200 * oneTenthOfaPoint; // 20 points
                if (lastExp > pgRightLimit)
                    lastExp = pgRightLimit;
                gb[3] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows)
                {
                    gb[3] = pgRightLimit;
                    tf.GeometricBounds = gb;
                    if (tf.Overflows) return;
                    smaller = pgRightLimit;
                }
                else smaller = lastExp;
            }
            else
            {
                smaller = gb[3];
                lastExp = smaller - 200 * oneTenthOfaPoint;
                if (lastExp < leftLimit)
                {
                    lastExp = leftLimit;
                }
                gb[3] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else
                {
                    gb[3] = leftLimit;
                    tf.GeometricBounds = gb;
                    if (!tf.Overflows) return;
                    exp = leftLimit;
                }
            }

            while (smaller - exp > oneTenthOfaPoint)
            {
                lastExp = (smaller + exp) / 2;
                gb[3] = lastExp;
                tf.GeometricBounds = gb;
                if (tf.Overflows) exp = lastExp;
                else smaller = lastExp;
            }

            gb[3] = smaller;
            tf.GeometricBounds = gb;
        }

        [DebuggerNonUserCode]
        private static void OpenLayoutWindow(Document idDoc)
        {
            if (idDoc.Windows.Count == 0)
            {
                try
                {
                    idDoc.Windows.Add();
                }
                catch (InvalidCastException)
                {
                    // "Unable to cast object of type 'System.__ComObject' to type 'InDesign.Application'."
                }
            }
        }

        /// <summary>
        /// Some InDesign operations do not work well when the active InDesign document does not have a window open that you can see.
        /// </summary>
        public static Document OpenDocumentAndWindow(string documentPath)
        {
            Document idDoc = PAGlobal.IDApp.IDOpenDocument(documentPath);
            OpenLayoutWindow(idDoc);
            return idDoc;
        }

        public static bool TableCellOverflows(List<IDTextFrame> bodyFrames)
        {
            // If the frames contain no tables, there cannot be a table cell overflow.
            bool hasTable = false;
            foreach (IDTextFrame t in bodyFrames)
            {
                if (t.ParentStory.Tables.Count > 0) hasTable = true;
            }
            if (!hasTable) return false;

            // 1. Check each cell of the tables in each frame.
            foreach (IDTextFrame tf in bodyFrames)
            {
                foreach (Table t in tf.Tables.IDToList())
                {
                    foreach (Cell c in t.Cells.IDToList())
                    {
                        if (c.Overflows)
                        {
                            return true;
                        }

                        // we aren't within the table
                        if (tf.Id != c.InsertionPoints.IDFirst().IDParentTextFrames().First().Id) break;
                    }
                }
            }

            // 2. There may be a table in a previous frame that is split across the text frames.
            foreach (IDTextFrame tf in bodyFrames)
            {
                var idTheFrame = -1;
                Table tbl = null;
                IDTextFrame currTf = tf.IDPreviousTextFrame(true);
                while (currTf.IsValid && tbl == null)
                {
                    if (currTf.Tables.Count > 0)
                    {
                        tbl = currTf.Tables.IDLast();
                        idTheFrame = currTf.Id;
                    }
                    else
                    {
                        if (currTf.IDContents().Trim().Length != 0) break;
                        currTf = currTf.IDPreviousTextFrame(true);
                    }
                }
                if (tbl != null)
                {
                    var idLastOverflow = -1;
                    foreach (Cell c in tbl.Cells.IDToList())
                    {
                        if (c.Overflows)
                        {
                            if (idTheFrame == tf.Id)
                            {
                                return true;
                            }

                            idLastOverflow = idTheFrame;
                        }

                        else
                        {
                            int idFrameWithActualStuff = c.InsertionPoints.IDFirst().IDParentTextFrames().First().Id;
                            if ((idLastOverflow != -1) && idLastOverflow != tf.Id && idFrameWithActualStuff == tf.Id)
                            {
                                return true;
                            }

                            if ((idTheFrame == tf.Id) && idFrameWithActualStuff != tf.Id) break;

                            idTheFrame = idFrameWithActualStuff;
                            idLastOverflow = -1;
                        }
                    }

                    if (idLastOverflow != -1) return true;
                }
            }

            return false;
        }

        public static void SetHarfBuzz(bool value)
        {
            if ((int)IDScriptVersion > 12)
            {
                if (PAGlobal.IDApp.TextPreferences.ShapeIndicAndLatinWithHarbuzz != value)
                    PAGlobal.IDApp.TextPreferences.ShapeIndicAndLatinWithHarbuzz = value;
            }
        }

        public static string ContentsToString(object o)
        {
            if (Enum.IsDefined(typeof(InDesign.idSpecialCharacters), o))
            {
                switch ((InDesign.idSpecialCharacters)o)
                {
                    case InDesign.idSpecialCharacters.idDoubleLeftQuote: return "\u201C";
                    case InDesign.idSpecialCharacters.idDoubleRightQuote: return "\u201D";
                    case InDesign.idSpecialCharacters.idEmDash: return "\u2014";
                    case InDesign.idSpecialCharacters.idEmSpace: return "\u2003";
                    case InDesign.idSpecialCharacters.idEnSpace: return "\u2002";
                    case InDesign.idSpecialCharacters.idFigureSpace: return "\u2007";
                    case InDesign.idSpecialCharacters.idFlushSpace: return "\u2001";
                    case InDesign.idSpecialCharacters.idHairSpace: return "\u200A";
                    case InDesign.idSpecialCharacters.idNonbreakingSpace: return "\u00A0";
                    case InDesign.idSpecialCharacters.idPunctuationSpace: return "\u2008";
                    case InDesign.idSpecialCharacters.idThinSpace: return "\u2009";
                    case InDesign.idSpecialCharacters.idAutoPageNumber: return ID_PAGE_NUMBER;
                    case InDesign.idSpecialCharacters.idSectionMarker: return "\u0019";
                    case InDesign.idSpecialCharacters.idBulletCharacter: return "\u2022";
                    case InDesign.idSpecialCharacters.idCopyrightSymbol: return "\u00A9";
                    case InDesign.idSpecialCharacters.idDegreeSymbol: return "\u00B0";
                    case InDesign.idSpecialCharacters.idEllipsisCharacter: return "\u2026";
                    case InDesign.idSpecialCharacters.idForcedLineBreak: return "\n";
                    case InDesign.idSpecialCharacters.idParagraphSymbol: return "\u00B6";
                    case InDesign.idSpecialCharacters.idRegisteredTrademark: return "\u00AE";
                    case InDesign.idSpecialCharacters.idSectionSymbol: return "\u00A7";
                    case InDesign.idSpecialCharacters.idTrademarkSymbol: return "\u2122";
                    case InDesign.idSpecialCharacters.idRightIndentTab: return "\b";
                    case InDesign.idSpecialCharacters.idIndentHereTab: return "\a";
                    case InDesign.idSpecialCharacters.idEnDash: return "\u2013";
                    case InDesign.idSpecialCharacters.idDiscretionaryHyphen: return "\u00AD";
                    case InDesign.idSpecialCharacters.idNonbreakingHyphen: return "\u2011";
                    case InDesign.idSpecialCharacters.idEndNestedStyle: return "\u0003";
                    case InDesign.idSpecialCharacters.idSingleLeftQuote: return "\u2018";
                    case InDesign.idSpecialCharacters.idSingleRightQuote: return "\u2019";
                    case InDesign.idSpecialCharacters.idStraightSingleQuote: return "'";
                    case InDesign.idSpecialCharacters.idStraightDoubleQuote: return "\"";
                    case InDesign.idSpecialCharacters.idDiscretionaryLineBreak: return "\u200B";
                    case InDesign.idSpecialCharacters.idZeroWidthNonjoiner: return "\u200C";
                    case InDesign.idSpecialCharacters.idThirdSpace: return "\u2004";
                    case InDesign.idSpecialCharacters.idQuarterSpace: return "\u2005";
                    case InDesign.idSpecialCharacters.idSixthSpace: return "\u2006";
                    case InDesign.idSpecialCharacters.idFixedWidthNonbreakingSpace: return "\u202F";
                    case InDesign.idSpecialCharacters.idHebrewMaqaf: return "\u05BE";
                    case InDesign.idSpecialCharacters.idHebrewGeresh: return "\u05F3";
                    case InDesign.idSpecialCharacters.idHebrewGershayim: return "\u05F4";
                    case InDesign.idSpecialCharacters.idArabicKashida: return "\u0640";
                    case InDesign.idSpecialCharacters.idArabicComma: return "\u060C";
                    case InDesign.idSpecialCharacters.idArabicQuestionMark: return "\u061F";
                    case InDesign.idSpecialCharacters.idLeftToRightMark: return "\u200E";
                    case InDesign.idSpecialCharacters.idRightToLeftMark: return "\u200F";
                    case InDesign.idSpecialCharacters.idZeroWidthJoiner: return "\u200D";
                    case InDesign.idSpecialCharacters.idArabicSemicolon: return "\u061B";
                    case InDesign.idSpecialCharacters.idLeftToRightEmbedding: return "\u202A";
                    case InDesign.idSpecialCharacters.idRightToLeftEmbedding: return "\u202B";
                    case InDesign.idSpecialCharacters.idColumnBreak: return "\r";
                    case InDesign.idSpecialCharacters.idLeftToRightOverride: return "\u202D";
                    case InDesign.idSpecialCharacters.idRightToLeftOverride: return "\u202E";
                    case InDesign.idSpecialCharacters.idPopDirectionalFormatting: return "\u202C";
                    case InDesign.idSpecialCharacters.idHebrewSofPasuk: return "\u05C3";
                    default:
                        Trace.TraceInformation("Unknown value: " + o);
                        throw new ArgumentException("Unknown value");
                }
            }

            return (string) o;
        }
    }
}
