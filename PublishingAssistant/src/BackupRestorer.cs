/*
 * Restores a publishing job from a zip backup, either after the user picks a file or from a caller
 * that supplies a path. CategorizeFiles sorts the zip members into static lists: project files,
 * fonts, number scripts and miscellaneous files. The JobSpecs.ini contents then decide the primary
 * job and any diglot secondary job, along with their InDesign release, a local InDesign version
 * and the font catalogs to compare. Restore then runs the steps in a fixed order: write files,
 * rewrite project GUIDs and job paths, optionally open fonts and InDesign, check metadata, and
 * show a results dialog. Every step talks through static fields that earlier steps reset and fill,
 * so the order of calls inside Restore matters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Base;
using Paratext.Data;
using Paratext.Data.Users;
using PtxUtils;
using PublishingAssistant.PAForms;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;
using SIL.Extensions;
using Color = System.Drawing.Color;

namespace PublishingAssistant
{
    public static class BackupRestorer
    {
        /// <summary>
        /// Switches for the optional steps of Restore. ClickRestoreJob fills a fixed set of values,
        /// and GetConfiguration fills them from the debug dialog.
        /// </summary>
        public class BackupConfiguration
        {
            public bool ShowFileNameList;
            public bool OpenNewFonts;
            public bool OpenOldFonts;
            public bool RestoreJustInTimeDocuments;
            public bool RestoreJustInTimeFiles;
            public bool ShowJobSpecs;
            public bool RestorePAIniFile;
            public bool OpenId;
            /// <summary>
            /// When set, OpenIDAndBook rewrites the job's release strings to whatever release
            /// localIDVersion names, not to one fixed release.
            /// </summary>
            public bool ConvertToCS6;
            /// <summary>
            /// Read by OpenIDBooks: turns off automatic pagination on each opened book and removes
            /// its missing documents.
            /// </summary>
            public bool RemoveDocuments;

            /// <summary>
            /// When false, settings.xml entries are not written, project GUIDs stay as they are,
            /// and only members under primaryJobDirectory are extracted.
            /// </summary>
            public bool RestoreProject;
        }

        /// <summary>
        /// Serves both to recognise project members inside the zip and as the prefix that
        /// CalculateNewParatextPath swaps for the local settings directory.
        /// </summary>
        private const string DEFAULT_PARATEXT_PROJECTS_DIRECTORY = "My Paratext 8 Projects";
        /// <summary>
        /// Any zip member whose name contains this text makes CategorizeFiles throw
        /// InvalidPADataException, which ends the restore.
        /// </summary>
        private const string OLD_PARATEXT_PROJECTS_DIRECTORY = "My Paratext Projects";

        /// <summary>
        /// Counts of just-in-time backups (".bad" files under a Debug folder) that CategorizeFiles
        /// finds. Split by whether the name ends in ".indd.bad"; shown in the GetConfiguration
        /// check box texts.
        /// </summary>
        private static int justInTimeDocumentCount;
        private static int justInTimeFileCount;
        /// <summary>
        /// Every region catalog parsed from the backup's FontCatalog7.xml. It is an empty list when
        /// that member is absent or cannot be parsed.
        /// </summary>
        private static List<FontCatalogRegionItem> restoredFullFontCatalog;

        /// <summary>
        /// Opened by CategorizeFiles, shared by every extract helper, and disposed at the end of
        /// Restore after the number scripts are written.
        /// </summary>
        private static Unzip zipFile;
        /// <summary>
        /// Every member under the projects directory except settings.xml files, including job files
        /// and just-in-time backups.
        /// </summary>
        private static List<ZipMember> projectZipEntries;
        /// <summary>
        /// Empty after CategorizeFiles. SelectInstalledFonts moves into it the fonts whose styles
        /// already exist locally.
        /// </summary>
        private static List<ZipMember> oldFontZipEntries;
        /// <summary>
        /// Starts with every member in a "fonts" folder. What remains after SelectInstalledFonts
        /// counts as not installed.
        /// </summary>
        private static List<ZipMember> newFontZipEntries;
        private static List<ZipMember> numberScriptZipEntries;
        private static List<ZipMember> miscellaneousZipEntries;

        /// <summary>
        /// Region of the secondary job's InDesign version. It stays null when there is no secondary
        /// job.
        /// </summary>
        private static string secondaryIDRegion; // can be null;
        /// <summary>
        /// Catalog from the backup for the chosen InDesign version; ourFontCatalog below is the
        /// local one it is matched against.
        /// </summary>
        private static Dictionary<string, FontFamilyItem> restoredFontCatalog;
        private static Dictionary<string, FontFamilyItem> ourFontCatalog;

        private static string primaryIDRelease;
        private static string primaryIDRegion;
        /// <summary>
        /// The installed InDesign version chosen for the primary job. It can stay null, and Restore
        /// then turns OpenId off.
        /// </summary>
        private static IDApplicationVersion localIDVersion;

        // NOTE: these can be null because some backups don't have InDesign documents:
        private static string primaryJobDirectory;
        /// <summary>
        /// Set only by ConsiderPrimaryJobSpecs when two JobSpecs.ini files form a diglot pair.
        /// </summary>
        private static string secondaryJobDirectory;
        /// <summary>
        /// Raw text of the primary JobSpecs.ini. Its key=value lines are read with regexes
        /// throughout this class.
        /// </summary>
        private static string primaryJobSpecs;
        private static string secondaryJobSpecs;

        /// <summary>
        /// Old GUIDs come from ppProjectGuid in JobSpecs.ini, or from settings.xml for backups
        /// without one. New GUIDs are made in RestoreAllParatextAndPaFiles only when RestoreProject
        /// is set; otherwise they stay null.
        /// </summary>
        private static string oldPrimaryProjectGuid;
        private static string oldSecondaryProjectGuid;
        private static string newPrimaryProjectGuid;
        private static string newSecondaryProjectGuid;

        /// <summary>
        /// Value of ppProjectName. RestorePAIni compares it with the project folder of
        /// primaryJobDirectory before it records the last typesetting job.
        /// </summary>
        private static string primaryProjectName;

        /// <summary>
        /// Menu entry point. It picks a zip, checks that it holds a job and that InDesign is
        /// closed, asks before it overwrites an existing job, then runs Restore with a fixed
        /// configuration. Zip format errors become InvalidPADataException.
        /// </summary>
        public static void ClickRestoreJob()
        {
            // Starts as an empty string so the ZipException handler can still format its message
            // if the failure comes before a file is chosen.
            string restoreZipFile = "";
            try
            {
                using (var fileDialog = new OpenFileDialog())
                {
                    fileDialog.CheckFileExists = true;
                    fileDialog.CheckPathExists = true;
                    fileDialog.DefaultExt = "zip";
                    fileDialog.Filter = "Zip Files|*.zip";
                    fileDialog.InitialDirectory = PAGlobal.AppSettings.GetSetting("General", "lastRestoreFolder", PAGlobal.SettingsDirectory);
                    fileDialog.Title = Localizer.Str("Select File to Restore");
                    if (FormUtilities.PAShowDialog(fileDialog) == DialogResult.Cancel)
                        return;

                    // Remembers the folder so the next dialog opens there.
                    PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", FileUtils.GetFolderName(fileDialog.FileName));
                    restoreZipFile = fileDialog.FileName;
                    Trace.TraceInformation("~~~ Restore {0}", restoreZipFile);
                }

                // Reads the zip once just to find a JobSpecs.ini. Null means no member matched the
                // expected job path.
                var scrTextAndJobName = GetBackupProjectAndJobName(restoreZipFile);
                if (scrTextAndJobName == null)
                {
                    UI.TestableMessageBox("A job specs file could not be found. Are you sure this is a valid PA Job backup?",
                        Localizer.Str("A job specs file could not be found. Are you sure this is a valid PA Job backup?"),
                        Localizer.Str("Restore Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // Keeps asking until InDesign is no longer running or the user cancels, because
                // restored files may be open in it.
                while (scrTextAndJobName != null && IDUtilities.IsIDAppRunning())
                {
                    if (UI.TestableMessageBox("Please make sure all your files are saved, " +
                        "and close InDesign to proceed with the restore.",
                        Localizer.Str("Please make sure all your files are saved, " +
                        "and close InDesign to proceed with the restore."), Localizer.Str("Restore Warning"),
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
                    {
                        return;
                    }
                }

                var scrText = scrTextAndJobName.Item1;
                var jobName = scrTextAndJobName.Item2;
                // A missing project directory only triggers a warning; the user may still
                // continue.
                if (!Directory.Exists(scrText.Directory))
                {
                    if (UI.TestableMessageBox("The project that this job belongs to is not present. " +
                            "Some functionality may not work as expected.",
                            Localizer.Str("The project that this job belongs to is not present. " +
                            "Some functionality may not work as expected."), Localizer.Str("Restore Warning"),
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
                    {
                        return;
                    }
                }

                // Two confirmations come before the whole job folder is deleted recursively. The
                // deletion happens before Restore runs, so a later failure leaves the old job
                // gone.
                if (Directory.Exists(PathUtilities.GetJobDirectory(scrText, jobName)))
                {
                    if (UI.TestableMessageBox("The job that you are restoring already exists. If you continue, " +
                            "the current job will be overwritten and any changes will be lost. Are you sure?",
                            Localizer.Str("The job that you are restoring already exists. If you continue, " +
                            "the current job will be overwritten and any changes will be lost. Are you sure?"), Localizer.Str("Restore Warning"),
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                    {
                        return;
                    }
                    if (UI.TestableMessageBox("There's no way to undo this. Your current data will be lost forever. Are you really sure?",
                        Localizer.Str("There's no way to undo this. Your current data will be lost forever. Are you really sure?"),
                        Localizer.Str("Restore Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                    {
                        return;
                    }
                    Directory.Delete(PathUtilities.GetJobDirectory(scrText, jobName), true);
                }

                // Opens InDesign and the uninstalled fonts only. RestoreProject is false, so
                // project settings and GUIDs are left alone and only the primary job's files are
                // written.
                var configuration = new BackupConfiguration();
                configuration.OpenId = true;
                configuration.ConvertToCS6 = false;
                configuration.OpenNewFonts = true;
                configuration.OpenOldFonts = false;
                configuration.RemoveDocuments = false;
                configuration.RestoreJustInTimeDocuments = false;
                configuration.RestoreJustInTimeFiles = false;
                configuration.RestorePAIniFile = false;
                configuration.ShowFileNameList = false;
                configuration.ShowJobSpecs = false;
                configuration.RestoreProject = false;

                Restore(restoreZipFile, configuration);
            }
            catch (Ionic.Zip.ZipException zipEx)
            {
                // Catches a corrupt or non-zip file from either zip load and rethrows it with a
                // localized message naming the file.
                ErrorUtils.LogException(zipEx);
                var format = "It appears that the zip file \"{0}\" is corrupted or is not a valid ZIP file.";
                var nlsName = string.Format(Localizer.Str(format), restoreZipFile);
                throw new InvalidPADataException(string.Format(format, restoreZipFile), nlsName);
            }
        }

        /// <summary>
        /// PA-694: Find specified project and the job name, to check if it exists.
        /// Note(2018): This is only the primary project; there is no partner project nor
        /// references project, even if they are part of the backup.
        /// </summary>
        private static Tuple<ScrText, string> GetBackupProjectAndJobName(string zipFileName)
        {
            // Uses its own Unzip instance, separate from the static zipFile that CategorizeFiles
            // loads later.
            Unzip zipFile = new();
            zipFile.Load(zipFileName);

            // The job's folder is in the project's PA7 folder, or its InDesign folder (an earlier version's job: the VB program's)
            var ourSettingsFilePathRx = new Regex(DEFAULT_PARATEXT_PROJECTS_DIRECTORY + @"[\\\/]([^\\\/]+)[\\\/](?:PA7|InDesign)[\\\/]([^\\\/]+)[\\\/]" + "JobSpecs.ini".Replace(".", "\\."));
            foreach (ZipMember zipEntry in zipFile.ListAll())
            {
                var settingsMatch = ourSettingsFilePathRx.Match(zipEntry.FileName);
                if (!settingsMatch.Success)
                    continue;

                zipFile.Extract(zipEntry);
                var configContent = Encoding.UTF8.GetString(zipEntry.Data);
                // Lazy capture up to an optional carriage return and a newline. A key that is
                // missing, or that sits on a last line with no newline, yields an empty string,
                // because a failed match's group value is empty.
                var match = Regex.Match(configContent, "ppJobName=(.*?)\r?\n");
                var jobName = match.Groups[1].Value;
                var match2 = Regex.Match(configContent, "ppProjectGuid=(.*?)\r?\n");
                var filename = match2.Groups[1].Value;
                // The project is looked up by the ppProjectGuid value, so the result describes the
                // project as it exists locally, not the backup's copy.
                return new Tuple<ScrText, string>(ScrTextCollection.GetById(HexId.FromStr(filename), null, false), jobName);
            }

            return null;
        }

        /// <summary>
        /// Runs the whole restore. It categorises the members, picks the primary and secondary
        /// jobs, picks the InDesign version and fonts, gets a configuration (a dialog when the
        /// caller passes null), writes files, fixes pointers, opens fonts and InDesign, adds number
        /// scripts and shows the results. Errors are gathered into resultError, shown in red, and
        /// notes into resultInformation.
        /// </summary>
        public static void Restore(string zipFileName, BackupConfiguration configuration)
        {
            ErrorUtils.LogParameters("zipFileName", zipFileName);
            // These GUIDs are static and would otherwise carry over from an earlier restore in the
            // same session.
            oldPrimaryProjectGuid = null;
            newPrimaryProjectGuid = null;
            oldSecondaryProjectGuid = null;
            newSecondaryProjectGuid = null;

            var resultError = "";                      // error string displayed when logging is complete
            var resultInformation = "";                // information string displayed when logging is complete
            var idDocuments = new List<string>();
            var idBooks = new List<string>();
            var jobs = new List<string>();             // List of paths for all jobs restored.
            var jobSpecsList = new Dictionary<string, string>();
            // The returned list holds the project-level settings.xml members; the other static
            // lists and the three output collections are filled as side effects.
            var filesList = CategorizeFiles(zipFileName, idBooks, idDocuments, jobSpecsList, ref resultError);
            // The old font list is not added because it is still empty here. All fonts sit in
            // newFontZipEntries until SelectInstalledFonts runs.
            int fileCount = (checked(filesList.Count + projectZipEntries.Count +
                                            newFontZipEntries.Count +
                                            numberScriptZipEntries.Count +
                                            miscellaneousZipEntries.Count));
            // Must come before GetIDVersionAndFontCatalog, which reads primaryJobSpecs,
            // secondaryJobSpecs and secondaryJobDirectory set here.
            DeterminePrimaryJobSpecs(jobSpecsList);
            var secondaryIDRelease = GetIDVersionAndFontCatalog(ref resultError);

            // Needs restoredFontCatalog and ourFontCatalog from the previous call.
            SelectInstalledFonts(); // Splits newFontEntries into two groups.
            // ".pfb" members are left out of the count because OpenFontFiles writes them but does
            // not launch them. For example a.pfb plus a.pfm counts as 1.
            int restoreNewFonts = newFontZipEntries.Count(n => !n.FileName.EndsWith(".pfb", StringComparison.OrdinalIgnoreCase));
            if (configuration == null)
            {
                configuration = GetConfiguration(fileCount, restoreNewFonts, zipFileName);
            }

            ErrorUtils.LogParameters("Restore configuration:");
            Trace.TraceInformation("                     Show list of Files: " +
                (configuration.ShowFileNameList ? "True" : "False"));
            Trace.TraceInformation("                 Open uninstalled fonts: " +
                (configuration.OpenNewFonts ? "True" : "False"));
            Trace.TraceInformation("           Open already installed fonts: " +
                (configuration.OpenOldFonts ? "True" : "False"));
            Trace.TraceInformation("         Restore just-in-time documents: " +
                (configuration.RestoreJustInTimeDocuments ? "True" : "False"));
            Trace.TraceInformation("             Restore just-in-time files: " +
                (configuration.RestoreJustInTimeFiles ? "True" : "False"));
            Trace.TraceInformation("                      Show JobSpecs.ini: " +
                (configuration.ShowJobSpecs ? "True" : "False"));
            Trace.TraceInformation("        Restore PublishingAssistant.ini: " +
                (configuration.RestorePAIniFile ? "True" : "False"));
            Trace.TraceInformation("                   Open job in InDesign: " +
                (configuration.OpenId ? "True" : "False"));
            Trace.TraceInformation("            Convert documents to ID ???: " +
                (configuration.ConvertToCS6 ? "True" : "False"));
            Trace.TraceInformation("     Remove missing documents from book: " +
                (configuration.RemoveDocuments ? "True" : "False"));

            // Various Ways To Continue
            resultInformation += string.Format(Localizer.Str("The zip file contained {0} file(s)."), fileCount) + Environment.NewLine + Environment.NewLine;
            // Shows the file list and may throw QuietPACancel before anything is written.
            if (configuration.ShowFileNameList)
            {
                ShowFileList(filesList);
            }
            // Must run before ResetCategoryPointers and CreateImportDirectories, which read files
            // this step writes.
            RestoreFiles(configuration, filesList);
            resultInformation = ResetCategoryPointers(idBooks, jobs, resultInformation);
            CreateImportDirectories(jobs);
            DisplayFonts(configuration, restoreNewFonts);
            string miscellaneousDirectory = RestoreMiscellaneousFiles(ref resultInformation, ref resultError);
            RestorePAIni(configuration);
            // Without a local InDesign, opening is turned off, so OpenIDAndBook never touches a
            // null localIDVersion.
            if (localIDVersion == null)
            {
                configuration.OpenId = false;
            }

            resultInformation = OpenIDFiles(configuration, resultInformation, idBooks, idDocuments, secondaryIDRelease, ref resultError);
            resultError = RestoreNumberScripts(resultError);
            // Disposed only after RestoreNumberScripts, the last step that extracts members.
            zipFile.Dispose();
            DisplayResults(resultError, resultInformation, miscellaneousDirectory);
        }

        /// <summary>
        /// Shows errors in red and then information in black in one rich text box, scrolled back to
        /// the top. The miscellaneous folder is passed so the form can refer to it.
        /// </summary>
        private static void DisplayResults(string resultError, string resultInformation, string miscellaneousDirectory)
        {
            using var restoreResults = new RestoreResultsForm();
            restoreResults.rtbResults.Text = "";
            restoreResults.rtbResults.AppendText(Environment.NewLine);
            restoreResults.rtbResults.SelectionColor = Color.Red;
            restoreResults.rtbResults.AppendText(resultError);
            restoreResults.rtbResults.SelectionColor = Color.Black;
            restoreResults.rtbResults.AppendText(resultInformation);
            restoreResults.rtbResults.SelectionStart = 0;
            restoreResults.rtbResults.ScrollToCaret();
            restoreResults.FitText();
            restoreResults.btnClose.Focus();
            restoreResults.miscellaneousDirectory = miscellaneousDirectory;
            restoreResults.
                TestableShowDialog();
        }

        /// <summary>
        /// Copies each backed-up number script into the application's NumberScripts folder. A file
        /// is written only when it is missing or its bytes differ, and each write is reported in
        /// the error text so it shows in red.
        /// </summary>
        private static string RestoreNumberScripts(string resultError)
        {
            foreach (ZipMember numberScriptEntry in numberScriptZipEntries)
            {
                var numberScriptFilePath = Path.Combine(PathUtilities.AppPath, "NumberScripts",
                    Path.GetFileName(numberScriptEntry.FileName));
                zipFile.Extract(numberScriptEntry);
                if (File.Exists(numberScriptFilePath))
                {
                    // Compares the extracted bytes with the file on disk byte by byte. Identical
                    // scripts are left untouched and not reported.
                    if (!numberScriptEntry.Data.SequenceEqual(File.ReadAllBytes(numberScriptFilePath)))
                    {
                        File.WriteAllBytes(numberScriptFilePath, numberScriptEntry.Data);
                        resultError += string.Format(Localizer.Str("The number script \"{0}\" was changed on your system."),
                            Path.GetFileNameWithoutExtension(numberScriptEntry.FileName)) + Environment.NewLine + Environment.NewLine;
                    }
                }
                else
                {
                    File.WriteAllBytes(numberScriptFilePath, numberScriptEntry.Data);
                    resultError += string.Format(Localizer.Str("The number script \"{0}\" was added to your system."),
                            Path.GetFileNameWithoutExtension(numberScriptEntry.FileName)) + Environment.NewLine + Environment.NewLine;
                }
            }

            return resultError;
        }

        /// <summary>
        /// Opens InDesign on the restored jobs and then checks the document metadata. Without a
        /// known primary job directory it only records an error.
        /// </summary>
        private static string OpenIDFiles(BackupConfiguration configuration, string resultInformation, List<string> idBooks,
                                  List<string> idDocuments, string secondaryIDRelease, ref string resultError)
        {
            if (primaryJobDirectory != null)
            {
                if (configuration.ShowJobSpecs)
                {
                    Process.Start(PathUtilities.GetJobSpecsPath(primaryJobDirectory));
                }

                // NOTE: opening partner project before references project, then turning around and opening
                // primary project actually works best:
                if (configuration.OpenId)
                {
                    resultInformation += string.Format(Localizer.Str("The job directory is {0}."), primaryJobDirectory) + Environment.NewLine + Environment.NewLine;
                    resultInformation += string.Format(Localizer.Str("The ID Version is {0} ({1})."), primaryIDRelease, primaryIDRegion) + Environment.NewLine + Environment.NewLine;
                    // The secondary job is opened first. Its returned status text is not kept;
                    // only the primary's goes into the results.
                    if (secondaryJobDirectory != null)
                    {
                        OpenIDAndBook(idBooks, idDocuments, secondaryJobDirectory, new IDApplicationVersion(secondaryIDRelease, secondaryIDRegion),
                            secondaryIDRelease, configuration);
                        // When the two jobs use different releases or regions, InDesign is shut
                        // down so the primary job then opens in its own version.
                        if (primaryIDRelease != secondaryIDRelease || primaryIDRegion != secondaryIDRegion)
                        {
                            IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
                        }
                    }
                    resultInformation += OpenIDAndBook(idBooks, idDocuments, primaryJobDirectory, new IDApplicationVersion(primaryIDRelease, primaryIDRegion), primaryIDRelease, configuration);
                }
                // Runs even when OpenId is false; CheckMetadata then starts InDesign itself if a
                // local version exists.
                resultError = CheckMetadata(configuration, idDocuments, resultError);
            }
            else
            {
                resultError += Localizer.Str("It was not possible to determine the job directory.") + Environment.NewLine + Environment.NewLine;
            }

            return resultInformation;
        }

        /// <summary>
        /// Replaces the application ini with the one in the backup. It keeps the user's current
        /// email, falling back to the registration email, plus the current project and, when the
        /// projects match, the primary job as the last typesetting job.
        /// </summary>
        private static void RestorePAIni(BackupConfiguration configuration)
        {
            if (configuration.RestorePAIniFile)
            {
                foreach (ZipMember miscellaneousMember in miscellaneousZipEntries)
                {
                    if (miscellaneousMember.FileName.EndsWith("publishingassistant.ini", StringComparison.InvariantCultureIgnoreCase))
                    {
                        var paIni = Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistant.ini");
                        string email = "";
                        if (File.Exists(paIni))
                        {
                            // Multiline lets ^ match at any line start; for example a line "email=
                            // x " gives "x".
                            email = Regex.Match(File.ReadAllText(paIni), "^email=(.*)", RegexOptions.Multiline).Groups[1].Value.Trim();
                        }

                        ExtractAndWriteFile(paIni, miscellaneousMember);
                        // The old settings object is dropped and a new one made, so later reads
                        // see the file just written.
                        PAGlobal.AppSettings.ForgetSettings();
                        PAGlobal.AppSettings = new ApplicationSettings();

                        if (string.IsNullOrEmpty(email))
                        {
                            email = RegistrationInfo.DefaultUser.EmailAddress;
                        }

                        PAGlobal.AppSettings.SaveSetting("General", "email", email);
                        if (PAGlobal.CurrentProjectGuid != null)
                        {
                            PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", PAGlobal.CurrentProjectGuid.Id);
                        }

                        var pieces = new PathPieces(primaryJobDirectory);
                        // The last job is recorded only if the job directory's project folder
                        // equals ppProjectName from the primary JobSpecs.ini.
                        if (!string.IsNullOrEmpty(pieces.JobName) && (pieces.ProjectSubdirectory == primaryProjectName))
                        {
                            PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", pieces.JobName);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes every miscellaneous member, flattened to its file name, into DebugRestoreMisc
        /// after clearing that folder. Members with the same name overwrite each other. It lists
        /// them in the information text and reports names outside the four expected ones as errors.
        /// The folder path is returned even when nothing was written.
        /// </summary>
        private static string RestoreMiscellaneousFiles(ref string resultInformation, ref string resultError)
        {
            var miscellaneousDirectory = Path.Combine(PathUtilities.WritableDataDirectory, "DebugRestoreMisc");
            if (miscellaneousZipEntries.Count > 0)
            {
                var miscellaneousFiles = "";
                var unexpectedMiscellaneousFiles = "";
                if (!Directory.Exists(miscellaneousDirectory))
                {
                    Directory.CreateDirectory(miscellaneousDirectory);
                }
                FileUtils.SHDeleteFiles(miscellaneousDirectory, "*.*");
                foreach (ZipMember miscellaneousMember in miscellaneousZipEntries)
                {
                    var fileName = Path.GetFileName(miscellaneousMember.FileName);
                    ExtractAndWriteFile(Path.Combine(miscellaneousDirectory, fileName), miscellaneousMember);
                    var baseName = FileUtils.GetFileName(fileName);
                    miscellaneousFiles += "        " + baseName + Environment.NewLine;
                    // These four names are expected in a backup; any other name is reported.
                    if (baseName != "PublishingAssistant.ini"
                        && baseName != "FontCatalog7.xml"
                        && baseName != "FileList.txt"
                        && baseName != "PublishingAssistantLog.txt")
                    {
                        unexpectedMiscellaneousFiles += "        " + baseName + Environment.NewLine;
                    }
                }

                resultInformation += Localizer.Str("Miscellaneous files have been saved to:") +
                    Environment.NewLine + miscellaneousDirectory + Environment.NewLine + miscellaneousFiles + Environment.NewLine + Environment.NewLine;
                if (!string.IsNullOrEmpty(unexpectedMiscellaneousFiles))
                {
                    resultError += Localizer.Str("Unexpected miscellaneous files:") + Environment.NewLine +
                        unexpectedMiscellaneousFiles + Environment.NewLine + Environment.NewLine;
                }
            }

            return miscellaneousDirectory;
        }

        /// <summary>
        /// Opens font files so the user can install them, then waits for confirmation before
        /// InDesign starts. Once either guard holds, each list is opened according to its own flag.
        /// </summary>
        private static void DisplayFonts(BackupConfiguration configuration, int zipNewFontEntriesCount)
        {
            if (zipNewFontEntriesCount > 0 && configuration.OpenNewFonts ||
                oldFontZipEntries.Count > 0 && configuration.OpenOldFonts)
            {
                if (configuration.OpenNewFonts)
                {
                    OpenFontFiles(newFontZipEntries);
                }
                if (configuration.OpenOldFonts)
                {
                    OpenFontFiles(oldFontZipEntries);
                }
                if (configuration.OpenId)
                {
                    // Ok dialog
                    UI.TestableMessageBox("Press OK when you have installed the fonts and you are ready to start InDesign.",
                        Localizer.Str("Press OK when you have installed the fonts and you are ready to start InDesign."), Localizer.Str("PA Restore"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Each job found from its books gets its JobSpecs.ini and PODSpecs.xml paths rewritten and
        /// an Import folder. OpenIDAndBook later lists "*.ini" in Import when converting, which
        /// needs the folder to exist.
        /// </summary>
        private static void CreateImportDirectories(List<string> jobDirectories)
        {
            foreach (string jobDirectory in jobDirectories)
            {
                UpdateJobPointer(jobDirectory);
                var importFolderPath = Path.Combine(jobDirectory, "Import");
                if (!Directory.Exists(importFolderPath))
                {
                    Directory.CreateDirectory(importFolderPath);
                }
            }
        }

        /// <summary>
        /// Writes all project and job files. InDesign is shut down first, asking to save, and
        /// current job settings are renamed out of the way. With RestoreProject it then makes each
        /// restored project rebuild its book list, and finally sets the current project to the new
        /// primary GUID or, if none was made, the old one.
        /// </summary>
        private static void RestoreFiles(BackupConfiguration configuration, List<ZipMember> ssfZipEntries)
        {
            if (configuration.OpenId && PAGlobal.IDApp != null)
            {
                IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
            }

            // PA-2125: restore over existing ParaText project fails if current job settings files are in use.
            // NOTE: this happens this late in the program, because it can fail because it indirectly might
            // open InDesign documents. This gently renames the job setting files before proceeding.
            HideCurrentJobSettings();
                
            RestoreAllParatextAndPaFiles(ssfZipEntries, projectZipEntries, configuration);
            ScrTextCollection.RefreshScrTexts(true);
            if (configuration.RestoreProject)
            {
                foreach (var zipEntry in ssfZipEntries)
                {
                    // The member's Data is already filled because RestoreAllParatextAndPaFiles
                    // extracted it. The capture takes exactly 40 characters between Guid tags.
                    var originalProjectGuid = Regex.Match(Encoding.UTF8.GetString(zipEntry.Data),
                            "<Guid>(.{40})</Guid>").Groups[1].Value;
                    // The settings file on disk now carries the new GUID, so the old one is mapped
                    // to the new one before lookup.
                    if (originalProjectGuid == oldPrimaryProjectGuid)
                        originalProjectGuid = newPrimaryProjectGuid;
                    else if (originalProjectGuid == oldSecondaryProjectGuid)
                        originalProjectGuid = newSecondaryProjectGuid;
                    var scrText = ScrTextCollection.GetById(HexId.FromStr(originalProjectGuid), null, false);
                    scrText.SetBooksPresent(null); // Book names in text may have changed due to new project
                    scrText.Save();
                }
            }

            // Throws if both GUIDs are null, for example when no JobSpecs.ini held a ppProjectGuid
            // and RestoreProject was off.
            PAGlobal.CurrentProjectGuid = HexId.FromStr(newPrimaryProjectGuid ?? oldPrimaryProjectGuid);
        }

        /// <summary>
        /// PA-2125: HERE be dragons! Restoring a project that is already in the ParaTextProjects
        /// directory may fail if the current job settings files are already in use. What to do?
        /// Recall that Windows will continue to let you rename/move a file that is open, but
        /// you can't actually delete or write over the existing file, and you can't read from the
        /// file you've renamed. So we rename these files before extracting the zip over them
        /// can lock up everything.
        /// </summary>
        private static void HideCurrentJobSettings()
        {
            // Deletes any earlier ".old" copy and renames each match, so "Job1\JobSpecs.ini"
            // becomes "Job1\JobSpecs.ini.old". Only the top level of the folder is searched.
            void HideFiles(string path, string searchPattern)
            {
                foreach (var settingsFile in Directory.EnumerateFiles(path, searchPattern))
                {
                    var renamedFile = $"{settingsFile}.old";
                    File.Delete(renamedFile);
                    File.Move(settingsFile, renamedFile);
                }
            }

            void HideJobFiles(string jobDirectory)
            {
                // Also covers a null directory, because Directory.Exists returns false for null.
                if (!Directory.Exists(jobDirectory))
                    return;
                HideFiles(jobDirectory, "*.txt");
                HideFiles(jobDirectory, "*.ini");
                HideFiles(jobDirectory, "*.xml");
                HideFiles(jobDirectory, "*.py");
                HideFiles(jobDirectory, "*.idml");
            }

            HideJobFiles(primaryJobDirectory);
            if (secondaryJobDirectory != null)
                HideJobFiles(secondaryJobDirectory);
        }

        /// <summary>
        /// Writes every member name from all categories to temp.txt in the settings directory,
        /// opens it, and asks whether to go on. Answering No throws QuietPACancel before any file
        /// is restored.
        /// </summary>
        private static void ShowFileList(List<ZipMember> ssfZipEntries)
        {
            File.Delete(Path.Combine(PAGlobal.SettingsDirectory, "temp.txt"));
            var filesAsString = GetFileList(ssfZipEntries) +
                                    GetFileList(projectZipEntries) +
                                    GetFileList(newFontZipEntries) +
                                    GetFileList(oldFontZipEntries) +
                                    GetFileList(numberScriptZipEntries) +
                                    GetFileList(miscellaneousZipEntries);
            FileUtils.WriteTextToFile(filesAsString,
                Path.Combine(PAGlobal.SettingsDirectory, "temp.txt"), Paratext.Data.Encodings.StringEncoders.UTF8);
            ShellUtilities.OpenFileInApplication("temp.txt", PAGlobal.SettingsDirectory);
            if (UI.TestableMessageBox("Do you want to continue with the restore?",
                Localizer.Str("Do you want to continue with the restore?"),
                Localizer.Str("Continue?"),
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
            {
                throw new QuietPACancel("User cancelled restore after seeing file list.");
            }
        }

        /// <summary>
        /// Starts or finds InDesign for the local version and turns off its dialogs. It checks each
        /// restored ".indd" that sits in a job, other than MasterDoc.indd, for changed metadata,
        /// and collects the messages as errors. InDesign is shut down afterwards unless the job is
        /// to stay open.
        /// </summary>
        private static string CheckMetadata(BackupConfiguration configuration, List<string> idDocuments, string resultError)
        {
            var metadataMessage = "";
            if (localIDVersion != null)
            {
                IDUtilities.FindOrCreateIdAppObject(localIDVersion);
            }
            if (PAGlobal.IDApp != null)
            {
                PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
                foreach (string idFilePath in idDocuments)
                {
                    // Both checks are case-sensitive ordinal suffix tests.
                    if (idFilePath.EndsWith(".indd", StringComparison.InvariantCulture))
                    {
                        if (idFilePath.EndsWith("MasterDoc.indd", StringComparison.InvariantCulture))
                            continue;
                        try
                        {
                            var pieces = new PathPieces(idFilePath);
                            if (pieces.JobName != null)
                            {
                                var messageLine = DocumentMetadata.CheckForChangedMetadata(idFilePath, false);
                                if (messageLine.Length > 0)
                                {
                                    metadataMessage += messageLine + Environment.NewLine;
                                }
                            }
                        }
                        catch (COMException comError)
                        {
                            // These two COM error codes mark the document as corrupted and the
                            // loop continues. Any other COM error ends the restore.
                            if (comError.ErrorCode == 3588 || comError.ErrorCode == -2147467259)
                            {
                                metadataMessage += string.Format(Localizer.Str("{0} is corrupted."), Path.GetFileName(idFilePath)) + Environment.NewLine;
                            }
                            else
                            {
                                throw;
                            }
                        }
                    }
                }
                // Interaction is restored only on the normal path; a rethrown COM error leaves the
                // dialogs switched off.
                PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idInteractWithAll;
                if (!configuration.OpenId)
                {
                    IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
                }
            }

            if (metadataMessage != "")
            {
                resultError += metadataMessage + Environment.NewLine + Environment.NewLine;
            }

            return resultError;
        }

        /// <summary>
        /// Besides relinking images, it builds the list of job folders from the folders of the
        /// restored ".indb" books, without duplicates. For each job with a page definition file it
        /// points missing category images at a file of the same name in the job's "Category Images"
        /// folder, saving and noting it when anything changed.
        /// </summary>
        private static string ResetCategoryPointers(List<string> idBooks, List<string> jobs, string resultInformation)
        {
            foreach (var idBookFile in idBooks)
            {
                var bookDirectory = FileUtils.GetFolderName(idBookFile);
                if (!jobs.Contains(bookDirectory))
                {
                    jobs.Add(bookDirectory);
                }

                if (SBUtilities.DeserializableFileExists(bookDirectory))
                {
                    var categoryImagesChanged = false;
                    SBPageDefinition sbPgDef = null;
                    // A corrupted page definition leaves sbPgDef null, so that job is skipped
                    // instead of stopping the restore.
                    ErrorUtils.IgnoreError<PACorruptedFileException>("Don't abort the  restore if the page definition file is corrupted.",
                        () => sbPgDef = SBPageDefinition.InitializeFromFile(bookDirectory));
                    if (sbPgDef != null)
                    {
                        foreach (var sbCat in sbPgDef.CategoryDefs)
                        {
                            // Only categories that use their own settings, name an image and whose
                            // image path no longer exists are considered; the replacement is used
                            // only if it exists.
                            if (sbCat.UseCategorySettings && sbCat.ImageFileName != "" && !File.Exists(sbCat.ImageFileName))
                            {
                                var newCategoryImagePath = Path.Combine(bookDirectory, "Category Images", FileUtils.GetFileName(sbCat.ImageFileName));
                                if (File.Exists(newCategoryImagePath))
                                {
                                    sbCat.ImageFileName = newCategoryImagePath;
                                    categoryImagesChanged = true;
                                }
                            }
                        }
                    }

                    if (categoryImagesChanged)
                    {
                        sbPgDef.SaveChanges(bookDirectory);
                        resultInformation += Localizer.Str("Category image files have been relocated to "
                            + "the job's ''Category Images'' directory. You may need to relink them in "
                            + "the InDesign documents.") + Environment.NewLine + Environment.NewLine;
                    }
                }
            }

            return resultInformation;
        }

        /// <summary>
        /// Moves a backed-up font to the installed list when some style in the backup catalog has
        /// the same file name (case-insensitive) and a local catalog style has the same full name.
        /// In test mode every font counts as installed.
        /// </summary>
        private static void SelectInstalledFonts()
        {
            if (UI.TestMode)
            {
                oldFontZipEntries = newFontZipEntries;
                newFontZipEntries = new List<ZipMember>();
                return;
            }
            
            // Iterates over a copy because members are removed from the list inside the loop.
            foreach (var fontEntry in newFontZipEntries.ToArray())
            {
                foreach (var fontFamily in restoredFontCatalog)
                {
                    foreach (var fontStyle in fontFamily.Value.FontStyleList)
                    {
                        if (!string.Equals(Path.GetFileName(fontStyle.Value.FileName),
                                Path.GetFileName(fontEntry.FileName),
                                StringComparison.InvariantCultureIgnoreCase))
                            continue;

                        foreach (var ourFontFamily in ourFontCatalog)
                        {
                            foreach (var ourFontStyle in ourFontFamily.Value.FontStyleList)
                            {
                                if (fontStyle.Value.FullName == ourFontStyle.Value.FullName)
                                {
                                    oldFontZipEntries.Add(fontEntry);
                                    newFontZipEntries.Remove(fontEntry);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets various variables that determine which project stores metadataJobSpecs.ini.
        /// (We expect this to happen at most twice. Note: at this time, we don't expect this
        /// to happen (unless the partner project is directly part of the backup, but that
        /// doesn't usually happen). So, assume jobSpecsList.Count == 1.)
        /// </summary>
        private static void DeterminePrimaryJobSpecs(Dictionary<string, string> jobSpecsList)
        {
            // All primary and secondary fields are cleared first. With no JobSpecs.ini they stay
            // null, which later makes OpenIDFiles report that the job directory is unknown.
            secondaryJobSpecs = null;
            secondaryJobDirectory = null;
            oldSecondaryProjectGuid = null;
            primaryJobSpecs = null;
            primaryJobDirectory = null;
            primaryProjectName = null;
            if (jobSpecsList.Count == 1)
            {
                primaryJobSpecs = jobSpecsList.First().Value;
                // The key is the job path relative to the projects folder, for example
                // "ABC\PA7\Job1". It is joined to the settings directory and passed through
                // CalculateNewParatextPath for "_projectsById" folders.
                primaryJobDirectory = CalculateNewParatextPath(Path.Combine(ScrTextCollection.SettingsDirectory, jobSpecsList.First().Key));
                // ".*" stops before a newline but keeps a carriage return, which Trim removes.
                oldPrimaryProjectGuid = Regex.Match(jobSpecsList.First().Value, "ppProjectGuid=(.*)").Groups[1].Value.Trim();
                primaryProjectName = Regex.Match(jobSpecsList.First().Value, "ppProjectName=(.*)").Groups[1].Value.Trim();
            }
            else if (jobSpecsList.Count > 1)
            {
                // Only the first and last entries are tried, in both orders. If neither is the
                // diglot secondary of the other, the restore stops.
                if (!ConsiderPrimaryJobSpecs(jobSpecsList.First(), jobSpecsList.Last()))
                {
                    if (!ConsiderPrimaryJobSpecs(jobSpecsList.Last(), jobSpecsList.First()))
                    {
                        throw new InvalidPADataException("Publishing Assistant was unable to determine the "
                                                         + "primary project and job.", Localizer.Str("Publishing Assistant was unable to determine the "
                                                                                                     + "primary project and job."));
                    }
                }
            }
        }

        /// <summary>
        /// Returns true, and sets the primary and secondary fields, when jobPair1 is the diglot
        /// secondary job of jobPair2. That requires pair 2's ppDiglot to start with "y" and pair
        /// 1's key to equal pair 2's secondary project and job joined through PA7. For example
        /// ppDiglotSecondaryProject=XYZ and ppDiglotSecondaryProjectJob=Job2 give "XYZ\PA7\Job2",
        /// compared case-insensitively.
        /// </summary>
        private static bool ConsiderPrimaryJobSpecs(KeyValuePair<string, string> jobPair1, KeyValuePair<string, string> jobPair2)
        {
            var parsedConfigJobJobFolderPath1 = jobPair1.Key;
            var diglotSecondaryProject = Regex.Match(jobPair2.Value, "ppDiglotSecondaryProject=(.*)").Groups[1].Value.Trim() +
                                             Path.DirectorySeparatorChar + "PA7" + Path.DirectorySeparatorChar + Regex.Match(jobPair2.Value, "ppDiglotSecondaryProjectJob=(.*)").Groups[1].Value.Trim();
            var isDiglotsValue = Regex.Match(jobPair2.Value, "ppDiglot=(.*)").Groups[1].Value.Trim();
            if (parsedConfigJobJobFolderPath1.Equals(diglotSecondaryProject, StringComparison.CurrentCultureIgnoreCase) &&
                isDiglotsValue.StartsWith("y", StringComparison.OrdinalIgnoreCase))
            {
                primaryJobDirectory = CalculateNewParatextPath(Path.Combine(ScrTextCollection.SettingsDirectory, jobPair2.Key));
                secondaryJobDirectory = CalculateNewParatextPath(Path.Combine(ScrTextCollection.SettingsDirectory, jobPair1.Key));
                primaryJobSpecs = jobPair2.Value;
                secondaryJobSpecs = jobPair1.Value;
                oldPrimaryProjectGuid = Regex.Match(jobPair2.Value, "ppProjectGuid=(.*)").Groups[1].Value.Trim();
                oldSecondaryProjectGuid = Regex.Match(jobPair1.Value, "ppProjectGuid=(.*)").Groups[1].Value.Trim();
                primaryProjectName = Regex.Match(jobPair2.Value, "ppProjectName=(.*)").Groups[1].Value.Trim();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Shows the debug restore dialog, with counts in the option texts and defaults chosen from
        /// what was found, and copies the check boxes into a new configuration. Cancel throws
        /// QuietPACancel. In test mode the dialog is not shown and the defaults are used. Unlike
        /// ClickRestoreJob, RestoreProject is always true here.
        /// </summary>
        private static BackupConfiguration GetConfiguration(int fileCount, int zipNewFontEntriesCount, string zipFileName)
        {
            var configuration = new BackupConfiguration();
            using (var restoreDebug = new DebugRestoreForm())
            {
                restoreDebug.cbShowFileList.Checked = false;
                restoreDebug.cbShowFileList.Text = string.Format(Localizer.Str("Show list of files ({0} file(s) in total)"), fileCount);

                restoreDebug.cbOpenNewFonts.Checked = zipNewFontEntriesCount > 0;
                restoreDebug.cbOpenNewFonts.Text =
                    string.Format(Localizer.Str("Open uninstalled fonts ({0} font(s) in total)"), zipNewFontEntriesCount);

                restoreDebug.cbOpenOldFonts.Checked = false;
                restoreDebug.cbOpenOldFonts.Text =
                    string.Format(Localizer.Str("Open already installed fonts ({0} font(s) in total)"), oldFontZipEntries.Count);

                restoreDebug.uiRestoreJustInTimeDocumentsCheckBox.Checked = false;
                restoreDebug.uiRestoreJustInTimeDocumentsCheckBox.Text =
                    string.Format(Localizer.Str("Restore just-in-time backups ({0} document(s) in total)"), justInTimeDocumentCount);
                restoreDebug.uiRestoreJustInTimeFilesCheckBox.Checked = false;
                restoreDebug.uiRestoreJustInTimeFilesCheckBox.Text =
                    string.Format(Localizer.Str("Restore just-in-time backups ({0} file(s) in total)"), justInTimeFileCount);

                restoreDebug.cbShowJobSpecs.Checked = false;
                restoreDebug.cbRestorePAIni.Checked = false;
                restoreDebug.cbOpenID.Checked = false;
                restoreDebug.cbConvertToCS6.Checked = false;
                restoreDebug.cbRemoveDocuments.Checked = false;

                if (!UI.TestMode)
                {
                    // For these two PADeveloper flags, more options start checked. The
                    // just-in-time boxes are checked only when such files exist and the zip name
                    // contains "Exception_Backup".
                    if (PADeveloper.IsTelletor || PADeveloper.IsAltalix)
                    {
                        restoreDebug.uiRestoreJustInTimeDocumentsCheckBox.Checked =
                            (justInTimeDocumentCount > 0) && zipFileName.Contains("Exception_Backup");
                        restoreDebug.uiRestoreJustInTimeFilesCheckBox.Checked =
                            (justInTimeFileCount > 0) && zipFileName.Contains("Exception_Backup");

                        restoreDebug.cbRestorePAIni.Checked = true;
                        restoreDebug.cbOpenID.Checked = true;
                        restoreDebug.cbRemoveDocuments.Checked = true;
                    }
                }

                // Conversion starts checked only when a local InDesign exists with a release name
                // different from the backup's; otherwise the box is disabled.
                if (localIDVersion != null && localIDVersion.ReleaseName != primaryIDRelease)
                {
                    restoreDebug.cbConvertToCS6.Checked = true;
                    restoreDebug.cbConvertToCS6.Text =
                        string.Format(Localizer.Str("Convert documents from {0} to {1}. (requires InDesign)"), primaryIDRelease, localIDVersion.ReleaseName);
                }
                else
                {
                    restoreDebug.cbConvertToCS6.Checked = false;
                    restoreDebug.cbConvertToCS6.Enabled = false;
                    restoreDebug.cbConvertToCS6.Text = String.Format(Localizer.Str("Convert documents to {0}. (requires InDesign)"), primaryIDRelease);
                }

                if (!UI.TestMode && DialogResult.Cancel == FormUtilities.PAShowDialog(restoreDebug))
                {
                    throw new QuietPACancel("User cancelled restore.");
                }

                configuration.ConvertToCS6 = restoreDebug.cbConvertToCS6.Checked;
                configuration.ShowJobSpecs = restoreDebug.cbShowJobSpecs.Checked;
                configuration.ShowFileNameList = restoreDebug.cbShowFileList.Checked;
                configuration.OpenId = restoreDebug.cbOpenID.Checked;
                configuration.OpenNewFonts = restoreDebug.cbOpenNewFonts.Checked;
                configuration.OpenOldFonts = restoreDebug.cbOpenOldFonts.Checked;
                configuration.RestorePAIniFile = restoreDebug.cbRestorePAIni.Checked;
                configuration.RestoreJustInTimeDocuments = restoreDebug.uiRestoreJustInTimeDocumentsCheckBox.Checked;
                configuration.RestoreJustInTimeFiles = restoreDebug.uiRestoreJustInTimeFilesCheckBox.Checked;
                configuration.RemoveDocuments = restoreDebug.cbRemoveDocuments.Checked;
                configuration.RestoreProject = true;
            }

            return configuration;
        }

        /// <summary>
        /// Determine which InDesign version the files are for, and whether their font catalog
        /// matches any of the installed InDesign versions.
        /// </summary>
        private static string GetIDVersionAndFontCatalog(ref string resultError)
        {
            string secondaryIDRelease = null; // InDesign version of secondary job; null if there isn't one.
            secondaryIDRegion = null;
            if (secondaryJobDirectory != null)
            {
                secondaryIDRelease = Regex.Match(secondaryJobSpecs, "ppIDVersion=(.*)").Groups[1].Value.Trim();
                secondaryIDRegion = Regex.Match(secondaryJobSpecs, "ppIDVersionRegion=(.*)").Groups[1].Value.Trim();
            }
            ourFontCatalog = new Dictionary<string, FontFamilyItem>();
            primaryIDRelease = null;
            primaryIDRegion = null;
            localIDVersion = null;
            if (primaryJobSpecs != null)
            {
                primaryIDRelease = Regex.Match(primaryJobSpecs, "ppIDVersion=(.*)").Groups[1].Value.Trim();
                primaryIDRegion = Regex.Match(primaryJobSpecs, "ppIDVersionRegion=(.*)").Groups[1].Value.Trim();
                var lookupRelease = primaryIDRelease;
                var idVersion = new IDApplicationVersion(primaryIDRelease, primaryIDRegion);
                // When the region is known, the parsed version's release name is used for the
                // lookup instead of the raw text.
                if (idVersion.IDRegion != IDRegions.None)
                {
                    lookupRelease = idVersion.ReleaseName;
                }
                var backupTypesetter = Regex.Match(primaryJobSpecs, "ppNRComposer=(.*)").Groups[1].Value.Trim();
                if (backupTypesetter.Contains("Graphite"))
                {
                    // A ppNRComposer value containing "Graphite" is noted in the error text.
                    resultError += string.Format(Localizer.Str("This job uses {0}."), "GRIND") + Environment.NewLine + Environment.NewLine;
                }
                if (lookupRelease != "")
                {
                    var availableIDVersions = IDUtilities.GetAllInstalledIDVersions();
                    localIDVersion = availableIDVersions.FirstOrDefault(v => (v.ReleaseName == lookupRelease) && (v.RegionName == primaryIDRegion));
                    if (localIDVersion == null)
                    {
                        if (lookupRelease.StartsWith("CS", StringComparison.InvariantCulture))
                        {
                            localIDVersion = availableIDVersions.FirstOrDefault(v => (v.ReleaseName == "CS6") && (v.RegionName == primaryIDRegion));
                        }
                        if (localIDVersion == null)
                        {
                            // With no installed version in that region, localIDVersion can remain
                            // null.
                            localIDVersion = IDUtilities.GetAllInstalledIDVersions().Where(v => (v.RegionName == primaryIDRegion)).Max();
                        }
                    }
                    // The backup catalog entry whose key matches the local version's catalog key
                    // is used; without a match, the largest catalog in the backup is used.
                    var restoredFontCatalogIndex = localIDVersion?.FontCatalogKey ?? "";
                    var fontCatalogRegionItem = restoredFullFontCatalog.FirstOrDefault(item => item.Key == restoredFontCatalogIndex);
                    restoredFontCatalog = fontCatalogRegionItem != null ? fontCatalogRegionItem.Value : FontCatalog.GetLargestFontCatalog(restoredFullFontCatalog);
                    // In test mode ourFontCatalog stays the empty dictionary set above, which
                    // SelectInstalledFonts does not read in that mode.
                    if (!UI.TestMode)
                    {
                        var wasUpToDate = false;
                        var fullDatabaseWasUpToDate = false;
                        var ourFontCatalogIndex = localIDVersion?.FontCatalogKey ?? "";
                        if (ourFontCatalogIndex.Length > 0)
                        {
                            ourFontCatalog = FontCatalog.GetFontCatalog(ourFontCatalogIndex, out wasUpToDate, out fullDatabaseWasUpToDate);
                        }
                        // An empty key leaves wasUpToDate false. The local catalog is then rebuilt
                        // for localIDVersion if the full database was current, or else the largest
                        // local catalog is taken.
                        if (!wasUpToDate)
                        {
                            ourFontCatalog = (fullDatabaseWasUpToDate) ? FontUtilities.QuickForceFontCatalogUpdate(localIDVersion) : FontCatalog.GetLargestFontCatalog();
                        }
                    }
                }
                else
                {
                    restoredFontCatalog = FontCatalog.GetLargestFontCatalog(restoredFullFontCatalog);
                    ourFontCatalog = FontCatalog.GetLargestFontCatalog();
                }
            }
            else
            {
                restoredFontCatalog = FontCatalog.GetLargestFontCatalog(restoredFullFontCatalog);
                ourFontCatalog = FontCatalog.GetLargestFontCatalog();
            }

            return secondaryIDRelease;
        }

        /// <summary>
        /// Resets the static lists, loads the zip with UTF-8 names and sorts each member.
        /// Project-level settings.xml files are returned; other project members go to
        /// projectZipEntries, with books, documents and JobSpecs.ini text noted along the way.
        /// Members in "fonts" and "numberscripts" folders get their own lists, and everything else
        /// counts as miscellaneous, where FontCatalog7.xml is also parsed.
        /// </summary>
        private static List<ZipMember> CategorizeFiles(string zipFileName, List<string> idBooks, List<string> idDocuments, Dictionary<string, string> jobSpecsList, ref string resultError)
        {
            justInTimeDocumentCount = 0;
            justInTimeFileCount = 0;
            restoredFullFontCatalog = new List<FontCatalogRegionItem>();
            zipFile = new Unzip();
            var otherFilesList = new List<ZipMember>();
            projectZipEntries = new List<ZipMember>();
            oldFontZipEntries = new List<ZipMember>();
            newFontZipEntries = new List<ZipMember>();
            numberScriptZipEntries = new List<ZipMember>();
            miscellaneousZipEntries = new List<ZipMember>();
            var indMembers = 0;
            var paMembers = 0;
            zipFile.Load(zipFileName, Encoding.UTF8);
            foreach (ZipMember zipEntry in zipFile.ListAll())
            {
                try
                {
                    // Members under InDesign and under PA7 folders are counted to spot a backup
                    // from before PA7 once the loop ends.
                    if (zipEntry.FileName.Contains("/InDesign/") || zipEntry.FileName.Contains(@"\InDesign\"))
                    {
                        indMembers = checked(indMembers + 1);
                    }
                    if (zipEntry.FileName.Contains("/PA7/") || zipEntry.FileName.Contains(@"\PA7\"))
                    {
                        paMembers = checked(paMembers + 1);
                    }

                    // Skip any sub-directories.
                    if (Path.GetFileName(zipEntry.FileName).Length == 0)
                    {
                        continue;
                    }

                    if (zipEntry.FileName.Contains(OLD_PARATEXT_PROJECTS_DIRECTORY))
                    {
                        var format = $"This backup contains {zipEntry.FileName}. It is probably not a PA 6.x backup.";
                        var nlsName = Localizer.Str(format);
                        throw new InvalidPADataException(format, nlsName);
                    }
                    if (zipEntry.FileName.Contains(DEFAULT_PARATEXT_PROJECTS_DIRECTORY))
                    {
                        if (zipEntry.FileName.EndsWith("/settings.xml", StringComparison.OrdinalIgnoreCase) ||
                            zipEntry.FileName.EndsWith("\\settings.xml", StringComparison.OrdinalIgnoreCase))
                        {
                            // Drops the first path part (the projects folder) and parses the rest
                            // under the settings directory.
                            var backupProjectFilePath = zipEntry.FileName.Replace('/', Path.DirectorySeparatorChar);
                            var index = backupProjectFilePath.IndexOf(Path.DirectorySeparatorChar);
                            var pieces = new PathPieces(Path.Combine(ScrTextCollection.SettingsDirectory,
                                                            backupProjectFilePath.Substring(index + 1)));
                            // A settings.xml that PathPieces places in a project folder with no
                            // job part is project settings; one inside a job is kept only as a
                            // miscellaneous file.
                            if ((pieces.ProjectSubdirectory != null) && (pieces.Jobs == null))
                            {
                                otherFilesList.Add(zipEntry);
                            }
                            else
                            {
                                miscellaneousZipEntries.Add(zipEntry);
                            }
                        }
                        else
                        {
                            projectZipEntries.Add(zipEntry);
                            if (IsJustInTimeBackup(zipEntry.FileName))
                            {
                                // A ".indd.bad" name counts as a just-in-time document and any
                                // other ".bad" as a just-in-time file.
                                if (zipEntry.FileName.EndsWith(".indd.bad", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    justInTimeDocumentCount = checked(justInTimeDocumentCount + 1);
                                }
                                else
                                {
                                    justInTimeFileCount = checked(justInTimeFileCount + 1);
                                }
                            }
                            else if (zipEntry.FileName.EndsWith(".indb", StringComparison.OrdinalIgnoreCase))
                            {
                                idBooks.Add(CalculateNewParatextPath(zipEntry.FileName));
                            }
                            else if (zipEntry.FileName.EndsWith(".indd", StringComparison.OrdinalIgnoreCase))
                            {
                                idDocuments.Add(CalculateNewParatextPath(zipEntry.FileName));
                            }
                            else if (zipEntry.FileName.EndsWith("JobSpecs.ini", StringComparison.OrdinalIgnoreCase) && (ContainsSubDirectory(zipEntry, "PA7") || ContainsSubDirectory(zipEntry, "InDesign")))
                            {
                                zipFile.Extract(zipEntry);
                                var configContent = Encoding.UTF8.GetString(zipEntry.Data);
                                // For "My Paratext 8 Projects/ABC/PA7/Job1/JobSpecs.ini",
                                // GetDirectoryName gives the folder and the 23-character prefix is
                                // cut, leaving "ABC\PA7\Job1". A second spec with the same key
                                // makes Add throw ArgumentException, which the catch below
                                // swallows, so the first one stays.
                                var jobDirectory = Path.GetDirectoryName(zipEntry.FileName).Substring(DEFAULT_PARATEXT_PROJECTS_DIRECTORY.Length + 1);
                                jobSpecsList.Add(jobDirectory, configContent);
                            }
                        }
                    }
                    else if (ContainsSubDirectory(zipEntry, "fonts"))
                    {
                        newFontZipEntries.Add(zipEntry);
                    }
                    else if (ContainsSubDirectory(zipEntry, "numberscripts"))
                    {
                        numberScriptZipEntries.Add(zipEntry);
                    }
                    else
                    {
                        miscellaneousZipEntries.Add(zipEntry);
                        if (zipEntry.FileName.EndsWith("FontCatalog7.xml", StringComparison.OrdinalIgnoreCase))
                        {
                            zipFile.Extract(zipEntry);
                            var data = zipEntry.Data;
                            try
                            {
                                restoredFullFontCatalog = FontCatalog.Load(data);
                            }
                            catch (Exception)
                            {
                                restoredFullFontCatalog = new List<FontCatalogRegionItem>();
                            }
                        }
                    }
                }
                catch (ArgumentException)
                {
                }
            }
            // More InDesign members than PA7 members triggers the question; any answer but Yes
            // cancels quietly.
            if (indMembers > paMembers)
            {
                if (UI.TestableMessageBox("This looks like a debug backup previous to Publishing Assistant 7. "
                        + "Do you really want to restore it in Publishing Assistant 7?", Localizer.Str("This looks like a debug backup previous to Publishing Assistant 7. "
                        + "Do you really want to restore it in Publishing Assistant 7?"), Localizer.Str("Restore Problem"),
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) != DialogResult.Yes)
                {
                    throw new QuietPACancel("The user decided not to restore this job.");
                }
            }

            if (restoredFullFontCatalog.Count == 0)
            {
                resultError += Localizer.Str("The font catalog was missing.") + Environment.NewLine + Environment.NewLine;
            }
            return otherFilesList;
        }

        /// <summary>
        /// Prepares and opens one job in InDesign. A release not starting with "CS", "CC " or "ID "
        /// is refused with a message. With conversion it rewrites the release in JobSpecs.ini and
        /// the Import ini files. It then opens the job's books, and when the version or secondary
        /// GUID changed, stamps the new values into each document's metadata. Returns status text
        /// for the results.
        /// </summary>
        private static string OpenIDAndBook(List<string> idBooks, List<string> idDocuments, string jobDirectory,
                                            IDApplicationVersion originalIDVersion, string originalIDRelease, BackupConfiguration configuration)
        {
            var metadataStatus = "";

            // Change job's ID version in jobspecs file (for book opening)
            var jobSpecsFile = PathUtilities.GetJobSpecsPath(jobDirectory);
            // Read before the check, so a missing JobSpecs.ini throws here.
            var originalJobSpecsContent = File.ReadAllText(jobSpecsFile);
            try
            {
                if (!originalIDRelease.StartsWith("CS", StringComparison.InvariantCulture) &&
                    !originalIDRelease.StartsWith("CC ", StringComparison.InvariantCulture) &&
                    !originalIDRelease.StartsWith("ID ", StringComparison.InvariantCulture))
                {
                    return string.Format(Localizer.Str("InDesign couldn't be opened because the "
                                                 + "InDesign version ({0}) doesn't make sense."), originalIDRelease) + Environment.NewLine + Environment.NewLine;
                }
            }
            catch (ArgumentOutOfRangeException)
            {
                return string.Format(Localizer.Str("InDesign couldn't be opened because the "
                                             + "InDesign version (\"{0}, {1}\") doesn't make sense."), primaryIDRelease, primaryIDRegion) + Environment.NewLine + Environment.NewLine;
            }

            if (configuration.OpenId)
            {
                // Every "=X" in JobSpecs.ini becomes "=Y", where X is the original release and Y
                // the local one. The Import ini files use "= X" with a space, so they get a
                // separate replacement.
                if (configuration.ConvertToCS6 && (originalIDVersion.ReleaseName != localIDVersion.ReleaseName))
                {
                    var newJobSpecsContent = originalJobSpecsContent.Replace("=" + originalIDRelease, "=" + localIDVersion.ReleaseName);
                    File.WriteAllText(jobSpecsFile, newJobSpecsContent);
                    var jobSpecsFiles = Directory.GetFiles(Path.Combine(jobDirectory, "Import"), "*.ini");
                    foreach (var jobSettingsFile in jobSpecsFiles)
                    {
                        var content = File.ReadAllText(jobSettingsFile, Encoding.UTF8);
                        content = content.Replace("= " + originalIDRelease, "= " + localIDVersion.ReleaseName);
                        File.WriteAllText(jobSettingsFile, content, Encoding.UTF8);
                    }
                    IDUtilities.FindOrCreateIdAppObject(localIDVersion);
                }
                else
                {
                    IDUtilities.FindOrCreateIdAppObject(originalIDVersion);
                }

                // PA-887, PA-1007: Fix information in metadata of documents when needed (e.g. older to newer, or pre-7 directories to new directories)
                OpenIDBooks(idBooks, jobDirectory, configuration);
                IDUtilities.CloseIDLibraries();
                // OpenId is true here, so Restore has already ensured localIDVersion is not null.
                if ((originalIDVersion.ReleaseName != localIDVersion.ReleaseName) ||
                    (oldSecondaryProjectGuid != newSecondaryProjectGuid))
                {
                    PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
                    foreach (string idFilePath in idDocuments)
                    {
                        try
                        {
                            // Only documents under this job's folder are opened, so the primary
                            // and secondary calls each touch their own documents.
                            if (idFilePath.StartsWith(jobDirectory, StringComparison.OrdinalIgnoreCase))
                            {
                                var tempDoc = DocumentMetadata.Metadata((Document)PAGlobal.IDApp.Open(idFilePath, true, idOpenOptions.idDefaultValue));
                                tempDoc[MtData.mtIDVersion] = localIDVersion.ReleaseName;
                                if (newSecondaryProjectGuid != null)
                                    tempDoc[MtData.mtDiglotSecondaryProjectGuid] = newSecondaryProjectGuid;
                                // Saves the active document back to its own path, which the code
                                // expects to be the one just opened.
                                PAGlobal.IDApp.ActiveDocument.Close(idSaveOptions.idYes, idFilePath, "", false);
                            }
                        }
                        catch (COMException comError)
                        {
                            // Only this code is reported as corruption here; other COM errors end
                            // the restore.
                            if (comError.ErrorCode == 3588)
                            {
                                metadataStatus += string.Format(Localizer.Str("{0} is corrupted."), Path.GetFileName(idFilePath)) + Environment.NewLine;
                            }
                            else
                            {
                                throw;
                            }
                        }
                    }
                    PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idInteractWithAll;
                }
            }

            return metadataStatus;
        }

        /// <summary>
        /// Case-insensitive search for "/name/" or "\name\" anywhere in the member name; for
        /// example "x/Fonts/a.ttf" matches "fonts".
        /// </summary>
        private static bool ContainsSubDirectory(ZipMember zipMember, string subDirectory)
        {
            return (zipMember.FileName.Contains("/" + subDirectory + "/", StringComparison.OrdinalIgnoreCase) ||
                zipMember.FileName.Contains('\\' + subDirectory + '\\', StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Writes each font, flattened, into the writable data folder and launches only these
        /// extensions through the shell, which opens them for installing. A failure on one font is
        /// logged and shown, and the loop goes on.
        /// </summary>
        private static void OpenFontFiles(List<ZipMember> zipFontEntries)
        {
            foreach (ZipMember fontEntry in zipFontEntries)
            {
                var fileName = Path.Combine(PathUtilities.WritableDataDirectory, Path.GetFileName(fontEntry.FileName));
                try
                {
                    ExtractAndWriteFile(fileName, fontEntry);
                    if (new[] { ".ttf", ".otf", ".ttc", ".otc", ".pfm", ".fon" }.Contains(Path.GetExtension(fileName), StringComparer.OrdinalIgnoreCase))
                    {
                        Process.Start(fileName);
                    }
                }
                catch (Exception err)
                {
                    ErrorUtils.LogException(err);
                    var format = "Trying to restore {0} encountered this error: {1}.";
                    var nlsName = string.Format(Localizer.Str(format), fontEntry.FileName, err.Message);
                    UI.TestableMessageBox(
                        string.Format(format, fontEntry.FileName, err.Message),
                        nlsName,
                        Localizer.Str("Restore Job"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// One member name per line, in list order.
        /// </summary>
        private static string GetFileList(List<ZipMember> zipMembers)
        {
            string filesAsString = "";
            foreach (ZipMember member in zipMembers)
            {
                filesAsString += member.FileName + Environment.NewLine;
            }
            return filesAsString;
        }

        /// <summary>
        /// Opens each book whose path lies inside jobDirectory. The trailing separator keeps "Job1"
        /// from matching "Job10". COM error 9 stops opening any further books; error 2 becomes
        /// InvalidPADataException; others are rethrown.
        /// </summary>
        private static void OpenIDBooks(List<string> idBookFiles, string jobDirectory, BackupConfiguration configuration)
        {
            foreach (string idBookFile in idBookFiles)
            {
                if (idBookFile.StartsWith(jobDirectory + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase))
                {
                    try
                    {
                        var idBook = PAGlobal.IDApp.IDOpenBook(idBookFile);
                        if (configuration.RemoveDocuments)
                        {
                            idBook.AutomaticPagination = false;
                            IDUtilities.RemoveMissingDocumentsFromBook(idBook);
                        }
                    }
                    catch (COMException comError)
                    {
                        if (comError.ErrorCode == 9)
                        {
                            return;
                        }
                        if (comError.ErrorCode == 2)
                        {
                            throw new InvalidPADataException("InDesign aborted this operation. Maybe it was trying to restore a recovered document.", Localizer.Str("InDesign aborted this operation. Maybe it was trying to restore a recovered document."));
                        }
                        else
                        {
                            throw;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Points a restored job at its new location. It rewrites each ppJobFolder line of
        /// JobSpecs.ini through a temporary file, then rewrites the path elements of PODSpecs.xml
        /// in each "POD*" folder.
        /// </summary>
        private static void UpdateJobPointer(string jobDirectory)
        {
            // Update JobFolderPath in JobSpecsText
            var jobSpecsFile = PathUtilities.GetJobSpecsPath(jobDirectory);
            if (File.Exists(jobSpecsFile))
            {
                // The text is split on the platform newline into at most 99999 parts, and each
                // part is written back with a newline appended.
                var jobSpecsLines = File.ReadAllText(jobSpecsFile).Split(new[] { Environment.NewLine }, 99999, StringSplitOptions.None);
                var tempJobSpecsFile = Path.Combine(jobDirectory, "jobspecs.tmp");
                File.Delete(tempJobSpecsFile);
                using (var writer = File.CreateText(tempJobSpecsFile))
                {
                    foreach (var line in jobSpecsLines)
                    {
                        // The prefix test is case-insensitive, and the line is rewritten as
                        // "ppJobFolder=" plus the new folder.
                        if (line.StartsWith("ppjobfolder", StringComparison.InvariantCultureIgnoreCase))
                        {
                            writer.Write("ppJobFolder=" + jobDirectory + Environment.NewLine);
                        }
                        else
                        {
                            writer.Write(line + Environment.NewLine);
                        }
                    }
                }
                // The original is deleted before the copy so the copy does not fail on an existing
                // file.
                File.Delete(jobSpecsFile);
                File.Copy(tempJobSpecsFile, jobSpecsFile);
                File.Delete(tempJobSpecsFile);
            }

            // Update JobPath in PODSpecs.
            foreach (string submissionsDir in Directory.GetDirectories(jobDirectory, "POD*"))
            {
                // GetDirectories returns full paths, so Path.Combine yields submissionsDir itself.
                var podSpecsFile = Path.Combine(jobDirectory, submissionsDir, "PODSpecs.xml");
                if (!File.Exists(podSpecsFile))
                {
                    continue;
                }
                var podSpecsLines = File.ReadAllLines(podSpecsFile);
                foreach (var pathName in new[] { "BasePath", "submissionBasePath", "JobPath" })
                {
                    // BasePath and submissionBasePath get the POD folder, and JobPath gets the job
                    // folder. Each matching line is replaced whole, so anything else on that line
                    // is lost.
                    var path = jobDirectory;
                    if (pathName != "JobPath")
                        path = Path.Combine(path, submissionsDir);
                    for (int i = 0; i <= podSpecsLines.Length - 1; i++)
                    {
                        if (podSpecsLines[i].Trim().StartsWith("<" + pathName, StringComparison.Ordinal))
                        {
                            podSpecsLines[i] = "<" + pathName + ">" + path + "</" + pathName + ">";
                        }
                    }
                }
                File.WriteAllLines(podSpecsFile, podSpecsLines, Encoding.UTF8);
            }
        }

        /// <summary>
        /// Writes the project and job files. With RestoreProject, each project's settings.xml is
        /// written with a new GUID and a "Restored: " name prefix. The GUID pair is kept in
        /// PAProjectSettings.xml, the loaded project is refreshed, and the old-to-new GUID map is
        /// recorded. Then every project member is written (limited to the primary job without
        /// RestoreProject), JobSpecs.ini GUIDs are updated, and the chosen just-in-time backups are
        /// put back in place.
        /// </summary>
        private static void RestoreAllParatextAndPaFiles(List<ZipMember> ssfZipMembers, List<ZipMember> projectMembers, BackupConfiguration configuration)
        {
            // Write ini file to restore customized settings
            if (configuration.RestoreProject)
            {
                foreach (var ssfMember in ssfZipMembers)
                {
                    var ssfFilePath = CalculateNewParatextPath(ssfMember.FileName);
                    ParatextAwareExtractAndWriteFile(ssfMember, ssfFilePath);
                    var ssfContent = File.ReadAllText(ssfFilePath);
                    var originalProjectGuid = Regex.Match(ssfContent, "<Guid>(.{40})</Guid>").Groups[1].Value;
                    // Replaces a trailing "Settings.xml" with "PAProjectSettings.xml" in the same
                    // folder; the match is case-sensitive.
                    var paSettingsPath = Regex.Replace(ssfFilePath, "Settings.xml$", "PAProjectSettings.xml");
                    // The GUID is 14 timestamp digits padded with zeros to 40 characters; the
                    // one-second sleep gives the next project in the loop a different timestamp.
                    var newProjectGuid = DateTime.Now.ToString("yyyyMMddHHmmss").PadRight(40, '0');
                    Thread.Sleep(1000); // Sleep for a second so we don't possibly get the same GUID twice in one backup.

                    if (File.Exists(paSettingsPath))
                    {
                        var ssfSettings = PAProjectSettings.Load(paSettingsPath);
                        // No stored new GUID: the one just made is stored. A stored new GUID that
                        // differs from the original is reused, so restoring again keeps the same
                        // GUID. If it equals the original, the fresh one replaces it.
                        if (string.IsNullOrEmpty(ssfSettings.NewProjectGuid.Id))
                        {
                            ssfSettings.NewProjectGuid = HexId.FromStr(newProjectGuid);
                            ssfSettings.Save();
                        }
                        else if (ssfSettings.NewProjectGuid != ssfSettings.OriginalProjectGuid)
                        {
                            newProjectGuid = ssfSettings.NewProjectGuid.Id;
                        }
                        else
                        {
                            ssfSettings.NewProjectGuid = HexId.FromStr(newProjectGuid);
                            ssfSettings.Save();
                        }
                    }
                    else
                    {
                        new PAProjectSettings(paSettingsPath)
                        {
                            OriginalProjectGuid = HexId.FromStr(originalProjectGuid),
                            NewProjectGuid = HexId.FromStr(newProjectGuid)
                        }.Save();
                    }
                    // Every occurrence of the old GUID text in settings.xml is replaced, not only
                    // the Guid element.
                    ssfContent = ssfContent.Replace(originalProjectGuid, newProjectGuid);
                    ssfContent = Regex.Replace(ssfContent, "<FullName>(.*)</FullName>", "<FullName>Restored: $1</FullName>");
                    // Collapses a doubled prefix, so a project restored twice keeps one "Restored:
                    // ".
                    ssfContent = ssfContent.Replace("<FullName>Restored: Restored:", "<FullName>Restored:");
                    File.WriteAllText(ssfFilePath, ssfContent, Encoding.UTF8);

                    // Looks for a loaded project under the original GUID. If one exists, its ".hg"
                    // folder is deleted and it is removed, reloaded and added again so the
                    // collection reads the rewritten settings.
                    var newScrText = ScrTextCollection.FindById(HexId.FromStr(originalProjectGuid), null, false, false);
                    if (newScrText != null)
                    {
                        FileUtils.DeleteDirectory_ErrorMasked(Path.Combine(newScrText.Directory, ".hg"));
                        ScrTextCollection.Remove(newScrText, true);
                        newScrText.Reload(false, false);
                        ScrTextCollection.Add(newScrText, false, false);
                    }
                    ScrTextCollection.RefreshScrTexts(true);
                    if ((oldPrimaryProjectGuid == originalProjectGuid) || (oldSecondaryProjectGuid == originalProjectGuid))
                    {
                        if (oldPrimaryProjectGuid == originalProjectGuid)
                        {
                            newPrimaryProjectGuid = newProjectGuid;
                        }
                        if (oldSecondaryProjectGuid == originalProjectGuid)
                        {
                            newSecondaryProjectGuid = newProjectGuid;
                        }
                    }
                    else if (string.IsNullOrEmpty(oldPrimaryProjectGuid))
                    {
                        // Old style backup (pre PA-677 backups) that didn't have PAProjectSettings.xml file.
                        oldPrimaryProjectGuid = originalProjectGuid;
                        newPrimaryProjectGuid = newProjectGuid;
                    }
                }
            }

            // Paths listed here are not written by the main loop. Each just-in-time restore adds
            // its target, so a normal copy later in the zip cannot overwrite it, while one earlier
            // in the zip is overwritten.
            var skipFiles = new List<string> { "JobSettings.xml".ToLowerInvariant() };

            void RestoreJustInTimeFile(string filePath, ZipMember fileEntry)
            {
                // Drops ".bad" and the Debug folder, so "<job>\Debug\Book1.indd.bad" goes back to
                // "<job>\Book1.indd".
                var restorationFilePath = (filePath.Substring(0, filePath.Length - ".bad".Length)).Replace(Path.DirectorySeparatorChar + "Debug" + Path.DirectorySeparatorChar, Path.DirectorySeparatorChar.ToString());
                ParatextAwareExtractAndWriteFile(fileEntry, restorationFilePath);
                skipFiles.Add(restorationFilePath.ToLowerInvariant());
            }

            // The default stylesheet is deleted before members are written.
            File.Delete(PathUtilities.DefaultStyleSheetPath);
            foreach (ZipMember projectMember in projectMembers)
            {
                var projectFilePath = CalculateNewParatextPath(projectMember.FileName);

                if ((!configuration.RestoreProject) && (!projectFilePath.StartsWith(primaryJobDirectory, StringComparison.InvariantCultureIgnoreCase)))
                {
                    continue;
                }

                try
                {
                    if (!skipFiles.Contains(projectFilePath.ToLowerInvariant()))
                    {
                        ParatextAwareExtractAndWriteFile(projectMember, projectFilePath);
                    }

                    if (projectFilePath.EndsWith("JobSpecs.ini", StringComparison.Ordinal))
                    {
                        var jobSpecsText = File.ReadAllText(projectFilePath);
                        if (!string.IsNullOrEmpty(oldPrimaryProjectGuid) && !string.IsNullOrEmpty(newPrimaryProjectGuid) && (oldPrimaryProjectGuid != newPrimaryProjectGuid))
                        {
                            jobSpecsText = jobSpecsText.Replace(oldPrimaryProjectGuid, newPrimaryProjectGuid);
                        }
                        if (!string.IsNullOrEmpty(newSecondaryProjectGuid) && (oldSecondaryProjectGuid != newSecondaryProjectGuid))
                        {
                            jobSpecsText = jobSpecsText.Replace(oldSecondaryProjectGuid, newSecondaryProjectGuid);
                        }
                        File.WriteAllText(projectFilePath, jobSpecsText, Encoding.UTF8);
                    }
                }
                catch (ArgumentException)
                {
                    continue;
                }

                if (configuration.RestoreJustInTimeDocuments && IsJustInTimeBackup(projectFilePath)
                    && projectFilePath.EndsWith(".indd.bad", StringComparison.InvariantCultureIgnoreCase))
                {
                    RestoreJustInTimeFile(projectFilePath, projectMember);
                }

                if (configuration.RestoreJustInTimeFiles && IsJustInTimeBackup(projectFilePath)
                    && !projectFilePath.EndsWith(".indd.bad", StringComparison.InvariantCultureIgnoreCase))
                {
                    RestoreJustInTimeFile(projectFilePath, projectMember);
                }
            }
        }

        /// <summary>
        /// True when the name ends in "bad" and sits in a Debug folder, case-insensitive. For
        /// example "ABC/PA7/Job1/Debug/x.indd.bad" is true.
        /// </summary>
        private static bool IsJustInTimeBackup(string filename)
        {
            if (filename.EndsWith("bad", StringComparison.OrdinalIgnoreCase))
            {
                if (filename.Contains("\\debug\\", StringComparison.OrdinalIgnoreCase) ||
                    filename.Contains("/Debug/", StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
            }

            return false;
        }

        //Internal For Testing
        public static string CalculateNewParatextPath(string paratextPath)
        {
            var transformedParatextPath = paratextPath.Replace('/', Path.DirectorySeparatorChar);
            if (transformedParatextPath.StartsWith(DEFAULT_PARATEXT_PROJECTS_DIRECTORY + Path.DirectorySeparatorChar,
                StringComparison.InvariantCultureIgnoreCase))
            {
                transformedParatextPath = Path.Combine(PAGlobal.SettingsDirectory,
                    transformedParatextPath.Substring(DEFAULT_PARATEXT_PROJECTS_DIRECTORY.Length + 1));
            }
            if (transformedParatextPath.Contains("_projectsById"))
            {
                var pieces = new PathPieces(transformedParatextPath);
                var justId = pieces.ProjectSubdirectory.Substring("_projectsById".Length + 1);
                var lastDot = justId.LastIndexOf('.');
                justId = justId.Substring(0, lastDot);
                transformedParatextPath = Path.Combine(pieces.ProjectsDirectory, justId,
                    transformedParatextPath.Substring(pieces.ProjectDirectory.Length + 1));
            }
            return transformedParatextPath;
        }

        private static bool IsPathInsideDirectory(string path, string baseDirectory)
        {
            // A trailing separator is added so that "C:\Proj" does not accept "C:\Projects2\x"; an
            // empty base means the current directory.
            var fullBase = Path.GetFullPath(string.IsNullOrEmpty(baseDirectory) ? "." : baseDirectory).TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
            return Path.GetFullPath(path).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Writes a project member to a local path. It refuses any path outside the settings
        /// directory with ArgumentException and creates missing folders. ".sty" and ".vrs" files
        /// are first written to the writable data folder and then copied with
        /// FileUtils.CopyVersionedTextFile. An empty member writes nothing, not even an empty file.
        /// </summary>
        private static void ParatextAwareExtractAndWriteFile(ZipMember zipEntry, string destinationPath)
        {
            if (!IsPathInsideDirectory(destinationPath, PAGlobal.SettingsDirectory))
            {
                throw new ArgumentException($"The zip entry \"{zipEntry.FileName}\" would be written outside of the projects directory.");
            }
            var wasStyleSheet = false;
            var modifyFilePath = destinationPath;
            var extension = Path.GetExtension(destinationPath);
            if (extension.Equals(".sty", StringComparison.InvariantCultureIgnoreCase) ||
                extension.Equals(".vrs", StringComparison.InvariantCultureIgnoreCase))
            {
                modifyFilePath = Path.Combine(PathUtilities.WritableDataDirectory, FileUtils.GetFileName(destinationPath));
                File.Delete(modifyFilePath);
                wasStyleSheet = true;
            }
            var folderPath = Path.GetDirectoryName(destinationPath);
            if (!Directory.Exists(folderPath))
            {
                FileUtils.CreateFolder(folderPath);
            }
            zipFile.Extract(zipEntry);
            if (zipEntry.Data.Length != 0)
            {
                ExtractAndWriteFile(modifyFilePath, zipEntry);
                if (wasStyleSheet)
                {
                    FileUtils.CopyVersionedTextFile(modifyFilePath, destinationPath);
                }
            }
        }

        /// <summary>
        /// Attributes are reset to Normal first, clearing read-only, so the write can replace an
        /// existing file.
        /// </summary>
        private static void ExtractAndWriteFile(string filePath, ZipMember zipEntry)
        {
            zipFile.Extract(zipEntry);
            if (File.Exists(filePath))
            {
                File.SetAttributes(filePath, FileAttributes.Normal);
            }
            Unzip.WriteMember(zipEntry, filePath);
        }
    }
}
