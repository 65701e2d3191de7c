#define TRACE
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using Paratext.Data;
using PtxUtils;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public static partial class PathUtilities
	{
		private static string writableDataPath;
#if false // repeat: in 011's PathUtilities
		private static string defaultFilesFolder;
#endif
#if false // repeat: in 011's PathUtilities
		private const string TEMP_IMAGE_DATA_PATH = "tmp_image";
#endif

		public const string PA_JOBS_DIRECTORY = "InDesign";
		public const string PA7_JOBS_SUBDIRECTORY = "PA7";
#if false // repeat: in 011's PathUtilities
		public const string POD_SPEC_FILE_NAME = "PODSpecs.xml";
#endif
#if false // repeat: in 011's PathUtilities
		public const string POD_SUBMISSION_DIRECTORY_PREFIX = "POD_";
#endif
#if false // repeat: in 011's PathUtilities
		private const string POD_SUBMISSION_COVER_PREFIX = "ZZCVR - ";
#endif
#if false // repeat: in 011's PathUtilities
		private const string RELEASE_STAGE_FILE_NAME = "ReleaseStage.txt";
#endif
		private const string APP_NAME_FOLDER = "PublishingAssistant61";
#if false // repeat: in 011's PathUtilities
		public const string JOB_SPECS_INI_FILE = "JobSpecs5.ini";
#endif
		private const string OLD_JOB_SPECS_INI_FILE = "JobSpecs.ini";
#if false // repeat: in 011's PathUtilities
		public const string JOB_ADJ_PROPS_INI_FILE = "AdjustmentProps.ini";
#endif
		private const string JOB_IMPORT_FOLDER_NAME = "Import";
#if false // repeat: in 011's PathUtilities
		public const string PA_PROJECT_SETTINGS_FILE = "PAProjectSettings.xml";
#endif

		#region Properties

		public static string WritableDataPath
		{
			get
			{
				// The folder is resolved once per process and cached in writableDataPath.
				if (writableDataPath == null)
				{
					writableDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), APP_NAME_FOLDER);
					// The settings file is copied forward only when this version's folder is first
					// created, so an existing folder never picks up a newer file from an older
					// version.
					if (!Directory.Exists(writableDataPath))
					{
						CreateFolder(writableDataPath);
						string currentIni = Path.Combine(writableDataPath, "PublishingAssistant.ini");
						// The order matters: the first listed folder that holds a settings file
						// wins, so the newest older version is checked first.
						List<string> oldVersionsDataPath = new List<string> { "PublishingAssistant6", "PublishingAssistant51", "PublishingAssistant5" };
						foreach (string oldversion in oldVersionsDataPath)
						{
							string previousVersionIni = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), oldversion, "PublishingAssistant.ini");
							if (File.Exists(previousVersionIni))
							{
								// File.Copy throws if the target already exists; the folder was
								// just created, so the target is expected to be absent here.
								File.Copy(previousVersionIni, currentIni);
								break; // Stop looking through the list of versions as soon as we find one that works.
							}
						}
					}
				}
				return writableDataPath;
			}
		}

		#endregion Properties

#if false // repeat: in 011's PathUtilities
		public static string GetTempImagePath(string imageName)
		{
			string dir = Path.Combine(WritableDataPath, TEMP_IMAGE_DATA_PATH);
			Directory.CreateDirectory(dir);
			return Path.Combine(dir, imageName);
		}
#endif

		public static string GetTempImagePath()
		{
			string dir = Path.Combine(WritableDataPath, TEMP_IMAGE_DATA_PATH);
			Directory.CreateDirectory(dir);
			return dir;
		}

#if false // repeat: in 011's PathUtilities
		/// <returns>true if successful</returns>
		public static bool CreateFolder(string filespec)
		{
			try
			{
				Directory.CreateDirectory(filespec);
				return true;
			}
			catch
			{
				MessageBox.Show(string.Format(Localizer.Str("Problem creating folder: {0}"), filespec), Localizer.Str("Publishing Assistant"));
				Trace.TraceInformation("~~~ Problem creating folder: " + filespec);
				return false;
			}
		}
#endif

