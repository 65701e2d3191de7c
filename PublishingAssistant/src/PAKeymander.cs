/*
 * Keeps a keyboard-shortcut helper in step with the EnableToolbarShortcuts setting, and it does
 * nothing in test mode. Enabling unpacks a bundled archive into a versioned instance folder once.
 * It then copies scripts into InDesign's scripts panel folder, and a shortcut set into each
 * per-user shortcut folder whose Version.txt is missing or differs. After that it applies the
 * shortcut set and launches the AutoHotkey script unless one is already running. Disabling stops
 * that process and deletes the shortcut set files. An access error during copying lets the user
 * either turn the setting off or request elevated access, and a successful elevation retries
 * enabling.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using InDesign;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Utilities;
using File = System.IO.File;

namespace PublishingAssistant
{
    class PAKeymander
    {

        #region Methods
        /// <summary>
        /// Names both the instance folder and the bundled exe. A new value points to a folder
        /// without AutoHotkey.exe, so ExtractPAKey unpacks again.
        /// </summary>
        static string PAKEY_INSTANCE = "0.1.4";

        private static string PAKeyInstanceDirectory()
        {
            return Path.Combine(PathUtilities.PAKeyProgramDirectory, "PAKey-" + PAKEY_INSTANCE);
        }

        /// <summary>
        /// Unpack the PAKey script files into the program directory.
        /// </summary>
        private static void ExtractPAKey()
        {
            // AutoHotkey.exe inside the instance folder counts as proof of a finished extraction,
            // so when it exists nothing is copied or run.
            if (!File.Exists(Path.Combine(PAKeyInstanceDirectory(), @"PAKeymander\AutoHotkey.exe")))
            {
                string pakeyExeFile = "PAKey-" + PAKEY_INSTANCE + ".exe";
                // Cuts the trailing \PAKey-<instance> part off the instance path to get the folder
                // that holds it, which is where the archive is unpacked.
                var parentDirectory = PAKeyInstanceDirectory()
                    .Substring(0, PAKeyInstanceDirectory().Length - ("\\PAKey-" + PAKEY_INSTANCE).Length);
                FileUtils.CreateFolder(parentDirectory);
                var pakeyExeFilePath = Path.Combine(parentDirectory, pakeyExeFile);

                // Copies the bundled exe from the app's Resources\PAKey folder and overwrites any
                // copy left over from before.
                FileUtils.CopyFile(Path.Combine(PathUtilities.AppPath, "Resources", "PAKey", pakeyExeFile),
                    pakeyExeFilePath, true);
                using (var runner = new ExeRunner())
                {
                    runner.ExecutableFullPath = pakeyExeFilePath;
                    runner.WorkingDirectory = parentDirectory;
                    // Runs the copied exe with -y and the parent folder as working directory; the
                    // copy is deleted afterwards.
                    runner.Run(@"-y");
                }

                FileUtils.DeleteFile(pakeyExeFilePath);
            }
        }

        private static void EnablePAKey()
        {
            // Extraction happens before the InDesign check, so the instance folder is in place
            // even while InDesign is not running.
            ExtractPAKey();
            
            // Where's InDesign? Not there yet. It's a timing race starting up, so we can't always find the directory.
            // See the Logs directory in your AppData/Roaming/Adobe directory.
            // This goes away if you disable / enable it again in the options screen.
            try
            {
                // Without a running InDesign nothing is copied, applied or launched; a later
                // EnableDisablePAKey call gets another chance.
                if (IDUtilities.IsIDAppRunning())
                {
                    var catalogDirectory = Path.Combine(PAKeyInstanceDirectory(), "Scripts");
                    var idScriptsDirectory = Path.Combine(IDUtilities.ScriptsPanelDirectory, "PAKey");
                    // The instance's Version.txt is the reference, and equal text at a destination
                    // skips all copying there. For example, scripts with a matching Version.txt
                    // are left untouched even if other files differ.
                    var pakeyVersionFileSrc = Path.Combine(catalogDirectory, "Version.txt");
                    var pakeyVersionFileDest = Path.Combine(idScriptsDirectory, "Version.txt");

                    // Update ScriptsDirectory if changed
                    if (!File.Exists(pakeyVersionFileDest) ||
                        File.ReadAllText(pakeyVersionFileSrc) != File.ReadAllText(pakeyVersionFileDest))
                        FileUtils.CopyTreeWithException(catalogDirectory, idScriptsDirectory, "*.*", true);

                    // Update ShortcutDirectories if changed.
                    foreach (var shortcutDir in ShortcutDirectories())
                    {
                        if (!Directory.Exists(shortcutDir))
                            Directory.CreateDirectory(shortcutDir);

                        pakeyVersionFileDest = Path.Combine(shortcutDir, "Version.txt");
                        if (!File.Exists(pakeyVersionFileDest) ||
                            File.ReadAllText(pakeyVersionFileSrc) != File.ReadAllText(pakeyVersionFileDest))
                        {
                            var shortcutSrc = Path.Combine(PAKeyInstanceDirectory(), "PAKeymander\\PAKeymander.indk");
                            var shortcutDest = Path.Combine(shortcutDir, "PAKeymander.indk");

                            FileUtils.CopyFileWithException(shortcutSrc, shortcutDest, true);
                            // The version file is copied after the shortcut set, so if the .indk
                            // copy throws, the old or missing Version.txt makes the next run try
                            // again.
                            FileUtils.CopyFileWithException(pakeyVersionFileSrc, pakeyVersionFileDest, true);
                        }
                    }

                    // Use the Scripting engine to run the Shortcut Set, which turns on shortcuts.
                    PAGlobal.IDApp.ApplyShortcutSet("PAKeymander");

                    // Start PAKeymander
                    if (LookForRunningPAKeymanderProcess() == null)
                    {
                        // Launches AutoHotKey.exe from the PAKeymander folder with the script and
                        // /silent and does not wait for it. When several matching processes
                        // existed, the lookup has already killed them all and returned null, so
                        // exactly one new copy starts here.
                        using (var appRunner = new ExeRunner())
                        {
                            appRunner.ExecutableFullPath = Path.Combine(PAKeyInstanceDirectory(), @"PAKeymander\AutoHotKey.exe");
                            appRunner.ReturnWhileRunning = true;
                            appRunner.Run(Path.Combine(PAKeyInstanceDirectory(), "PAKeymander"), @"PAKeymander.ahk /silent", 0);
                        }
                    }

                }
            }
            catch (UnauthorizedAccessException ux)
            {
                // Only access errors are caught here. Answering No switches the setting off so
                // later calls disable instead of failing again, and Yes goes to EnableAccess. The
                // prompt text is passed both untranslated and localized.
                ErrorUtils.LogException(ux);
                // Query the user.
                var doit = UI.TestableMessageBox("There was a problem copying the PAKeymander files to InDesign's scripting folder. Would you like Publishing Assistant to attempt to change the folder permissions?",
                    Localizer.Str("There was a problem copying the PAKeymander files to InDesign's scripting folder. Would you like Publishing Assistant to attempt to change the folder permissions?"),
                    Localizer.Str("Enable Keyboard Shortcuts"),
                    System.Windows.Forms.MessageBoxButtons.YesNo,
                    System.Windows.Forms.MessageBoxIcon.Question);
                if (doit == System.Windows.Forms.DialogResult.No)
                    PAGlobal.AppSettings.EnableToolbarShortcuts = false;
                else
                    EnableAccess();
            }
        }

        private static IEnumerable<string> ShortcutDirectories()
        {
            // Builds <AppData>\Adobe\<exe name>\Version <FontCatalogKey>. The exe name is FullName
            // minus FilePath with a leading backslash and .exe removed, so FullName C:\X\App.exe
            // with FilePath C:\X gives App.
            var appDataDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            // "C:\Program Files\Adobe\Adobe InDesign CC 2017\InDesign.exe" -> "Adobe InDesign CC 2017"
            var baseExePath = PAGlobal.IDApp.FullName.Substring(PAGlobal.IDApp.FilePath.Length).EnsureNotEndsWith(".exe")
                .EnsureNotStartsWith("\\");
            // Here's an improvised solution for debugging: "Adobe InDesign CC 2017 (Prerelease-Debug)" -> "Adobe InDesign CC 2017 (Prerelease)"
            baseExePath = baseExePath.Replace("(Prerelease-Debug)", "(Prerelease)");
            var versionDirectory = Path.Combine(appDataDirectory, "Adobe", baseExePath, 
                "Version " + PAGlobal.IDVersion.FontCatalogKey);

            // Each subfolder of the version folder yields one InDesign Shortcut Sets path. These
            // folders need not exist yet, because EnablePAKey creates them before copying.
            return FileUtils.GetFolders(versionDirectory, "*.*")
                .Select(di => Path.Combine(versionDirectory, di.Name, "InDesign Shortcut Sets"));
        }

        private static void DisablePAKey()
        {
            // The process is stopped even without InDesign, but file removal needs InDesign
            // because the folder paths are derived from its FullName and version.
            Stop();
            // Where's InDesign? Not there yet. It's a timing race starting up (yes, again), so we can't always find the directory.
            // See the Logs directory in your AppData/Roaming/Adobe directory.
            // This goes away if you disable / enable it again in the options screen.
            if (IDUtilities.IsIDAppRunning())
            {
                bool changed = false;
                foreach (var shortcutDir in ShortcutDirectories())
                {
                    if (Directory.Exists(shortcutDir))
                    {
                        var pakeyVersionFile = Path.Combine(shortcutDir, "Version.txt");
                        if (File.Exists(pakeyVersionFile))
                        {
                            File.Delete(pakeyVersionFile);
                            changed = true;
                        }
                        var shortcutFile = Path.Combine(shortcutDir, "PAKeymander.indk");
                        if (File.Exists(shortcutFile))
                        {
                            File.Delete(shortcutFile);
                            changed = true;
                        }
                    }
                }
                // The shortcut set is reapplied, with Type.Missing standing for an omitted COM
                // argument, only when a file was actually deleted, so an already clean setup
                // leaves InDesign alone.
                if (changed)
                    PAGlobal.IDApp.ApplyShortcutSet(Type.Missing);
            }
        }

        private static void EnableAccess()
        {
            // When the elevation call returns true, enabling runs again. If copying still fails,
            // that run can come back here through the access-error prompt.
            var cancelMessage = Localizer.Str("Administrative permissions are required to copy files into InDesign's program folder. Do you want to allow this? (Your computer's administrator may be required.)");
            var failMessage = Localizer.Str("A problem was encountered enabling access to InDesign's scripting folder. You may want this computer's administrator to run the program {0}.");

            if (PAUtilities.ElevatePAAccessToInDesignFoldersAndRegistry(
                    "Administrative permissions are required to copy files into InDesign's program folder. Do you want to allow this? (Your computer's administrator may be required.)",
                    cancelMessage,
                    "A problem was encountered enabling access to InDesign's scripting folder. You may want this computer's administrator to run the program {0}.",
                    failMessage))
                EnablePAKey();
        }
        #endregion

        static Process LookForRunningPAKeymanderProcess()
        {
            // Only AutoHotKey processes whose executable path ends in PAKeymander\AutoHotKey.exe
            // match, so other AutoHotkey scripts are ignored.
            List<Process> allAutoHotkeys = Process.GetProcessesByName("AutoHotKey").ToList()
                .Where(p=>WindowsUtilities.SafeFileName(p).EndsWith(Path.Combine("PAKeymander", "AutoHotKey.exe"), StringComparison.InvariantCultureIgnoreCase)).ToList();
            // One match is the running instance. With duplicates, all of them are killed and null
            // is returned, so callers treat PAKeymander as not running.
            switch (allAutoHotkeys.Count)
            {
                case 0:
                    return null;

                case 1:
                    return allAutoHotkeys[0];

                default:
                    foreach (Process p in allAutoHotkeys)
                    {
                        p.Kill();
                    }
                    return null;
            }
        }

        public static void Stop()
        {
            // Kills the single matching process; with duplicates the lookup has already killed
            // them all and returns null.
            LookForRunningPAKeymanderProcess()?.Kill();
        }

        public static void Start()
        {
            EnableDisablePAKey();
        }

        // Bellwether method that all documentation and notes seem to hit at start-up and after options changes, to ensure that
        // the PAKeymander/PAKey functionality is enabled or disabled appropriately.
        public static void EnableDisablePAKey()
        {
            // Test mode skips both branches, so no files, processes or InDesign calls are touched.
            if (!UI.TestMode)
            {
                if (PAGlobal.AppSettings.EnableToolbarShortcuts)
                    EnablePAKey();
                else
                    DisablePAKey();
            }
        }
    }
}
