using System.Collections.Generic;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
    public partial class PathUtilities
    {
        private static string writableDataDirectory = null;
        private static string defaultFilesFolder = null;
        private static bool stylesDirectoryTraced = false;
        private static string paratextSettingsDirectoryWithSlash = null;

        // Directory for the PAGit program files (we keep it in the writable data directory by default)
        public static string GitProgramDirectory;

        // Directory for the PAKey program files (we keep it in the writable data directory by default)
        public static string PAKeyProgramDirectory;

        // Path to the directory for storing the images that are used by Wpf image objects.
        private const string TEMP_IMAGE_DATA_PATH = "tmp_image";

        // The name of the subdirectory for PA/InDesign jobs
        public const string PA6_JOBS_SUBDIRECTORY = "InDesign";

        // The name of the subdirectory for PA/PT7X jobs
        public const string PA_JOBS_SUBDIRECTORY = "PA7";

        // The name of the subdirectory containing illustration files on export
        public const string ILLUSTRATIONS_SUBDIRECTORY = "figures";

        // The name of the file containing POD submission specifications
        public const string POD_SPEC_FILE_NAME = "PODSpecs.xml";

        // The prefix we use for POD submission directories
        public const string POD_SUBMISSION_DIRECTORY_PREFIX = "POD_";

        // The prefix we use for POD submission cover .indd files
        private const string POD_SUBMISSION_COVER_PREFIX = "ZZCVR - ";

        // Constant name of the file containing the current release stage (e.g. test or production).
        const string RELEASE_STAGE_FILE_NAME = "ReleaseStage.txt";

        public const string APP_NAME_SUBDIRECTORY = "PublishingAssistant70";
        public const string JOB_SPECS_INI_FILE = "JobSpecs.ini";
        public const string PA5_JOB_SPECS_INI_FILE = "JobSpecs5.ini";
        /// <summary>
        /// This has the same file name as JOB_SPECS_INI_FILE, so paths built from either constant
        /// in the same folder refer to one file.
        /// </summary>
        public const string PA2_JOB_SPECS_INI_FILE = "JobSpecs.ini";
        public const string JOB_ADJ_PROPS_INI_FILE = "AdjustmentProps.ini";
        public const string JOB_IMPORT_SUBDIRECTORY = "Import";
        private const string JOB_IMPORT_DIGLOT_SUBDIRECTORY = "ImportDiglot";
        private const string JOB_DEBUG_SUBDIRECTORY = "Debug";
        public const string STUDY_BIBLE_FILE = "StudyBibleLayout.xml";
        public const string OBJECT_STYLES_FILE = "ObjectStylesMasterDoc.idml";
        public const string SEND_RECEIVE_SUBDIRECTORY = ".SendReceive";
        /// <summary>
        /// Base and Remote are nested subfolders of .SendReceive.
        /// </summary>
        public static readonly string BASE_SEND_RECEIVE_SUBDIRECTORY = Path.Combine(SEND_RECEIVE_SUBDIRECTORY, "Base");
        public static readonly string REMOTE_SEND_RECEIVE_SUBDIRECTORY = Path.Combine(SEND_RECEIVE_SUBDIRECTORY, "Remote");
        public const string SEND_RECEIVE_CATALOG_FILE = "SendReceiveCatalog.xml";
        public const string SEND_RECEIVE_DOCUMENTS_SUBDIRECTORY = "Documents";
        public const string SEND_RECEIVE_SPECS_SUBDIRECTORY = "Specs";
        public const string SEND_RECEIVE_TEMPLATES_SUBDIRECTORY = "Templates";
        public const string PA_PROJECT_SETTINGS_FILE = "PAProjectSettings.xml";
        public const string SEND_RECEIVE_CONFIG_FILE = "SendReceive.xml";
        public const string SEND_RECEIVE_BOOK_ORDER_FILE = "BookOrder.xml";
        public const string JOB_SETTINGS_FILE = "JobSettings.xml";
        public const string JOB_PERMISSIONS_FILE = "JobPermissions.xml";
        public const string JOB_BACKUP_SUBDIRECTORY = "Backup";
        public const string TABLE_OF_CONTENTS_DATA = "TableOfContents.xml";
        public const string DEFAULT_STYLESHEET = "default.isty";


        /// <summary>
        /// Directory where any PubAssistant user files (not PT Project files) are kept.
        /// Some PubAssistant files may be kept in a subdirectory of this directory (e.g. Send/Receive staging area)
        /// </summary>
        public static string WritableDataDirectory
        {
            get
            {
                if (writableDataDirectory == null)
                {
                    // The path is built once and cached, so a change to LocalApplicationData later
                    // in the process is not picked up. Every path derived from
                    // WritableDataDirectory shares this root.
                    writableDataDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), APP_NAME_SUBDIRECTORY);
                    // Older settings are brought over only when the PublishingAssistant70 folder
                    // does not exist yet. Once the folder exists, even if it is empty, no
                    // migration is tried again.
                    if (!Directory.Exists(writableDataDirectory))
                    {
                        // Create the PublishingAssistant70 directory first, so we do not get a missing-file error later...
                        CreateFolder(writableDataDirectory);
                        string newIniFilePath = Path.Combine(writableDataDirectory, "PublishingAssistant.ini");
                        // The list is searched in order, so a PublishingAssistant61 ini file wins
                        // over a PublishingAssistant6 one when both exist.
                        List<string> oldLocalApplicationSubDirectories = new List<string> { "PublishingAssistant61", "PublishingAssistant6" };
                        // Now check the older PublishingAssistant61 and PublishingAssistant6 directories to find the ini file and copy it.
                        foreach (string subDir in oldLocalApplicationSubDirectories)
                        {
                            string iniFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), subDir, "PublishingAssistant.ini");
                            if (File.Exists(iniFilePath))
                            {
                                // File.Copy does not overwrite here. It can only be reached right
                                // after the folder was first created, so no ini file should be
                                // there yet.
                                File.Copy(iniFilePath, newIniFilePath);
                                // Only the first ini file found is copied. The older folders
                                // themselves are left untouched.
                                break;
                            }
                        }
                    }
                    // GitProgramDirectory and PAKeyProgramDirectory are assigned only inside this
                    // getter. They stay null until WritableDataDirectory has been read at least
                    // once.
                    GitProgramDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PublishingAssistantGit");
                    PAKeyProgramDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PublishingAssistantPAKey");
                }
                return writableDataDirectory;
            }
        }

        /// <summary>
        /// Directory where project settings are kept.
        /// </summary>
        private static string ParatextSettingsDirectoryWithSlash
        {
            get
            {
                if (paratextSettingsDirectoryWithSlash == null)
                {
                    // The settings directory is read from ScrTextCollection only once. Later
                    // changes to ScrTextCollection.SettingsDirectory are not seen by any path
                    // built from this property.
                    paratextSettingsDirectoryWithSlash = ScrTextCollection.SettingsDirectory;
                    // Normally, we ensure that there's a slash at the end of the ScrTextCollection.SettingsDirectory.  But when TestMode is on and
                    // ScrTextCollection.SettingsDirectory has not been initialized (i.e. when we run the automated tests), we use a fixed test path.
                    if (!UI.TestMode || !string.IsNullOrEmpty(paratextSettingsDirectoryWithSlash))
                    {
                        // The trailing separator lets callers treat this as a folder even when
                        // they append text to it directly. Example: "C:\Projects" becomes
                        // "C:\Projects\".
                        paratextSettingsDirectoryWithSlash = StringUtilities.EnsureEndsWith(paratextSettingsDirectoryWithSlash, Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal);
                    }
                    else
                    {
                        paratextSettingsDirectoryWithSlash = "M:\\PT\\Projects8\\";
                    }
                }
                return paratextSettingsDirectoryWithSlash;
            }
        }

        /// <summary>
        /// Directory for storing project-free Send/Receive jobs.
        /// </summary>
        public static string ProjectFreeSendReceiveDirectory => Path.Combine(PathUtilities.WritableDataDirectory, UI.TestMode ? ".SendReceiveTest" : SEND_RECEIVE_SUBDIRECTORY);

        /// <summary>
        /// Contains the sending user's catalogue file and shared template repository.
        /// </summary>
        public static string GetSendReceiveCatalogDirectory(string userName)
        {
            // The catalogue folder sits beside the project-free jobs, named from the user name
            // through SharingCatalogRepositoryName.
            return Path.Combine(ProjectFreeSendReceiveDirectory, SharingCatalogRepositoryName(userName));
        }

        /// <summary>
        /// Directory for a project-free Send/Receive job.
        /// </summary>
        public static string GetProjectFreeJobDirectory(string repositoryName)
        {
            return Path.Combine(ProjectFreeSendReceiveDirectory, repositoryName);
        }

        /// <summary>
        /// File to store the user's catalogue file.
        /// </summary>
        public static string GetSharedCatalogFilePath(string userName)
        {
            return Path.Combine(GetSendReceiveCatalogDirectory(userName), SEND_RECEIVE_CATALOG_FILE);
        }

        /// <summary>
        /// Path for a Paratext project subdirectory beneath the Paratext project data folder.
        /// </summary>
        public static string GetProjectDirectory(string projectSubdirectory)
        {
            // The settings directory already ends in a separator, so the result is a plain child
            // path.
            return Path.Combine(ParatextSettingsDirectoryWithSlash, projectSubdirectory);
        }

        /// <summary>
        /// Path for a named image that may be referenced from a graphics element of some kind.
        /// </summary>
        public static string GetTempImagePath(string imageName)
        {
            return Path.Combine(GetTempImageDirectory(), imageName);
        }

        /// <summary>
        /// Path for the directory where temporary images are stored (probably as references for graphics elements of some kind)
        /// </summary>
        public static string GetTempImageDirectory()
        {
            string dirPath = Path.Combine(WritableDataDirectory, TEMP_IMAGE_DATA_PATH);
            // The folder is created on every call. Callers can write to the returned path without
            // checking for it first.
            Directory.CreateDirectory(dirPath);
            return dirPath;
        }

        /// <summary>
        /// Path for a log of ignored problems
        /// </summary>
        public static string GetIgnoredProblemsLogPath()
        {
            return Path.Combine(WritableDataDirectory, "IgnoredProblemsLog.txt");
        }

        /// <summary>
        /// Create a folder, with appropriate error dialog if there is a problem.
        /// </summary>
        public static bool CreateFolder(string filespec)
        {
            try
            {
                Directory.CreateDirectory(filespec);
                return true;
            }
            catch
            {
                // Both the English and the localised text are passed. The failure is reported
                // through a message box and a false return value rather than an exception.
                UI.TestableMessageBox(
                    string.Format("Problem creating folder: {0}", filespec),
                    string.Format(Localizer.Str("Problem creating folder: {0}"), filespec),
                    Localizer.Str("Publishing Assistant"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// The current location of the PA executable files. Cannot write anything here and expect it to work.
        /// </summary>
        public static string AppPath => AppDomain.CurrentDomain.BaseDirectory;

        /// <summary>
        /// Path for the directory where InDesign jobs for the specified project are stored.
        /// </summary>
        public static string GetJobsDirectory(ScrText project) => GetJobsDirectory(project.Directory);

        /// <summary>
        /// Path for the directory where InDesign jobs for the specified project are stored.
        /// </summary>
        public static string GetJobsDirectory(string scrTextDirectory)
        {
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where a specified InDesign job is stored.
        /// </summary>
        public static string GetJobDirectory(ScrText project, string jobName) => GetJobDirectory(project.Directory, jobName);

        public static string GetJobDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetJobsDirectory(scrTextDirectory), jobName);
        }

        /// <summary>
        /// Path for the .xml file where the configuration settings are stored for a job / InDesign Document
        /// </summary>
        public static string GetJobSettingsPath(ScrText project, string jobName) => GetJobSettingsPath(project.Directory, jobName);

        /// <summary>
        /// Path for the .xml file where the configuration settings are stored for a Paratext7 job
        /// </summary>
        public static string GetJobSettingsPath(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetJobDirectory(scrTextDirectory, jobName), JOB_SETTINGS_FILE);
        }

        /// <summary>
        /// Path for the .xml file where the user permissions are stored for an InDesign job
        /// </summary>
        public static string GetJobPermissionsPath(ScrText project, string jobName) => GetJobPermissionsPath(project.Directory, jobName);

        /// <summary>
        /// Path for the .xml file where the user permissions are stored for a Paratext7 job
        /// </summary>
        public static string GetJobPermissionsPath(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetJobDirectory(scrTextDirectory, jobName), JOB_PERMISSIONS_FILE);
        }

        /// <summary>
        /// Path for the .xml file where the importer retains user table of content module author selections
        /// </summary>
        public static string GetTableOfContentsDataPath(Job job) => GetTableOfContentsDataPath(job.JobDirectory);

        public static string GetTableOfContentsDataPath(string jobDirectory)
        {
            return Path.Combine(jobDirectory, TABLE_OF_CONTENTS_DATA);
        }

        /// <summary>
        /// Path for the directory where the Send/Receive data are stored
        /// </summary>
        public static string GetSendReceiveDirectory(ScrText project, string jobName) => GetSendReceiveDirectory(project.Directory, jobName);

        public static string GetSendReceiveDirectory(string scrTextDirectory, string jobName)
        {
            // This is the same as GetJobDirectory followed by ".SendReceive", so it stays inside
            // the job folder under PA7.
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY, jobName, SEND_RECEIVE_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) Send/Receive data are stored
        /// </summary>
        public static string GetBaseSendReceiveDirectory(ScrText project, string jobName) => GetBaseSendReceiveDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY, jobName, BASE_SEND_RECEIVE_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) Send/Receive data are stored
        /// </summary>
        public static string GetRemoteSendReceiveDirectory(ScrText project, string jobName) => GetRemoteSendReceiveDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY, jobName, REMOTE_SEND_RECEIVE_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) shared document data are stored
        /// </summary>
        public static string GetBaseSendReceiveDocumentDirectory(ScrText project, string jobName) => GetBaseSendReceiveDocumentDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveDocumentDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetBaseSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_DOCUMENTS_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) shared document data are stored
        /// </summary>
        public static string GetRemoteSendReceiveDocumentDirectory(ScrText project, string jobName) => GetRemoteSendReceiveDocumentDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveDocumentDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetRemoteSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_DOCUMENTS_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) shared Template data are stored
        /// </summary>
        public static string GetBaseSendReceiveTemplateDirectory(ScrText project, string jobName) => GetBaseSendReceiveTemplateDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveTemplateDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetBaseSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_TEMPLATES_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) shared Template data are stored
        /// </summary>
        public static string GetRemoteSendReceiveTemplateDirectory(ScrText project, string jobName) => GetRemoteSendReceiveTemplateDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveTemplateDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetRemoteSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_TEMPLATES_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) shared specs data are stored
        /// </summary>
        public static string GetBaseSendReceiveSpecsDirectory(ScrText project, string jobName) => GetBaseSendReceiveSpecsDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveSpecsDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetBaseSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_SPECS_SUBDIRECTORY);
        }


        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) shared specs data are stored
        /// </summary>
        public static string GetRemoteSendReceiveSpecsDirectory(ScrText project, string jobName) => GetRemoteSendReceiveSpecsDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveSpecsDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetRemoteSendReceiveDirectory(scrTextDirectory, jobName), SEND_RECEIVE_SPECS_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) shared import data are stored
        /// </summary>
        public static string GetBaseSendReceiveImportDirectory(ScrText project, string jobName) => GetBaseSendReceiveImportDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveImportDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetBaseSendReceiveDirectory(scrTextDirectory, jobName), JOB_IMPORT_SUBDIRECTORY);
        }


        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) shared import data are stored
        /// </summary>
        public static string GetRemoteSendReceiveImportDirectory(ScrText project, string jobName) => GetRemoteSendReceiveImportDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveImportDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetRemoteSendReceiveDirectory(scrTextDirectory, jobName), JOB_IMPORT_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where the baseline (last import) diglot import data are stored
        /// </summary>
        public static string GetBaseSendReceiveImportDiglotDirectory(ScrText project, string jobName) => GetBaseSendReceiveImportDiglotDirectory(project.Directory, jobName);

        public static string GetBaseSendReceiveImportDiglotDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetBaseSendReceiveDirectory(scrTextDirectory, jobName), JOB_IMPORT_DIGLOT_SUBDIRECTORY);
        }


        /// <summary>
        /// Path for the directory where the remote (latest in the shared repository) shared diglot import data are stored
        /// </summary>
        public static string GetRemoteSendReceiveImportDiglotDirectory(ScrText project, string jobName) => GetRemoteSendReceiveImportDiglotDirectory(project.Directory, jobName);

        public static string GetRemoteSendReceiveImportDiglotDirectory(string scrTextDirectory, string jobName)
        {
            return Path.Combine(GetRemoteSendReceiveDirectory(scrTextDirectory, jobName), JOB_IMPORT_DIGLOT_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the .xml file where the importer retains the shared configuration for a job
        /// </summary>
        public static string GetSharedConfigPath(ScrText project, string jobName) => GetSharedConfigPath(project.Directory, jobName);

        public static string GetSharedConfigPath(string scrTextDirectory, string jobName)
        {
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY, jobName, SEND_RECEIVE_CONFIG_FILE);
        }

        /// <summary>
        /// This goes through the ScrText overload, so job.ScrText must be non-null.
        /// </summary>
        public static string GetSharedConfigPath(Job job) => GetSharedConfigPath(job.ScrText, job.JobName);

        /// <summary>
        /// Path for the .xml file where the shared book order for a job is kept
        /// </summary>
        public static string GetSharedBookOrderPath(ScrText project, string jobName) => GetSharedBookOrderPath(project.Directory, jobName);

        public static string GetSharedBookOrderPath(string scrTextDirectory, string jobName)
        {
            return Path.Combine(scrTextDirectory, PA_JOBS_SUBDIRECTORY, jobName, SEND_RECEIVE_BOOK_ORDER_FILE);
        }

        /// <summary>
        /// Path for the directory where backup files are stored
        /// </summary>
        public static string GetJobBackupDirectory(ScrText project, string jobName) => GetJobBackupDirectory(project.Directory, jobName);

        public static string GetJobBackupDirectory(string scrTextDirectory, string jobName)
        {
            return GetJobBackupDirectory(GetJobDirectory(scrTextDirectory, jobName));
        }

        public static string GetJobBackupDirectory(string jobDirectory)
        {
            string dirPath = Path.Combine(jobDirectory, JOB_BACKUP_SUBDIRECTORY);
            // Asking for the backup path creates the Backup folder under the job directory, even
            // if nothing is ever written there.
            Directory.CreateDirectory(dirPath);
            return dirPath;
        }

        /// <summary>
        /// Path for the directory where import files are stored
        /// </summary>
        public static string GetImportDirectory(ScrText project, string jobName)
        {
            return GetImportDirectory(GetJobDirectory(project, jobName));
        }

        /// <summary>
        /// Path for the directory where import files are stored for the specified job directory
        /// </summary>
        public static string GetImportDirectory(string jobDirectory)
        {
            return Path.Combine(jobDirectory, JOB_IMPORT_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where import files are stored for the specified job
        /// </summary>
        public static string GetImportDirectory(Job job)
        {
            return Path.Combine(job.JobDirectory, JOB_IMPORT_SUBDIRECTORY);
        }

        /// <summary>
        /// Path for the directory where diglot import files are stored
        /// </summary>
        public static string GetImportDiglotDirectory(ScrText project, string jobName)
        {
            return GetImportDiglotDirectory(GetJobDirectory(project, jobName));
        }

        /// <summary>
        /// Path for the directory where diglot import files are stored for the specified job directory
        /// </summary>
        public static string GetImportDiglotDirectory(string jobDirectory)
        {
            return Path.Combine(jobDirectory, JOB_IMPORT_DIGLOT_SUBDIRECTORY);
        }


        /// <summary>
        /// Path to JobSpecs.ini. (In this project structure, it does not have to live near the .indd file.)
        /// Note that we don't create this by default.
        /// </summary>
        public static string GetJobSpecsPath(string jobDirectory)
        {
            return Path.Combine(jobDirectory, JOB_SPECS_INI_FILE);
        }

        public static string GetJobSpecsPath(ScrText project, string jobName)
        {
            return GetJobSpecsPath(GetJobDirectory(project, jobName));
        }

        /// <summary>
        /// Path to ObjectStylesMasterDoc.idml. (In this project structure, it does not have to live near the .indd file.)
        /// </summary>
        public static string GetObjectStylesPath(string jobDirectory) => Path.Combine(jobDirectory, OBJECT_STYLES_FILE);

        public static string GetObjectStylesPath(ScrText project, string jobName) => GetObjectStylesPath(GetJobDirectory(project, jobName));

        /// <summary>
        /// Path to AdjustmentProps.ini for a job.
        /// </summary>
        public static string GetAdjustmentPropertiesPath(string jobDirectory) => Path.Combine(jobDirectory, JOB_ADJ_PROPS_INI_FILE);

        public static string GetAdjustmentPropertiesPath(ScrText project, string jobName) => GetAdjustmentPropertiesPath(GetJobDirectory(project, jobName));

        /// <summary>
        /// Path for the directory where debug files are stored
        /// </summary>
        public static string GetDebugPath(ScrText project, string jobName) => GetDebugPath(GetJobDirectory(project, jobName));

        public static string GetDebugPath(string jobDirectory) => Path.Combine(jobDirectory, JOB_DEBUG_SUBDIRECTORY);

        /// <summary>
        /// Path for the .xml file where the current (and exported) 'Study Bible' layout information is stored for a job
        /// </summary>
        public static string GetStudyBibleLayoutFilePath(ScrText project, string jobName) => GetStudyBibleLayoutFilePath(GetJobDirectory(project, jobName));

        public static string GetStudyBibleLayoutFilePath(string jobDirectory) => Path.Combine(jobDirectory, STUDY_BIBLE_FILE);

        /// <summary>
        /// Path for the InDesign book file for a project and job
        /// </summary>
        public static string GetBookFilePath(ScrText project, string jobName) => GetBookFilePath(project.Directory, jobName);

        /// <summary>
        /// The book file is named after the job. Example: job "J1" gives "...\PA7\J1\J1.indb".
        /// </summary>
        public static string GetBookFilePath(string projectDirectory, string jobName) => Path.Combine(GetJobDirectory(projectDirectory, jobName), jobName + ".indb");

        /// <summary>
        /// Path for the job directory corresponding to the specified Paratext 7.x project.
        /// </summary>
        public static string GetPT7XJobPath(Paratext7ProjectInfo pt7XProject, string jobName) => Path.Combine(pt7XProject.Directory, PathUtilities.PA_JOBS_SUBDIRECTORY, jobName);

        // Path for the file containing the last known release stage (test or production).
        public static string ReleaseStagePath()
        {
            return Path.Combine(WritableDataDirectory, RELEASE_STAGE_FILE_NAME);
        }

        // Path for the file containing Python scripts to supply replacement numbers.
        public static string NumberScriptPath() => Path.Combine(AppPath, "NumberScripts");

        /// <summary>
        /// Get temporary directory path for template and style format checks during Initialize directory.
        /// This is where we expect all the InDesign access to take place, and then the idml conversion to occur.
        /// </summary>
        public static string GetTempTemplateMigrationDirectory(bool deleteExisting = false)
        {
            // WritableDataDirectory is read, so the folder is resolved if it has not been read yet.
            string dirPath = Path.Combine(WritableDataDirectory, "tempTempMig");
            // The folder is deleted recursively only when deleteExisting is true.
            // Directory.CreateDirectory always runs afterwards, so the folder exists on return
            // either way.
            if (deleteExisting && Directory.Exists(dirPath))
                Directory.Delete(dirPath, true);
            Directory.CreateDirectory(dirPath);
            return dirPath;
        }

        /// <summary>
        /// After we succeed in idml conversion we should delete the document we had needed to create
        /// </summary>
        public static string GetTempInDesignDocumentPath()
        {
            return Path.Combine(WritableDataDirectory, "tempDoc.indd");
        }

        public static string GetTempIdmlPath(string fileName)
        {
            string idmlPath = Path.Combine(WritableDataDirectory, "tempIdml");
            // The tempIdml folder is created as a side effect of asking for the path.
            Directory.CreateDirectory(idmlPath);
            // Every occurrence of ".indd" is replaced, and the match is case-sensitive. Example:
            // "Cover.indd" becomes "Cover.idml", but "Cover.INDD" is left unchanged.
            string idmlName = fileName.Replace(".indd", ".idml");
            return Path.Combine(idmlPath, idmlName);
        }

        public static string GetMigrationBackupDirectory(string jobDirectory)
        {
            string backupDir = Path.Combine(jobDirectory, ".Backup");
            // The migration backup folder is ".Backup", which is separate from the "Backup" folder
            // used by GetJobBackupDirectory.
            Directory.CreateDirectory(backupDir);
            return backupDir;
        }

        /// <summary>
        /// POD submission specs and other files are contained in a subfolder of the job folder
        /// </summary>
        public static string GetSubmissionDirectory(ScrText project, string paJobName, string podSubmissionName)
        {
            // Example: submission "X" in job "J" gives "...\PA7\J\POD_X".
            return Path.Combine(GetJobDirectory(project, paJobName), POD_SUBMISSION_DIRECTORY_PREFIX + podSubmissionName);
        }

        /// <summary>
        /// The POD submission cover .indd file path.
        /// </summary>
        public static string GetSubmissionCoverPath(ScrText project, string paJobName, string podSubmissionName)
        {
            // The cover file goes in the job folder itself, not in the POD_ submission folder.
            // Example: submission "X" gives "ZZCVR - X.indd".
            return Path.Combine(GetJobDirectory(project, paJobName), $"{POD_SUBMISSION_COVER_PREFIX + podSubmissionName}.indd");
        }

        /// <summary>
        /// Specifications for a POD submission are contained in a subfolder of the job folder
        /// </summary>
        public static string GetSubmissionSpecFileName(ScrText project, string paJobName, string podSubmissionName) => Path.Combine(GetSubmissionDirectory(project, paJobName, podSubmissionName), POD_SPEC_FILE_NAME);

        public static void CheckFileNameValidity(string filename, string englishName, string localizedName)
        {
            bool isValid = true;
            string message;
            // An empty string is rejected here. A null filename would throw a
            // NullReferenceException on .Length instead of an InvalidPADataException.
            if (filename.Length <= 0)
            {
                message = string.Format(Localizer.Str("{0} is required."), localizedName);
                throw new InvalidPADataException(string.Format("{0} is required.", englishName), message);
            }
            // Only a trailing space is rejected. Leading spaces and other trailing whitespace,
            // such as a tab, pass this test.
            if (filename.EndsWith(" ", StringComparison.Ordinal))
            {
                message = string.Format(Localizer.Str("{0} cannot end with a space."), localizedName);
                throw new InvalidPADataException(string.Format("{0} cannot end with a space.", englishName), message);
            }
            string invalidChars = "";
            foreach (char chr in Path.GetInvalidFileNameChars())
            {
                // Any occurrence of the character fails the check, not only the last one. Each
                // invalid character is listed once, in the order Path.GetInvalidFileNameChars
                // returns them. Example: "a:b?c:" reports ":" and "?".
                if (filename.LastIndexOf(chr) != -1)
                {
                    invalidChars += chr.ToString();
                    isValid = false;
                }
            }
            // All invalid characters are collected before throwing, so the user sees the full set
            // in one message.
            if (!isValid)
            {
                string englishMessage = string.Format("{0} cannot contain the following invalid characters: {1}", englishName, invalidChars);
                message = string.Format(Localizer.Str("{0} cannot contain the following invalid characters: {1}"), localizedName, invalidChars);
                throw new InvalidPADataException(englishMessage, message);
            }
        }

        public static string DefaultFilesFolder
        {
            get
            {
                if (defaultFilesFolder == null)
                {
                    defaultFilesFolder = "";
                    // In TestMode the Paratext settings folder is used only when it is not null.
                    // Otherwise the relative path "_PA_DefaultFiles\PublishingAssistant70" is
                    // used, which resolves against the current directory.
                    if (!UI.TestMode || ParatextSettingsDirectoryWithSlash != null)
                    {
                        defaultFilesFolder = ParatextSettingsDirectoryWithSlash;
                    }
                    defaultFilesFolder = Path.Combine(defaultFilesFolder, "_PA_DefaultFiles", APP_NAME_SUBDIRECTORY);
                    // For developers the folder may be switched to the DefaultFiles folder in the
                    // source tree. The marker-file check below then runs against that folder
                    // instead.
                    if (PADeveloper.IsDeveloper)
                        defaultFilesFolder = DevelopmentSourceFolder(AppPath, "DefaultFiles", defaultFilesFolder);
                    Trace.WriteLine("DefaultFilesFolder = " + defaultFilesFolder);
                    // defaultShellInDesign.txt acts as a marker that the default files are
                    // installed. Only its presence is checked, not its contents.
                    var missingFilePath = Path.Combine(defaultFilesFolder, "defaultShellInDesign.txt");
                    if (!File.Exists(missingFilePath))
                    {
                        string englishMessage = string.Format("The file \"{0}\" is missing. You could try uninstalling Publishing Assistant and installing it again.", missingFilePath);
                        string message = string.Format(Localizer.Str(
                            "The file \"{0}\" is missing. You could try uninstalling Publishing Assistant and installing it again."), missingFilePath);
                        // The cache is cleared before throwing so the next read searches and
                        // checks again. Without this, a later access would return a folder that
                        // failed the check.
                        defaultFilesFolder = null;  // Give it another chance next time
                        throw new InvalidPADataException(englishMessage, message);
                    }
                }
                return defaultFilesFolder;
            }
        }

        public static string StylesAndTemplatesDirectory
        {
            get
            {
                string stylesAndTemplatesDir = Path.Combine(ParatextSettingsDirectoryWithSlash, "_PA_StylesAndTemplates", APP_NAME_SUBDIRECTORY);
                // The path is rebuilt on every read, but it is traced only on the first read in
                // the process.
                if (!stylesDirectoryTraced)
                {
                    Trace.WriteLine("StylesAndTemplatesDirectory = " + stylesAndTemplatesDir);
                    stylesDirectoryTraced = true;
                }
                return stylesAndTemplatesDir;
            }
        }

        public static string DefaultStyleSheetPath
        {
            get { return Path.Combine(StylesAndTemplatesDirectory, DEFAULT_STYLESHEET); }
        }

        /// <summary>
        /// When you're a PA developer, any DefaultFiles and styles will be read from the source project, not from inside the publishing
        /// solution folder structure, which is an output too.
        /// </summary>
        public static string DevelopmentSourceFolder(string appPath, string subFolderName, string defaultPath)
        {
            string folder = defaultPath;
            // The match is case-insensitive and must be at an index greater than 0. An appPath
            // that starts with "PublishingAssistant" is not treated as a source tree.
            int i = appPath.IndexOf("PublishingAssistant", StringComparison.OrdinalIgnoreCase);
            if (i > 0)
            {
                // Everything before the first match is kept and the folder name is rebuilt.
                // Example: appPath "C:\src\PublishingAssistant\bin\Debug\" with "DefaultFiles"
                // gives "C:\src\PublishingAssistant\DefaultFiles".
                string developerFolder = Path.Combine(appPath.Substring(0, i), "PublishingAssistant", subFolderName);
                // If that source folder does not exist, defaultPath is returned unchanged.
                if (Directory.Exists(developerFolder))
                {
                    folder = developerFolder;
                }
            }
            return folder;
        }

        public static string JobNameFromPath(string path)
        {
            // The job name is taken from PathPieces parsing of the path; its callers (the VB program's) name
            // jobs of the InDesign folder, so old jobs are allowed.
            return new PathPieces(path, true).JobName;
        }

        public static string GetPAProjectSettingsPath(ScrText project)
        {
            return GetPAProjectSettingsPath(project.Directory);
        }

        public static string GetPAProjectSettingsPath(string scrTextDirectory)
        {
            return Path.Combine(scrTextDirectory, PA_PROJECT_SETTINGS_FILE);
        }

        public static string GetPAProjectSettingsPath(PathPieces pathPieces)
        {
            return GetPAProjectSettingsPath(pathPieces.ProjectDirectory);
        }

        /// <summary>
        /// Check for invalid characters in job name
        /// </summary>
        public static void CheckJobNameValidity(string newJobName)
        {
            // The general file-name rules run first, so empty names, trailing spaces and invalid
            // file-name characters are reported with those messages before the ASCII check.
            CheckFileNameValidity(newJobName, "Job name", Localizer.Str("Job name"));
            // We also cannot accept non-ASCII characters.
            string invalidChars = "";
            foreach (char chr in newJobName)
            {
                // Only printable ASCII from space (32) to tilde (126) is allowed. Tabs, other
                // control characters and anything above 126, such as "é", are rejected.
                if (chr < (char)32 || chr > (char)126)
                {
                    invalidChars += chr.ToString();
                }
            }
            // Every offending character is listed, including repeats. Example: "Jöb ö" reports
            // "öö".
            if (invalidChars.Length > 0)
            {
                string englishMessage = string.Format("A job name should only contain ASCII characters. These characters are invalid: {0}", invalidChars);
                string message = string.Format(Localizer.Str("A job name should only contain ASCII characters. These characters are invalid: {0}"), invalidChars);
                throw new InvalidPADataException(englishMessage, message);
            }
        }

        public static string SharingCatalogRepositoryName(string userName)
        {
            // Only spaces are replaced, and no other characters are changed. Example: "A B" gives
            // "SRC_A_B". A null userName throws.
            return "SRC_" + userName.Replace(" ", "_");
        }

        /// <summary>
        /// Path for the .xml file where the semi-automated registration information is persisted
        /// </summary>
        public static string GetRegistrationPath()
        {
            return Path.Combine(ParatextInfo.AppDataFolder, "RegistrationInfo.xml");
        }
    }
}