#if false // repeat: in 011's PathUtilities
		public static string AppPath
		{
			// Under the test runner the base directory is mapped onto the tests folder, so AppPath
			// resolves to the same place that tests expect.
			get { return AppDomain.CurrentDomain.BaseDirectory.Replace("PublishingAssistant\\HelperClasses.Tests", "PublishingAssistant.Tests"); }
		}
#endif

		/// <summary>
		/// Returns the storage path for general PublishingAssistant data for the given project.
		/// </summary>
		public static string GetProjectPath(string projectName)
		{
			return Path.Combine(PAGlobal.SettingsFolder, projectName);
		}

		/// <summary>
		/// Returns the storage path for Publishing Assistant job data.
		/// </summary>
		private static string GetJobsPath(string projectName)
		{
			return Path.Combine(GetProjectPath(projectName), PA_JOBS_DIRECTORY);
		}

		/// <summary>
		/// Returns the storage path for Publishing Assistant job data.
		/// </summary>
		public static string GetJobsPath(ScrText project)
		{
			return Path.Combine(project.Directory, PA_JOBS_DIRECTORY);
		}

		/// <summary>
		/// Returns the storage path for the given job within the given project.
		/// </summary>
		public static string GetJobPath(string projectName, string jobName)
		{
			return Path.Combine(GetJobsPath(projectName), jobName);
		}

		/// <summary>
		/// Returns the storage path for the given job within the given project.
		/// </summary>
		public static string GetJobPath(ScrText project, string jobName)
		{
			return Path.Combine(GetJobsPath(project), jobName);
		}

		/// <summary>
		/// Returns the import path for immediately dumping raw user data like changes and macros.
		/// This is the full path to the directory which then contains files like changes.txt and macros.py
		/// </summary>
		private static string GetImportPath(string projectName, string jobName)
		{
			return Path.Combine(GetJobPath(projectName, jobName), JOB_IMPORT_FOLDER_NAME);
		}

		/// <summary>
		/// Returns the import path for immediately dumping raw user data like changes and macros.
		/// This directory can be created on the user's side.
		/// </summary>
		public static string GetImportPath(ScrText project, string jobName)
		{
			return GetImportPath(project.Name, jobName);
		}

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Returns the path for the InDesign document used to assemble this PA Job.
		/// </summary>
		public static string GetBookFilePath(ScrText project, string jobName)
		{
			return Path.Combine(GetJobPath(project, jobName), jobName + ".indb");
		}
#endif

#if false // repeat: in 011's PathUtilities
		public static string GetPT7XJobPath(Paratext7ProjectInfo pt7XProject, string jobName)
		{
			return Path.Combine(pt7XProject.Directory, PA_JOBS_DIRECTORY, jobName);
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Path to release stage file.
		/// </summary>
		public static string ReleaseStagePath()
		{
			return Path.Combine(WritableDataPath, RELEASE_STAGE_FILE_NAME);
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// This reads WritableDataPath, so the folder is resolved if it has not been read yet.
		/// </summary>
		public static string GetTempInDesignDocumentPath()
		{
			return Path.Combine(WritableDataPath, "tempDoc.indd");
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// This also reads WritableDataPath. Only ".indd" is replaced; any other name
		/// keeps its extension, e.g. "Job.indd" becomes "Job.idml".
		/// </summary>
		public static string GetTempIdmlPath(string fileName)
		{
			var tempIdmlFolder = Path.Combine(WritableDataPath, "tempIdml");
			Directory.CreateDirectory(tempIdmlFolder);
			var idmlFileName = fileName.Replace(".indd", ".idml");
			return Path.Combine(tempIdmlFolder, idmlFileName);
		}
#endif

		public static string GetBackupFolder(string jobPath)
		{
			var bakFolder = Path.Combine(jobPath, "Backup");
			Directory.CreateDirectory(bakFolder);
			return bakFolder;
		}

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Returns the path for the submission directory.
		/// </summary>
		public static string GetSubmissionDirectory(ScrText project, string paJobName, string podSubmissionName)
		{
			return Path.Combine(GetJobPath(project, paJobName), POD_SUBMISSION_DIRECTORY_PREFIX + podSubmissionName);
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Returns the full path to the cover document for this POD Submission
		/// </summary>
		public static string GetSubmissionCoverPath(ScrText project, string paJobName, string podSubmissionName)
		{
			return Path.Combine(GetJobPath(project, paJobName), POD_SUBMISSION_COVER_PREFIX + podSubmissionName + ".indd");
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Returns the full path to the spec file for this POD Submission
		/// </summary>
		public static string GetSubmissionSpecFileName(ScrText project, string paJobName, string podSubmissionName)
		{
			return Path.Combine(GetSubmissionDirectory(project, paJobName, podSubmissionName), POD_SPEC_FILE_NAME);
		}
#endif

		/// <summary>
		/// The checks run in order and stop at the first that fails: empty, then a trailing space,
		/// then each invalid character. In the last case, every invalid character found is listed
		/// in the message.
		/// </summary>
		public static bool ValidFilename(string filename, bool showMsg = true, string msgName = "Filename", string errTitle = "Error")
		{
			string msg;
			string tracemsg;
			var ok = true;

			if (filename.Length <= 0)
			{
				msg = msgName + Localizer.Str(" is required");
				tracemsg = msgName + Localizer.Str(" is required");
				ok = false;
			}
			else if (filename.EndsWith(" ", StringComparison.Ordinal))
			{
				msg = msgName + Localizer.Str(" cannot end with a space.");
				tracemsg = msgName + Localizer.Str(" cannot end with a space.");
				ok = false;
			}
			else
			{
				msg = msgName + Localizer.Str(" cannot contain the following invalid characters: ");
				tracemsg = msgName + Localizer.Str(" cannot contain the following invalid characters: ");
				// "%" is rejected on top of the system's invalid file name characters.
				var checkChars = new string(Path.GetInvalidFileNameChars()) + "%";
				foreach (char c in checkChars.ToCharArray())
				{
					if (filename.LastIndexOf(c) != -1)
					{
						msg += c;
						tracemsg += c;
						ok = false;
					}
				}
			}

			// A non-short-circuit "&" is harmless here because both operands are plain bools.
			if (!ok & showMsg)
			{
				MessageBox.Show(msg, errTitle);
				Trace.TraceInformation("~~~ " + tracemsg);
			}

			return ok;
		}

		/// <summary>
		/// This method extracts the Paratext scripture text name from a full PA 5.1 style path.
		/// </summary>
		/// <param name="path">The path to parse; this path should be the new Paratext version 7.0 path format
		///  E.g., \\mymachinename\MAIN_Settings\_MyBT-Test-04\InDesign\TWLBackTranslation</param>
		public static string ScrTextNameFromPath(string path)
		{
			// Everything after the first "\InDesign" (any case) is cut off, and the last folder
			// left is returned. For "\\m\S\_MyBT-Test-04\InDesign\X" the result is
			// "_MyBT-Test-04". The Substring call throws if "\InDesign" is not present.
			string pathAfterScrTextName = path.Substring(0, path.IndexOf(Path.DirectorySeparatorChar + PA_JOBS_DIRECTORY, StringComparison.CurrentCultureIgnoreCase));
			return pathAfterScrTextName.Substring(pathAfterScrTextName.LastIndexOf(Path.DirectorySeparatorChar) + 1);
		}

		public static string GetJobSpecsFile(string jobPath, bool backwardsCompatible = false)
		{
			var jobSpecsPath = Path.Combine(jobPath, JOB_SPECS_INI_FILE);
			if (backwardsCompatible && !File.Exists(jobSpecsPath) && File.Exists(Path.Combine(jobPath, OLD_JOB_SPECS_INI_FILE)))
			{
				// fix up so that old values will be loaded if there isn't a new file
				jobSpecsPath = Path.Combine(jobPath, OLD_JOB_SPECS_INI_FILE);
			}
			return jobSpecsPath;
		}

		public static string GetJobSpecsFile(ScrText project, string jobName, bool backwardsCompatible = false)
		{
			return GetJobSpecsFile(GetJobPath(project, jobName), backwardsCompatible);
		}

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// Returns the folder holding the default files.
		/// Throws if the default files are missing.
		/// </summary>
		public static string DefaultFilesFolder
		{
			get
			{
				// On success the value is cached. On failure the cache is reset to null before
				// throwing, so the next read tries again.
				if (defaultFilesFolder == null)
				{
					defaultFilesFolder = "";
					// In test mode with no settings directory, the path stays relative to "".
					if (!UI.TestMode || ScrTextCollection.SettingsDirectory != null)
					{
						defaultFilesFolder = ScrTextCollection.SettingsDirectory;
					}
					defaultFilesFolder = Path.Combine(defaultFilesFolder, "_PA_DefaultFiles", APP_NAME_FOLDER);
					if (PADeveloper.IsDeveloper)
					{
						defaultFilesFolder = DevelopmentSourceFolder(AppPath, "DefaultFiles", defaultFilesFolder);
					}
					Trace.WriteLine("DefaultFilesFolder = " + defaultFilesFolder);
					string testPath = Path.Combine(defaultFilesFolder, "defaultShellInDesign.txt");
					if (!File.Exists(testPath))
					{
						string msg = string.Format(NetLoc.Localizer.Str("The file \"{0}\" is missing. You could try uninstalling Publishing Assistant and installing it again."), testPath);
						string exMsg = string.Format("The file \"{0}\" is missing. You could try uninstalling Publishing Assistant and installing it again.", testPath);
						defaultFilesFolder = null;
						throw new InvalidPADataException(exMsg, msg);
					}
				}
				return defaultFilesFolder;
			}
		}
#endif

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// The source subfolder is used only when "PublishingAssistant" appears after position 0 in
		/// appPath and that folder exists; otherwise defaultPath is returned.
		/// </summary>
		public static string DevelopmentSourceFolder(string appPath, string subFolderName, string defaultPath)
		{
			string sFolder = defaultPath;
			var iPAppPos = appPath.IndexOf("PublishingAssistant", StringComparison.OrdinalIgnoreCase);
			if (iPAppPos > 0)
			{
				var sTestF = Path.Combine(appPath.Substring(0, iPAppPos), "PublishingAssistant", subFolderName);
				if (Directory.Exists(sTestF))
				{
					sFolder = sTestF;
				}
			}
			return sFolder;
		}
#endif

		/// <summary>
		/// This method gets the project name from a full path.
		/// </summary>
		public static string ProjectNameFromPath(string path)
		{
			int offset = ScrTextCollection.SettingsDirectory.Length;
			if (offset >= path.Length)
			{
				return "";
			}
			// The settings folder is given with or without its closing separator
			var projectAndMore = path.Substring(offset).TrimStart(Path.DirectorySeparatorChar);
			if (projectAndMore.Contains(Path.DirectorySeparatorChar.ToString()))
			{
				return projectAndMore.Substring(0, projectAndMore.IndexOf(Path.DirectorySeparatorChar));
			}
			return projectAndMore;
		}

#if false // repeat: in 011's PathUtilities
		/// <summary>
		/// This method gets the job name from a full path.
		/// See the comment on method GetJobPath(project, job)
		/// </summary>
		public static string JobNameFromPath(string path)
		{
			// The offset skips "InDesign" plus one separator. If "InDesign" is absent, IndexOf
			// gives -1, so the offset becomes 8 and an unrelated part of the path is returned.
			int offset = path.IndexOf(PA_JOBS_DIRECTORY, StringComparison.CurrentCultureIgnoreCase) + PA_JOBS_DIRECTORY.Length + 1;
			if (offset >= path.Length)
			{
				return "";
			}
			var jobNameAndMore = path.Substring(offset);
			if (jobNameAndMore.Contains("\\"))
			{
				return jobNameAndMore.Substring(0, jobNameAndMore.IndexOf("\\", StringComparison.CurrentCulture));
			}
			return jobNameAndMore;
		}
#endif

#if false // repeat: in 011's PathUtilities
		public static string GetPAProjectSettingsPath(ScrText project)
		{
			return GetPAProjectSettingsPath(project.Directory);
		}
#endif

#if false // repeat: in 011's PathUtilities
		public static string GetPAProjectSettingsPath(string scrTextDirectory)
		{
			return Path.Combine(scrTextDirectory, PA_PROJECT_SETTINGS_FILE);
		}
#endif

		public static bool ValidJobName(string newJobName)
		{
			// Only printable ASCII from space to '~' is allowed. An empty name also matches.
			return Regex.IsMatch(newJobName, "^[ -~]*$");
		}
#if false // repeat: in 011's PathUtilities
		public static string GetRegistrationPath()
		{
			return Path.Combine(ParatextInfo.AppDataFolder, "RegistrationInfo.xml");
		}
#endif
	}
}
