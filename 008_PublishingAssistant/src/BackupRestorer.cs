/*
 * Restores a Publishing Assistant job backup from a zip archive into the local Paratext settings
 * folder, then reopens its fonts and InDesign books and reports what happened in a results window.
 * CategorizeFiles loads the archive and sorts its entries into the static lists, the book and
 * document paths, and the job specs texts. DeterminePrimaryJobSpecs and GetIDVersionAndFontCatalog
 * then set the primary and secondary job fields, the InDesign version and both font catalogs.
 * Every later step reads those static fields, so Restore must call them in its fixed order. The
 * static archive stays open across the whole run and is disposed only near the end of Restore.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using InDesign;
using Ionic.Zip;
using Microsoft.Win32;
using NetLoc;
using Paratext;
using Paratext.Base;
using Paratext.Data;
using Paratext.Data.Encodings;
using Paratext.Data.Users;
using Paratext.Utils;
using PartEd.UI;
using Ptx.Utils.UI;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;
using SIL.Extensions;
using SIL.Scripture;

namespace PublishingAssistant
{
	public static class BackupRestorer
	{
		/// <summary>
		/// Prefix every restorable project entry in the archive must start with;
		/// CalculateNewParatextFilename swaps it for PAGlobal.SettingsFolder.
		/// </summary>
		private const string DEFAULT_PARATEXT_PROJECTS_FOLDER = "My Paratext 8 Projects";
		/// <summary>
		/// Any entry path containing this older folder name makes CategorizeFiles reject the whole
		/// backup.
		/// </summary>
		private const string OLD_PARATEXT_PROJECTS_FOLDER = "My Paratext Projects";
		/// <summary>
		/// Maps each project's old 40-character GUID to its newly generated one, filled while
		/// settings.xml files are rewritten and then applied to every restored JobSpecs5.ini.
		/// Nothing here clears it, so pairs added by earlier restores in the same process are
		/// applied too.
		/// </summary>
		static Dictionary<string, string> guidDictionary = new Dictionary<string, string>();
		/// <summary>
		/// Number of debug ".bad" entries found by CategorizeFiles; it is only used in the restore
		/// options dialog label and default.
		/// </summary>
		static int justInTimeBackupCount;
		/// <summary>
		/// Font catalog deserialized from a fontcatalog.xml entry; it stays an empty list when the
		/// archive has none or it cannot be read.
		/// </summary>
		static List<FontCatalogRegionItem> restoredFullFontCatalog;
		/// <summary>
		/// Archive opened by CategorizeFiles and used by every extraction helper; Restore disposes
		/// it after the number scripts are written.
		/// </summary>
		static Unzip zipFile;

		/// <summary>
		/// Filled by CategorizeFiles. oldFontZipEntries starts empty and only gains entries when
		/// SelectInstalledFonts moves fonts already installed locally out of newFontZipEntries.
		/// </summary>
		static List<ZipMember> projectZipEntries;
		static List<ZipMember> oldFontZipEntries;
		static List<ZipMember> newFontZipEntries;
		static List<ZipMember> numberScriptZipEntries;
		static List<ZipMember> miscellaneousZipEntries;

		/// <summary>
		/// Region of the secondary (diglot) job's InDesign version; null when the backup holds a
		/// single job.
		/// </summary>
		static string secondaryIDRegion;
		/// <summary>
		/// The restored catalog region chosen for the local InDesign version's catalog key, or the
		/// largest region when no key matches.
		/// </summary>
		static Dictionary<string, FontFamilyItem> restoredFontCatalog;
		/// <summary>
		/// Font catalog of this machine, compared with restoredFontCatalog by full style name to
		/// decide which fonts are already installed.
		/// </summary>
		static Dictionary<string, FontFamilyItem> ourFontCatalog;
		/// <summary>
		/// Release and region parsed from the primary job specs (ppIDVersion and
		/// ppIDVersionRegion); both stay null when no primary job specs exist.
		/// </summary>
		static string primaryIDRelease;
		static string primaryIDRegion;
		/// <summary>
		/// Installed InDesign version that will open the job; null when none fits, in which case
		/// Restore turns off opening InDesign.
		/// </summary>
		static IDApplicationVersion localIDVersion;
		/// <summary>
		/// Job folders are absolute paths under ScrTextCollection.SettingsDirectory; the specs
		/// fields hold the full JobSpecs5.ini text, and both secondary fields are null for a
		/// single-job backup.
		/// </summary>
		static string primaryJobFolder;
		static string secondaryJobFolder;
		static string primaryJobSpecs;
		static string secondaryJobSpecs;

		/// <summary>
		/// Menu entry point: asks for a zip, checks it holds a job, makes sure InDesign is closed,
		/// confirms any overwrite, then runs Restore with a fixed configuration that skips the
		/// options dialog.
		/// </summary>
		public static void ClickRestoreJobBackup()
		{
			string zipFileName = "";
			try
			{
				using (var fbd = new OpenFileDialog())
				{
					fbd.CheckFileExists = true;
					fbd.CheckPathExists = true;
					fbd.DefaultExt = "zip";
					fbd.Filter = "Zip Files|*.zip";
					// Starts in the folder of the last restore, and that folder is saved again as
					// soon as a file is picked.
					fbd.InitialDirectory = PAGlobal.AppSettings.GetSetting("General", "lastRestoreFolder", PAGlobal.SettingsFolder);
					fbd.Title = Localizer.Str("Select File to Restore");
					if (fbd.ShowDialog() == DialogResult.Cancel)
						return;
					PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", FileUtils.GetFolderName(fbd.FileName));
					zipFileName = fbd.FileName;
					Trace.TraceInformation("~~~ Restore {0}", zipFileName);
				}

				// A backup without a JobSpecs5.ini under the expected folder layout is refused
				// before anything is changed on disk.
				Tuple<string, string> projectAndJobName = GetBackupProjectAndJobName(zipFileName);
				if (projectAndJobName == null)
				{
					MessageBox.Show(Localizer.Str("A job specs file could not be found. Are you sure this is a valid PA Job backup?"), Localizer.Str("Restore Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}

				// Keeps asking until InDesign is no longer running; Cancel leaves without
				// restoring.
				while (IDUtilities.IsIDAppRunning())
				{
					if (MessageBox.Show(Localizer.Str("Please make sure all your files are saved, and close InDesign to proceed with the restore."), Localizer.Str("Restore Warning"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
						return;
				}

				string primaryProjectFolder = projectAndJobName.Item1;
				string primaryJobName = projectAndJobName.Item2;
				// A missing Paratext project only warns; the user may still go on with the job
				// restore.
				if (!Directory.Exists(PathUtilities.GetProjectPath(primaryProjectFolder)) && MessageBox.Show(Localizer.Str("The project that this job belongs to is not present. Some functionality may not work as expected."), Localizer.Str("Restore Warning"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
					return;
				// An existing job folder needs two confirmations and is then deleted with all its
				// contents, so files left over from the old job cannot mix with restored ones.
				if (Directory.Exists(PathUtilities.GetJobPath(primaryProjectFolder, primaryJobName)))
				{
					if (MessageBox.Show(Localizer.Str("The job that you are restoring already exists. If you continue, the current job will be overwritten and any changes will be lost. Are you sure?"), Localizer.Str("Restore Warning"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
						return;
					if (MessageBox.Show(Localizer.Str("Are you really sure? There's no way to undo this. Any changes will be lost forever."), Localizer.Str("Restore Warning"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
						return;

					Directory.Delete(PathUtilities.GetJobPath(primaryProjectFolder, primaryJobName), true);
				}

				// RestoreProject is false here, so project settings are not rewritten and only
				// entries under the primary job folder are extracted.
				var configuration = new BackupConfiguration
					{
						OpenId = true,
						ConvertToCS6 = false,
						OpenNewFonts = true,
						OpenOldFonts = false,
						RemoveDocuments = false,
						RestoreJustInTimeBackups = false,
						RestorePAIni = false,
						ShowFileList = false,
						ShowJobSpecs = false,
						RestoreProject = false
					};
				// A non-null configuration makes Restore skip the GetConfiguration dialog.
				Restore(zipFileName, configuration);
			}
			catch (ZipException exception)
			{
				// A corrupt or non-zip file surfaces as ZipException during loading or extraction
				// and is turned into an InvalidPADataException carrying both plain and localized
				// text.
				ErrorUtils.LogException(exception);

				string unlocalized = $"It appears that the zip file \"{zipFileName}\" is corrupted or is not a valid ZIP file.";
				string localized = string.Format(Localizer.Str("It appears that the zip file \"{0}\" is corrupted or is not a valid ZIP file."), zipFileName);
				throw new InvalidPADataException(unlocalized, localized);
			}
		}

		/// <summary>
		/// Scans a freshly loaded archive for the first "My Paratext 8
		/// Projects/&lt;project&gt;/InDesign/&lt;job&gt;/JobSpecs5.ini" entry, accepting either
		/// slash. For example, "My Paratext 8 Projects/ABC/InDesign/Job1/JobSpecs5.ini" yields
		/// ("ABC", "Job1"). Returns null when no entry matches.
		/// </summary>
		private static Tuple<string, string> GetBackupProjectAndJobName(string zipFileName)
		{
			var unzip = new Unzip();
			unzip.Load(zipFileName);
			// The dot in the file name is escaped so it only matches a literal period.
			var regex = new Regex($@"{DEFAULT_PARATEXT_PROJECTS_FOLDER}[\\\/]([^\\\/]+)[\\\/]InDesign[\\\/]([^\\\/]+)[\\\/]{"JobSpecs5.ini".Replace(".", @"\.")}");
			foreach (ZipMember zipMember in unzip.ListAll())
			{
				var match = regex.Match(zipMember.FileName);
				if (match.Success)
					return new Tuple<string, string>(match.Groups[1].Value, match.Groups[2].Value);
			}
			return null;
		}

		/// <summary>
		/// Runs the full restore. The call order matters: CategorizeFiles fills the static lists
		/// and opens zipFile; DeterminePrimaryJobSpecs needs its job specs;
		/// GetIDVersionAndFontCatalog needs the primary specs; SelectInstalledFonts needs both
		/// catalogs. Only then are files written, InDesign opened and the results shown. A null
		/// configuration makes the user choose options in a dialog.
		/// </summary>
		public static void Restore(string zipFileName, BackupConfiguration configuration)
		{
			ErrorUtils.LogParameters("zipFileName", zipFileName);

			List<string> idBooks = new List<string>();
			string resultInformation = "";
			string resultError = "";
			List<string> idDocuments = new List<string>();
			List<string> jobs = new List<string>();
			Dictionary<string, string> jobSpecsList = new Dictionary<string, string>();
			List<ZipMember> ssfZipEntries = CategorizeFiles(zipFileName, idBooks, idDocuments, jobSpecsList);
			// Counted before SelectInstalledFonts runs, so at this point every font entry is still
			// in newFontZipEntries and oldFontZipEntries is empty.
			int fileCount = ssfZipEntries.Count + projectZipEntries.Count + newFontZipEntries.Count + numberScriptZipEntries.Count + miscellaneousZipEntries.Count;
			DeterminePrimaryJobSpecs(jobSpecsList);
			string secondaryIDVersion = GetIDVersionAndFontCatalog(ref resultError);
			SelectInstalledFonts();
			// .pfb files are left out because OpenFontFiles only launches .ttf, .otf, .ttc and
			// .pfm files; for a.pfm, a.pfb and b.ttf the count is 2.
			int zipNewFontEntriesCount = newFontZipEntries.Count(n => !n.FileName.EndsWith(".pfb", StringComparison.CurrentCultureIgnoreCase));
			if (configuration == null)
			{
				configuration = GetConfiguration(fileCount, zipNewFontEntriesCount, zipFileName);
			}

			ErrorUtils.LogParameters("Restore configuration:");
			Trace.TraceInformation("                     Show list of Files: " + (configuration.ShowFileList ? "True" : "False"));
			Trace.TraceInformation("                 Open uninstalled fonts: " + (configuration.OpenNewFonts ? "True" : "False"));
			Trace.TraceInformation("           Open already installed fonts: " + (configuration.OpenOldFonts ? "True" : "False"));
			Trace.TraceInformation("           Restore just-in-time backups: " + (configuration.RestoreJustInTimeBackups ? "True" : "False"));
			Trace.TraceInformation("                      Show JobSpecs.ini: " + (configuration.ShowJobSpecs ? "True" : "False"));
			Trace.TraceInformation("        Restore PublishingAssistant.ini: " + (configuration.RestorePAIni ? "True" : "False"));
			Trace.TraceInformation("                   Open job in InDesign: " + (configuration.OpenId ? "True" : "False"));
			Trace.TraceInformation("            Convert documents to ID ???: " + (configuration.ConvertToCS6 ? "True" : "False"));
			Trace.TraceInformation("     Remove missing documents from book: " + (configuration.RemoveDocuments ? "True" : "False"));

			resultInformation += String.Format(Localizer.Str("The zip file contained {0} file(s)."), fileCount) + Environment.NewLine + Environment.NewLine;

			if (configuration.ShowFileList)
			{
				ShowFileList(ssfZipEntries);
			}

			// Files must be on disk before ResetCategoryPointers and CreateImportFolders read and
			// rewrite them.
			RestoreFiles(configuration, ssfZipEntries);

			// Also collects the job folders of all restored books into jobs, which
			// CreateImportFolders then uses.
			resultInformation = ResetCategoryPointers(jobs, idBooks, resultInformation);

			CreateImportFolders(jobs);

			DisplayFonts(configuration, zipNewFontEntriesCount);

			string miscellaneousFolder = RestoreMiscellaneousFiles(ref resultInformation);

			RestorePAIni(configuration);

			// With no usable InDesign installed, opening is turned off so OpenIDFiles and
			// OpenIDAndBook never need localIDVersion.
			if (localIDVersion == null)
			{
				configuration.OpenId = false;
			}

			resultInformation = OpenIDFiles(configuration, resultInformation, idBooks, idDocuments, secondaryIDVersion, ref resultError);

			resultError = RestoreNumberScripts(resultError);

			// No extraction may happen after this point, since every extraction helper goes
			// through zipFile.
			zipFile.Dispose();

			DisplayResults(resultError, resultInformation, miscellaneousFolder);

			// Runs last because it may end the whole process when the user accepts its message.
			FixTmpStyleProblem();
		}

		/// <summary>
		/// Shows errors in red first and information in black after them, then scrolls back to the
		/// top; the folder is handed to the form so it can show the miscellaneous files.
		/// </summary>
		private static void DisplayResults(string resultError, string resultInformation, string miscellaneousFolder)
		{
			using (var rrf = new RestoreResultsForm())
			{
				rrf.rtbResults.Text = "";
				rrf.rtbResults.AppendText(Environment.NewLine);
				rrf.rtbResults.SelectionColor = Color.Red;
				rrf.rtbResults.AppendText(resultError);
				rrf.rtbResults.SelectionColor = Color.Black;
				rrf.rtbResults.AppendText(resultInformation);
				rrf.rtbResults.SelectionStart = 0;
				rrf.rtbResults.ScrollToCaret();
				rrf.FitText();
				rrf.btnClose.Focus();
				rrf.miscellaneousFolder = miscellaneousFolder;
				rrf.TestableShowDialog();
			}
		}

		/// <summary>
		/// Copies each archived number script into the application's NumberScripts folder. A file
		/// is written only when it is missing or its bytes differ, and each such change is reported
		/// in the error text so it stands out in red.
		/// </summary>
		private static string RestoreNumberScripts(string resultError)
		{
			foreach (ZipMember zipMember in numberScriptZipEntries)
			{
				string outputFilename = Path.Combine(PathUtilities.AppPath, "NumberScripts", Path.GetFileName(zipMember.FileName));
				zipFile.Extract(zipMember);
				if (File.Exists(outputFilename))
				{
					if (!zipMember.Data.SequenceEqual(File.ReadAllBytes(outputFilename)))
					{
						File.WriteAllBytes(outputFilename, zipMember.Data);
						resultError += String.Format(Localizer.Str("The number script \"{0}\" was changed on your system."), Path.GetFileNameWithoutExtension(zipMember.FileName)) + Environment.NewLine + Environment.NewLine;
					}
				}
				else
				{
					File.WriteAllBytes(outputFilename, zipMember.Data);
					resultError += String.Format(Localizer.Str("The number script \"{0}\" was added to your system."), Path.GetFileNameWithoutExtension(zipMember.FileName)) + Environment.NewLine + Environment.NewLine;
				}
			}
			return resultError;
		}

		/// <summary>
		/// Opens the job in InDesign when requested and checks document metadata, returning the
		/// updated information text while errors go through resultError. A diglot backup opens the
		/// secondary job first and the primary job last; if the two InDesign versions differ,
		/// InDesign is shut down in between so the primary job runs in its own version.
		/// </summary>
		private static string OpenIDFiles(BackupConfiguration configuration, string resultInformation, List<string> idBooks, List<string> idDocuments, string secondaryIDVersion, ref string resultError)
		{
			if (primaryJobFolder != null)
			{
				if (configuration.ShowJobSpecs)
				{
					// Opens the restored job specs with whatever application the shell associates
					// with .ini files.
					Process.Start(Path.Combine(primaryJobFolder, "JobSpecs5.ini"));
				}

				if (configuration.OpenId)
				{
					resultInformation += String.Format(Localizer.Str("The job folder is {0}."), primaryJobFolder) + Environment.NewLine + Environment.NewLine;
					resultInformation += String.Format(Localizer.Str("The ID Version is {0} ({1})."), primaryIDRelease, primaryIDRegion) + Environment.NewLine + Environment.NewLine;

					if (secondaryJobFolder != null)
					{
						// Only the primary job's returned text is added to the report; the text
						// returned here is not kept.
						OpenIDAndBook(idBooks, idDocuments, secondaryJobFolder, new IDApplicationVersion(secondaryIDVersion, secondaryIDRegion), configuration);
						if (primaryIDRelease != secondaryIDVersion || primaryIDRegion != secondaryIDRegion)
						{
							IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
						}
					}
					resultInformation += OpenIDAndBook(idBooks, idDocuments, primaryJobFolder, new IDApplicationVersion(primaryIDRelease, primaryIDRegion), configuration);
				}

				// Runs whether or not InDesign was opened for the job.
				resultError = CheckMetadata(configuration, idDocuments, resultError);
			}
			else
			{
				resultError += Localizer.Str("It was not possible to determine the job folder.") + Environment.NewLine + Environment.NewLine;
			}
			return resultInformation;
		}

		/// <summary>
		/// When enabled, overwrites PublishingAssistant.ini with the archived copy but keeps the
		/// local email address. The existing email line is read before the overwrite and saved back
		/// afterwards, falling back to the registration email. Settings are reloaded from the new
		/// file so later reads see the restored values.
		/// </summary>
		private static void RestorePAIni(BackupConfiguration configuration)
		{
			if (configuration.RestorePAIni)
			{
				foreach (ZipMember zipEntry in miscellaneousZipEntries)
				{
					if (zipEntry.FileName.EndsWith("publishingassistant.ini", StringComparison.InvariantCultureIgnoreCase))
					{
						string backupFilename = Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistant.ini");
						string email = "";
						if (File.Exists(backupFilename))
						{
							// Multiline mode lets ^ match the email line anywhere in the file;
							// Trim removes the trailing carriage return captured by (.*).
							email = Regex.Match(File.ReadAllText(backupFilename), @"^email=(.*)", RegexOptions.Multiline).Groups[1].Value.Trim();
						}
						ExtractAndWriteFile(backupFilename, zipEntry);
						PAGlobal.AppSettings.ForgetSettings();
						PAGlobal.AppSettings = new ApplicationSettings();
						if (String.IsNullOrEmpty(email))
						{
							email = RegistrationInfo.EmailAddress;
						}
						PAGlobal.AppSettings.SaveSetting("General", "email", email);
						string ptwProjectNameAndProgress = PAGlobal.AppSettings.GetSetting("Current", "LastPtwProject", "");
						// Marks the last project entry as restored, once. For example, "ABC -
						// Proofs" becomes "ABC -  Restored: Proofs", and running again leaves it
						// unchanged because the prefix is already there.
						int index = ptwProjectNameAndProgress.IndexOf("-  ", StringComparison.Ordinal);
						if (index >= 0 && !ptwProjectNameAndProgress.Substring(index + 3).StartsWith("Restored: ", StringComparison.Ordinal))
						{
							ptwProjectNameAndProgress = ptwProjectNameAndProgress.Substring(0, index + 3) + "Restored: " + ptwProjectNameAndProgress.Substring(index + 3);
							PAGlobal.AppSettings.SaveSetting("Current", "LastPtwProject", ptwProjectNameAndProgress);
						}
					}
				}
			}
		}

		/// <summary>
		/// Writes every uncategorized entry into a DebugRestoreMisc folder that is emptied first,
		/// and lists their names in the information text. Entries are flattened to bare file names,
		/// so entries with the same name from different folders overwrite each other and the last
		/// one wins. The folder path is returned even when nothing was written.
		/// </summary>
		static string RestoreMiscellaneousFiles(ref string resultInformation)
		{
			string miscellaneousFolder = Path.Combine(PathUtilities.WritableDataPath, "DebugRestoreMisc");
			if (miscellaneousZipEntries.Count > 0)
			{
				string miscellaneousFiles = "";
				if (!Directory.Exists(miscellaneousFolder))
				{
					Directory.CreateDirectory(miscellaneousFolder);
				}
				FileUtils.SHDeleteFiles(miscellaneousFolder, "*.*");
				foreach (ZipMember zipEntry in miscellaneousZipEntries)
				{
					string filename = Path.GetFileName(zipEntry.FileName);
					ExtractAndWriteFile(Path.Combine(miscellaneousFolder, filename), zipEntry);
					miscellaneousFiles += "        " + FileUtils.GetFileName(filename) + Environment.NewLine;
				}
				resultInformation += Localizer.Str("Miscellaneous files have been saved to:") + Environment.NewLine + miscellaneousFolder + Environment.NewLine + miscellaneousFiles + Environment.NewLine + Environment.NewLine;
			}
			return miscellaneousFolder;
		}

		/// <summary>
		/// Launches font files for installation when the matching option is on and there is
		/// something to open. When InDesign will be opened afterwards, a message box pauses the
		/// restore until the user has installed them.
		/// </summary>
		private static void DisplayFonts(BackupConfiguration configuration, int zipNewFontEntriesCount)
		{
			if ((zipNewFontEntriesCount > 0 && configuration.OpenNewFonts) || (oldFontZipEntries.Count > 0 && configuration.OpenOldFonts))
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
					MessageBox.Show(Localizer.Str("Press OK when you have installed the fonts and you are ready to start InDesign."), Localizer.Str("PA Restore"), MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
		}

		/// <summary>
		/// Points each restored job's specs at its new local folder and makes sure an Import folder
		/// exists; OpenIDAndBook lists .ini files in that folder when converting, which needs it to
		/// exist.
		/// </summary>
		private static void CreateImportFolders(List<string> jobFolders)
		{
			foreach (string jobFolder in jobFolders)
			{
				UpdateJobPointer(jobFolder);
				string importFolder = Path.Combine(jobFolder, "Import");
				if (!Directory.Exists(importFolder))
				{
					Directory.CreateDirectory(importFolder);
				}
			}
		}

		/// <summary>
		/// Shuts down a running InDesign before job files are overwritten, extracts everything, and
		/// refreshes the Paratext project list so restored projects can be found. For a full
		/// project restore, each project named by the parent folder of a settings.xml entry has its
		/// books-present list reset and saved, and becomes the current project.
		/// </summary>
		private static void RestoreFiles(BackupConfiguration configuration, List<ZipMember> ssfZipEntries)
		{
			if (configuration.OpenId && PAGlobal.IDApp != null)
			{
				IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
			}
			RestoreAllParatextAndPaFiles(ssfZipEntries, projectZipEntries, configuration);
			ScrTextCollection.RefreshScrTexts(true);
			if (configuration.RestoreProject)
			{
				foreach (ZipMember zipMember in ssfZipEntries)
				{
					ScrText project = ScrTextCollection.Get(Path.GetFileName(Path.GetDirectoryName(zipMember.FileName)));
					project.SetBooksPresent(null);
					project.Save();
					PAGlobal.CurrentProjectName = project.Name;
				}
			}
		}

		/// <summary>
		/// Writes the names of all categorized entries to temp.txt in the settings folder, opens
		/// it, and asks whether to continue. Cancel throws QuietPACancel before any file is
		/// extracted.
		/// </summary>
		private static void ShowFileList(List<ZipMember> ssfZipEntries)
		{
			File.Delete(Path.Combine(PAGlobal.SettingsFolder, "temp.txt"));
			FileUtils.WriteTextToFile(GetFileList(ssfZipEntries) + GetFileList(projectZipEntries) + GetFileList(newFontZipEntries) + GetFileList(oldFontZipEntries) + GetFileList(numberScriptZipEntries) + GetFileList(miscellaneousZipEntries), Path.Combine(PAGlobal.SettingsFolder, "temp.txt"), StringEncoders.UTF8);
			ShellUtilities.OpenFileInApplication("temp.txt", PAGlobal.SettingsFolder, "");
			if (MessageBox.Show(Localizer.Str("Do you want to continue with the restore?"), Localizer.Str("Continue?"), MessageBoxButtons.OKCancel) == DialogResult.Cancel)
			{
				throw new QuietPACancel("User cancelled restore after seeing file list.");
			}
		}

		/// <summary>
		/// Opens InDesign for the local version without user prompts and checks every restored
		/// .indd, except MasterDoc.indd, for changed metadata. Documents that fail with either
		/// listed COM error code are reported as corrupted; any other COM error propagates. Prompts
		/// are turned back on afterwards, and InDesign is closed again if the job is not meant to
		/// stay open.
		/// </summary>
		private static string CheckMetadata(BackupConfiguration configuration, List<string> idDocuments, string resultError)
		{
			string resultError2 = "";
			if (localIDVersion != null)
			{
				IDUtilities.CreateIdAppObject(localIDVersion);
			}
			if (PAGlobal.IDApp != null)
			{
				((_Application)PAGlobal.IDApp).ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
				foreach (string document in idDocuments)
				{
					// These EndsWith checks use culture-sensitive, case-sensitive matching, so a
					// name ending in ".INDD" is not checked.
					if (document.EndsWith(".indd", StringComparison.InvariantCulture) && !document.EndsWith("MasterDoc.indd", StringComparison.InvariantCulture))
					{
						try
						{
							string additionalDetail = DocumentMetadata.CheckForChangedMetadata(document, false);
							if (additionalDetail.Length > 0)
							{
								resultError2 += additionalDetail + Environment.NewLine;
							}
						}
						catch (COMException exception)
						{
							if (exception.ErrorCode != 3588 && exception.ErrorCode != -2147467259)
							{
								throw;
							}

							resultError2 += String.Format(Localizer.Str("{0} is corrupted."), Path.GetFileName(document)) + Environment.NewLine;
						}
					}
				}
				((_Application)PAGlobal.IDApp).ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idInteractWithAll;
				if (!configuration.OpenId)
				{
					IDUtilities.ShutdownInDesign(idSaveOptions.idAsk);
				}
			}
			if (resultError2 != "")
			{
				resultError += resultError2 + Environment.NewLine + Environment.NewLine;
			}
			return resultError;
		}

		/// <summary>
		/// Collects each restored book's folder into jobs, skipping duplicates, and repairs
		/// category image paths in that job's saved book settings. A category keeps its broken path
		/// unless a file of the same name exists in the job's "Category Images" folder. For
		/// example, a missing "D:\Old\lion.png" becomes "&lt;job&gt;\Category Images\lion.png" when
		/// that file exists. The settings are saved and a note is added only when at least one path
		/// changed.
		/// </summary>
		private static string ResetCategoryPointers(List<string> jobs, List<string> idBooks, string resultInformation)
		{
			foreach (string idBook in idBooks)
			{
				// See if job is already in the jobs list
				string jobFolder = FileUtils.GetFolderName(idBook);
				if (!jobs.Contains(jobFolder))
				{
					jobs.Add(jobFolder);
				}
				// If job has a Category Images folder
				if (SBUtilities.DeserializableFileExists(jobFolder))
				{
					bool foundMatch = false;
					// Load book settings
					SBPageDefinition pageDefinition = SBPageDefinition.InitializeFromFile(jobFolder);
					// Find category with a bad image path with a file in the category images folder with that name
					foreach (var category in pageDefinition.CategoryDefs)
					{
						if (category.UseCategorySettings && category.ImageFileName != "" && !File.Exists(category.ImageFileName) && Directory.Exists(Path.Combine(jobFolder, "Category Images")))
						{
							string imageFilename = Path.Combine(jobFolder, "Category Images\\") + FileUtils.GetFileName(category.ImageFileName);
							if (File.Exists(imageFilename))
							{
								category.ImageFileName = imageFilename;
								foundMatch = true;
							}
						}
					}

					// If bad image path was matched, reset path and save the book.
					if (foundMatch)
					{
						pageDefinition.SaveChanges(jobFolder);
					resultInformation += Localizer.Str(@"Category image files have been relocated to the job's ''Category Images'' folder. You may need to relink them in the InDesign documents.") + Environment.NewLine + Environment.NewLine;
					}
				}
			}
			return resultInformation;
		}

		/// <summary>
		/// Moves archived fonts already installed on this machine from newFontZipEntries to
		/// oldFontZipEntries. A zip font is matched to a restored catalog style by file name, and
		/// that style counts as installed when any local style has the same full name. In test mode
		/// every font is treated as installed.
		/// </summary>
		private static void SelectInstalledFonts()
		{
			if (UI.TestMode)
			{
				oldFontZipEntries = newFontZipEntries;
				newFontZipEntries = new List<ZipMember>();
				return;
			}

			// Iterates over a copy because matching entries are removed from the list inside the
			// loop.
			foreach (ZipMember zipMember in newFontZipEntries.ToArray())
			{
				foreach (KeyValuePair<string, FontFamilyItem> family in restoredFontCatalog)
				{
					foreach (KeyValuePair<string, FontStyleItem> style in family.Value.FontStyleList)
					{
						if (string.Equals(Path.GetFileName(style.Value.FileName), Path.GetFileName(zipMember.FileName), StringComparison.InvariantCultureIgnoreCase))
						{
							// Search our installed fonts for the full name of an uninstalled font
							foreach (KeyValuePair<string, FontFamilyItem> ourFamily in ourFontCatalog)
							{
								foreach (KeyValuePair<string, FontStyleItem> ourStyle in ourFamily.Value.FontStyleList)
								{
									if (style.Value.FullName == ourStyle.Value.FullName)
									{
										oldFontZipEntries.Add(zipMember);
										newFontZipEntries.Remove(zipMember);
									}
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Picks the primary job from the job specs texts, keyed by paths such as
		/// "ABC\InDesign\Job1". A single entry is the primary. With several, only the first and
		/// last entries are tried, in both orders; if neither pairing is a diglot match, an
		/// InvalidPADataException is thrown. With no entries nothing is assigned.
		/// </summary>
		private static void DeterminePrimaryJobSpecs(Dictionary<string, string> jobSpecsList)
		{
			if (jobSpecsList.Count == 1) // No master/diglot job; only one job included.
			{
				primaryJobSpecs = jobSpecsList.First().Value;
				primaryJobFolder = Path.Combine(ScrTextCollection.SettingsDirectory, jobSpecsList.First().Key);
				secondaryJobFolder = null;
				secondaryJobSpecs = null;
				return;
			}

			if (jobSpecsList.Count > 1) // Master/diglot job; there are multiple .SSF definitions.
			{
				if (ConsiderPrimaryJobSpecs(jobSpecsList.First(), jobSpecsList.Last()))
					return;

				if (ConsiderPrimaryJobSpecs(jobSpecsList.Last(), jobSpecsList.First()))
					return;

				throw new InvalidPADataException("Publishing Assistant was unable to determine the primary project and job.", Localizer.Str("Publishing Assistant was unable to determine the primary project and job."));
			}
		}

		/// <summary>
		/// Decides whether jobPair2 is the diglot primary whose secondary is jobPair1. For example,
		/// with keys "A\InDesign\J1" and "B\InDesign\J2", J2's specs containing
		/// ppDiglotSecondaryProject=A, ppDiglotSecondaryProjectJob=J1 and ppDiglot=yes make J2
		/// primary and J1 secondary. The key comparison ignores case, and ppDiglot only has to
		/// start with "y".
		/// </summary>
		private static bool ConsiderPrimaryJobSpecs(KeyValuePair<string, string> jobPair1, KeyValuePair<string, string> jobPair2)
		{
			string primaryProjectAndJob = jobPair1.Key;
			string secondaryProjectAndJob = Regex.Match(jobPair2.Value, @"ppDiglotSecondaryProject=(.*)").Groups[1].Value.Trim() + @"\InDesign\" + Regex.Match(jobPair2.Value, @"ppDiglotSecondaryProjectJob=(.*)").Groups[1].Value.Trim();
			// "ppDiglot=" cannot match the ppDiglotSecondaryProject lines because those have no
			// "=" right after "ppDiglot"; (.*) stops before the newline and Trim drops any
			// carriage return.
			string isDiglot = Regex.Match(jobPair2.Value, @"ppDiglot=(.*)").Groups[1].Value.Trim();

			if (primaryProjectAndJob.Equals(secondaryProjectAndJob, StringComparison.CurrentCultureIgnoreCase) && isDiglot.StartsWith("y", StringComparison.OrdinalIgnoreCase))
			{
				primaryJobFolder = Path.Combine(ScrTextCollection.SettingsDirectory, jobPair2.Key);
				secondaryJobFolder = Path.Combine(ScrTextCollection.SettingsDirectory, jobPair1.Key);
				primaryJobSpecs = jobPair2.Value;
				secondaryJobSpecs = jobPair1.Value;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Shows the restore options dialog with defaults derived from the archive's contents and
		/// copies the ticked options into a new configuration. RestoreProject is always true on
		/// this path, so settings.xml files and all project entries are restored. In test mode the
		/// dialog is not shown and the defaults are used as they are.
		/// </summary>
		private static BackupConfiguration GetConfiguration(int fileCount, int zipNewFontEntriesCount, string zipFileName)
		{
			var result = new BackupConfiguration();
			using (DebugRestoreForm drf = new DebugRestoreForm())
			{
				drf.cbShowFileList.Checked = false;
				drf.cbShowFileList.Text = String.Format(Localizer.Str("Show list of files ({0} file(s) in total)"), fileCount);
				drf.cbOpenNewFonts.Checked = zipNewFontEntriesCount > 0;
				drf.cbOpenNewFonts.Text = String.Format(Localizer.Str("Open uninstalled fonts ({0} font(s) in total)"), zipNewFontEntriesCount);
				drf.cbOpenOldFonts.Checked = false;
				drf.cbOpenOldFonts.Text = String.Format(Localizer.Str("Open already installed fonts ({0} font(s) in total)"), oldFontZipEntries.Count);
				drf.cbRestoreJustInTimeBackups.Checked = false;
				drf.cbRestoreJustInTimeBackups.Text = String.Format(Localizer.Str("Restore just-in-time backups ({0} document(s) in total)"), justInTimeBackupCount);
				drf.cbShowJobSpecs.Checked = false;
				drf.cbRestorePAIni.Checked = false;
				drf.cbOpenID.Checked = false;
				drf.cbConvertToCS6.Checked = false;
				drf.cbRemoveDocuments.Checked = false;

				if (!UI.TestMode)
				{
					// Extra defaults are preset only when the PADeveloper checks are true.
					if (PADeveloper.IsBev || PADeveloper.IsRobert)
					{
						// Just-in-time backups are preselected only when the archive has some and
						// its file name contains "Exception_Backup".
						drf.cbRestoreJustInTimeBackups.Checked = justInTimeBackupCount > 0 && zipFileName.Contains("Exception_Backup");
						// If you check this, it will restore the debug file over the top of any user settings. Only a developer should do this.
						drf.cbRestorePAIni.Checked = true;
						drf.cbOpenID.Checked = true;
						drf.cbRemoveDocuments.Checked = true;
					}
				}

				// Conversion is offered only when an InDesign version is installed and its release
				// differs from the job's; otherwise the box is unticked and disabled.
				if (localIDVersion != null && localIDVersion.ReleaseName != primaryIDRelease)
				{
					drf.cbConvertToCS6.Checked = true;
					drf.cbConvertToCS6.Text = String.Format(Localizer.Str("Convert documents from {0} to {1}. (requires InDesign)"), primaryIDRelease, localIDVersion.ReleaseName);
				}
				else
				{
					drf.cbConvertToCS6.Checked = false;
					drf.cbConvertToCS6.Enabled = false;
					drf.cbConvertToCS6.Text = String.Format(Localizer.Str("Convert documents to {0}. (requires InDesign)"), primaryIDRelease);
				}
				// InSequienceTest does not support drf.ShowDialog();
				if (!UI.TestMode && DialogResult.Cancel == drf.ShowDialog())
				{
					throw new QuietPACancel("User cancelled restore.");
				}
				result.ConvertToCS6 = drf.cbConvertToCS6.Checked;
				result.ShowJobSpecs = drf.cbShowJobSpecs.Checked;
				result.ShowFileList = drf.cbShowFileList.Checked;
				result.OpenId = drf.cbOpenID.Checked;
				result.OpenNewFonts = drf.cbOpenNewFonts.Checked;
				result.OpenOldFonts = drf.cbOpenOldFonts.Checked;
				result.RestorePAIni = drf.cbRestorePAIni.Checked;
				result.RestoreJustInTimeBackups = drf.cbRestoreJustInTimeBackups.Checked;
				result.RemoveDocuments = drf.cbRemoveDocuments.Checked;
				result.RestoreProject = true;
			}
			return result;
		}

		/// <summary>
		/// Reads the InDesign release and region of both jobs and chooses the installed version and
		/// the two font catalogs. The version search tries an exact release and region match, then
		/// CS6 in the same region for CS releases, then the highest installed version in that
		/// region; with none installed in that region, localIDVersion stays null. A job with no
		/// region, or no primary specs, falls back to the largest catalogs. Returns the secondary
		/// release, or null for a single job.
		/// </summary>
		private static string GetIDVersionAndFontCatalog(ref string resultError)
		{
			string secondaryIDVersion = null;
			secondaryIDRegion = null;
			if (secondaryJobFolder != null)
			{
				secondaryIDVersion = Regex.Match(secondaryJobSpecs, @"ppIDVersion=(.*)").Groups[1].Value.Trim();
				secondaryIDRegion = Regex.Match(secondaryJobSpecs, @"ppIDVersionRegion=(.*)").Groups[1].Value.Trim();
			}
			ourFontCatalog = new Dictionary<string, FontFamilyItem>();
			primaryIDRelease = null;
			primaryIDRegion = null;
			localIDVersion = null;
			if (primaryJobSpecs != null)
			{
				string fontKey;
				primaryIDRelease = Regex.Match(primaryJobSpecs, @"ppIDVersion=(.*)").Groups[1].Value.Trim();
				primaryIDRegion = Regex.Match(primaryJobSpecs, @"ppIDVersionRegion=(.*)").Groups[1].Value.Trim();
				// A Graphite composer is noted in the error text so it shows up in red in the
				// results.
				if (Regex.Match(primaryJobSpecs, @"ppNRComposer=(.*)").Groups[1].Value.Trim().Contains("Graphite"))
				{
					resultError += String.Format(Localizer.Str("This job uses {0}."), "GRIND") + Environment.NewLine + Environment.NewLine;
				}
				if (primaryIDRegion != "")
				{
					var versionsAvailable = IDUtilities.GetAllInstalledIDVersions();
					localIDVersion = versionsAvailable.FirstOrDefault(v => v.ReleaseName == primaryIDRelease && v.RegionName == primaryIDRegion);
					if (localIDVersion == null)
					{
						if (primaryIDRelease.StartsWith("CS", StringComparison.InvariantCulture))	// No CC installed? Retry with CS6
						{
							localIDVersion = versionsAvailable.FirstOrDefault(v => v.ReleaseName == "CS6" && v.RegionName == primaryIDRegion);
						}
						if (localIDVersion == null)	// No matching version installed? Take what we can get.
						{
							localIDVersion = versionsAvailable.Where(v => v.RegionName == primaryIDRegion).Max();
						}
					}

					fontKey = localIDVersion?.FontCatalogKey ?? "";
					// Picks the restored catalog region matching the local version's catalog key,
					// or the largest region when none matches or there is no local version.
					if (restoredFullFontCatalog.Any(x => x.Key == fontKey))
					{
						restoredFontCatalog = restoredFullFontCatalog.FirstOrDefault(x => x.Key == fontKey).Value;
					}
					else
					{
						restoredFontCatalog = FontCatalog.GetLargestFontCatalog(restoredFullFontCatalog);
					}
					if (!UI.TestMode)
					{
						bool areTheDifferent = false;
						bool versionIsCurrent = false;
						fontKey = localIDVersion?.FontCatalogKey ?? "";
						if (fontKey.Length > 0)
						{
							// GetFontCatalog is only asked when a key exists; otherwise
							// ourFontCatalog keeps the empty dictionary created above until the
							// next check replaces it.
							ourFontCatalog = FontCatalog.GetFontCatalog(fontKey, out areTheDifferent, out versionIsCurrent);
						}
						// When areTheDifferent is false, the local catalog comes from a forced
						// update when versionIsCurrent is true, else from the largest local
						// catalog.
						if (!areTheDifferent)
						{
							ourFontCatalog = versionIsCurrent ? FontUtilities.ForceFontCatalogUpdate(localIDVersion) : FontCatalog.GetLargestFontCatalog();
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
			return secondaryIDVersion;
		}

		/// <summary>
		/// Resets all static restore state, loads the archive with UTF-8 entry names and sorts each
		/// entry by path. Checked in order: folder entries are skipped; the old projects folder
		/// rejects the backup; entries under the default projects folder become settings or project
		/// entries; otherwise a "fonts" folder, a "numberscripts" folder, and everything else as
		/// miscellaneous. Project entries also add local .indb and .indd paths and the job specs
		/// texts. More "PA7" than "InDesign" entries trigger a confirmation.
		/// </summary>
		private static List<ZipMember> CategorizeFiles(string zipFileName, List<string> idBooks, List<string> idDocuments, Dictionary<string, string> jobSpecsList)
		{
			justInTimeBackupCount = 0;
			restoredFullFontCatalog = new List<FontCatalogRegionItem>();
			zipFile = new Unzip();
			List<ZipMember> ssfZipMembers = new List<ZipMember>();
			projectZipEntries = new List<ZipMember>();
			oldFontZipEntries = new List<ZipMember>();
			newFontZipEntries = new List<ZipMember>();
			numberScriptZipEntries = new List<ZipMember>();
			miscellaneousZipEntries = new List<ZipMember>();

			int idCount = 0;
			int pa7Count = 0;
			zipFile.Load(zipFileName, Encoding.UTF8);
			foreach (ZipMember zipEntry in zipFile.ListAll())	// sort out the ssf and the components for specifying precise job and font overwrites.
			{
				try
				{
					if (zipEntry.FileName.Contains("/InDesign/") || zipEntry.FileName.Contains("\\InDesign\\"))
						idCount++;
					if (zipEntry.FileName.Contains("/PA7/") || zipEntry.FileName.Contains("\\PA7\\"))
						pa7Count++;

					// A path ending in a separator has an empty file name, which marks a folder
					// entry with no data.
					if (Path.GetFileName(zipEntry.FileName).Length == 0)	// e.g. CategoryImages folder
					{
						// don't do anything
					}
					else if (zipEntry.FileName.Contains(OLD_PARATEXT_PROJECTS_FOLDER))
					{
						string unlocalized = $"This backup contains {zipEntry.FileName}. It is probably not a PA 6.x backup.";
						string localized = String.Format(Localizer.Str(unlocalized), zipEntry.FileName);
						throw new InvalidPADataException(unlocalized, localized);
					}
					else if (zipEntry.FileName.Contains(DEFAULT_PARATEXT_PROJECTS_FOLDER))
					{
						if (zipEntry.FileName.EndsWith("/settings.xml", StringComparison.CurrentCultureIgnoreCase) || zipEntry.FileName.EndsWith("\\settings.xml", StringComparison.CurrentCultureIgnoreCase))
						{
							ssfZipMembers.Add(zipEntry);
						}
						else
						{
							projectZipEntries.Add(zipEntry);
							if (IsJustInTimeBackup(zipEntry.FileName))
							{
								justInTimeBackupCount++;
							}
							else if (zipEntry.FileName.EndsWith(".indb", StringComparison.CurrentCultureIgnoreCase))
							{
								// Books and documents are stored as their local restored paths,
								// which later steps compare with job folders.
								idBooks.Add(CalculateNewParatextFilename(zipEntry.FileName));
							}
							else if (zipEntry.FileName.EndsWith(".indd", StringComparison.CurrentCultureIgnoreCase))
							{
								idDocuments.Add(CalculateNewParatextFilename(zipEntry.FileName));
							}
							else if (zipEntry.FileName.EndsWith("jobspecs5.ini", StringComparison.CurrentCultureIgnoreCase) && ContainsFolder(zipEntry, "InDesign"))
							{
								zipFile.Extract(zipEntry);
								string jobSpecs = Encoding.UTF8.GetString(zipEntry.Data);
								// Remove MyParatext8Projects (the project and job names are now relative to the base directory.
								string projectAndJob = Path.GetDirectoryName(zipEntry.FileName).Substring(DEFAULT_PARATEXT_PROJECTS_FOLDER.Length + 1);
								jobSpecsList.Add(projectAndJob, jobSpecs);
							}
						}
					}
					else if (ContainsFolder(zipEntry, "fonts"))
					{
						newFontZipEntries.Add(zipEntry);
					}
					else if (ContainsFolder(zipEntry, "numberscripts"))
					{
						numberScriptZipEntries.Add(zipEntry);
					}
					else
					{
						miscellaneousZipEntries.Add(zipEntry);
						if (zipEntry.FileName.EndsWith("fontcatalog.xml", StringComparison.CurrentCultureIgnoreCase))
						{
							zipFile.Extract(zipEntry);
							byte[] fileBytes = zipEntry.Data;
							try
							{
								// Any failure while deserializing leaves an empty catalog, so
								// GetLargestFontCatalog works on nothing rather than the restore
								// stopping.
								restoredFullFontCatalog = (List<FontCatalogRegionItem>)new DataContractSerializer(typeof(List<FontCatalogRegionItem>)).ReadObject(XmlReader.Create(new MemoryStream(fileBytes)));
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
					// Do nothing: Not a problem. A regex threw an exception because there was no filename.
				}
			}
			// Only an explicit Yes continues; No and Cancel both stop the restore.
			if (pa7Count > idCount && UI.TestableMessageBox(@"This looks like a debug backup for Publishing Assistant 7. Do you really want to restore it in Publishing Assistant 6?", Localizer.Str("This looks like a debug backup for Publishing Assistant 7. Do you really want to restore it in Publishing Assistant 6?"), Localizer.Str("Restore Problem"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) != DialogResult.Yes)
			{
				throw new QuietPACancel("The user decided not to restore this job.");
			}
			return ssfZipMembers;
		}

		/// <summary>
		/// Opens one job's books in InDesign and returns text naming any corrupted documents. A
		/// release name not starting with "CS", "CC " or "ID " stops with a message instead. When
		/// converting to a different local release, the job specs and Import .ini files are
		/// rewritten to the local release, and each of this job's documents is opened, stamped with
		/// the local release in its metadata, and saved. localIDVersion is non-null here because
		/// Restore turns OpenId off otherwise.
		/// </summary>
		private static string OpenIDAndBook(List<string> idBooks, List<string> idDocuments, string jobFolder, IDApplicationVersion originalIDVersion, BackupConfiguration configuration)
		{
			string resultError = "";
			string jobPath = Path.Combine(jobFolder, "JobSpecs5.ini");
			string jobSpecFileText = File.ReadAllText(jobPath);
			if (!originalIDVersion.ReleaseName.StartsWith("CS", StringComparison.InvariantCulture) && !originalIDVersion.ReleaseName.StartsWith("CC ", StringComparison.InvariantCulture) && !originalIDVersion.ReleaseName.StartsWith("ID ", StringComparison.InvariantCulture))
			{
				return String.Format(Localizer.Str("InDesign couldn't be opened because the InDesign version ({0}) doesn't make sense."), originalIDVersion.ReleaseName) + Environment.NewLine + Environment.NewLine;
			}
			if (configuration.OpenId)
			{
				if (configuration.ConvertToCS6 && originalIDVersion.ReleaseName != localIDVersion.ReleaseName)
				{
					// Replaces every "=<release>" occurrence in the specs text, so any other key
					// whose value is exactly that release name changes too.
					string newJobSpecFileText = jobSpecFileText.Replace("=" + originalIDVersion.ReleaseName, "=" + localIDVersion.ReleaseName);
					File.WriteAllText(jobPath, newJobSpecFileText);
					string[] iniFiles = Directory.GetFiles(Path.Combine(jobFolder, "Import"), "*.ini");
					foreach (string iniFile in iniFiles)
					{
						// Import .ini files are read and written as UTF-16, and their values
						// follow "= " with a space, unlike the job specs.
						string oldImportText = File.ReadAllText(iniFile, Encoding.Unicode);
						string newImportText = oldImportText.Replace("= " + originalIDVersion.ReleaseName, "= " + localIDVersion.ReleaseName);
						File.WriteAllText(iniFile, newImportText, Encoding.Unicode);
					}
					IDUtilities.CreateIdAppObject(localIDVersion);
					OpenIDBooks(idBooks, jobFolder, configuration);
					((_Application)PAGlobal.IDApp).ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
					foreach (string idDocument in idDocuments)
					{
						try
						{
							// The document list holds both jobs' documents, so only those inside
							// this job folder are converted here.
							if (idDocument.StartsWith(jobFolder, StringComparison.CurrentCultureIgnoreCase))
							{
								DocumentMetadata.Metadata((Document)PAGlobal.IDApp.Open(idDocument, true, idOpenOptions.idDefaultValue))[DocumentMetadata.MtData.mtIDVersion] = localIDVersion.ReleaseName;
								PAGlobal.IDApp.ActiveDocument.Close(idSaveOptions.idYes, idDocument);
							}
						}
						catch (COMException exception)
						{
							if (exception.ErrorCode != 3588)
								throw;
							resultError += String.Format(Localizer.Str("{0} is corrupted."), Path.GetFileName(idDocument)) + Environment.NewLine;
						}
					}
					((_Application)PAGlobal.IDApp).ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idInteractWithAll;
				}
				else
				{
					IDUtilities.CreateIdAppObject(originalIDVersion);
					OpenIDBooks(idBooks, jobFolder, configuration);
				}
			}
			return resultError;
		}

		/// <summary>
		/// Case-insensitive match of a whole folder segment with separators on both sides:
		/// "x/fonts/a.ttf" matches "fonts", but "x/myfonts/a.ttf" and a top-level "fonts/a.ttf" do
		/// not.
		/// </summary>
		private static bool ContainsFolder(ZipMember zipMember, string folderName)
		{
			return zipMember.FileName.Contains("/" + folderName + "/", StringComparison.CurrentCultureIgnoreCase) || zipMember.FileName.Contains("\\" + folderName + "\\", StringComparison.CurrentCultureIgnoreCase);
		}

		/// <summary>
		/// Writes each font flat into the writable data folder under its file name and opens the
		/// installable types through the shell. A failure on one font is logged and shown, and the
		/// loop goes on with the next.
		/// </summary>
		private static void OpenFontFiles(List<ZipMember> zipFontEntries)
		{
			foreach (ZipMember zipFontEntry in zipFontEntries)
			{
				string outputFilename = Path.Combine(PathUtilities.WritableDataPath, Path.GetFileName(zipFontEntry.FileName));
				try
				{
					ExtractAndWriteFile(outputFilename, zipFontEntry);
					string fontExtension = Path.GetExtension(outputFilename).ToLowerInvariant();
					if (new[] { ".ttf", ".otf", ".ttc", ".pfm" }.Contains(fontExtension))
						Process.Start(outputFilename);
				}
				catch (Exception exception)
				{
					ErrorUtils.LogException(exception);
					MessageBox.Show(String.Format(Localizer.Str("Trying to restore {0} encountered this error: {1}"), zipFontEntry.FileName, exception.Message), Localizer.Str("Restore Job"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		private static string GetFileList(List<ZipMember> zipMembers)
		{
			string jobFiles = "";
			foreach (ZipMember zipMember in zipMembers)
			{
				jobFiles += zipMember.FileName + Environment.NewLine;
			}
			return jobFiles;
		}

		/// <summary>
		/// Opens every book lying inside this job folder; the trailing backslash keeps "Job1" from
		/// matching books in "Job10". COM error 9 stops the remaining books for this job without an
		/// error, error 2 becomes an InvalidPADataException, and any other error propagates.
		/// </summary>
		private static void OpenIDBooks(List<string> idBookFiles, string jobFolder, BackupConfiguration configuration)
		{
			foreach (string idBookFile in idBookFiles)
			{
				if (idBookFile.StartsWith(jobFolder + "\\", StringComparison.CurrentCultureIgnoreCase))
				{
					try
					{
						Book idBook = (Book)PAGlobal.IDApp.Open(idBookFile, true, idOpenOptions.idDefaultValue);
						if (configuration.RemoveDocuments)	// After an exception, the whole book is backed up even though it could not be opened in IDUtilities.ShowIDWithoutBooks. We need to remove any deleted documents from the book so that it will open.
						{
							idBook.AutomaticPagination = false;
							// Book contents are 1-based and walked from the end so deleting an
							// entry does not shift the ones still to be checked.
							for (int i = idBook.BookContents.Count; i >= 1; i--)
							{
								if (!File.Exists(idBook.BookContents.IDItem(i).FullName))
								{
									idBook.BookContents.IDItem(i).Delete();
								}
							}
							idBook.Save();
						}
					}
					catch (COMException exception)
					{
						if (exception.ErrorCode == 9)
						{
							return;
						}
						if (exception.ErrorCode == 2)
						{
							throw new InvalidPADataException("InDesign aborted this operation. Maybe it was trying to restore a recovered document.", Localizer.Str("InDesign aborted this operation. Maybe it was trying to restore a recovered document."));
						}
						throw;
					}
				}
			}
		}

		/// <summary>
		/// Rewrites the ppJobFolder and changesPath lines of the job specs (JobSpecs5.ini, or
		/// JobSpecs.ini if that is missing) to the restored folder, writing through jobspecs.tmp
		/// and then replacing the original. It also resets the path elements in each POD folder's
		/// PODSpecs.xml: BasePath and submissionBasePath point to the POD folder and JobPath to the
		/// job folder.
		/// </summary>
		static void UpdateJobPointer(string jobFolder)
		{
			string jobSpecsFilename = File.Exists(Path.Combine(jobFolder, "JobSpecs5.ini")) ? "JobSpecs5.ini" : "JobSpecs.ini";
			string jobPathIni = Path.Combine(jobFolder, jobSpecsFilename);
			if (File.Exists(jobPathIni))
			{
				// The 99999 limit caps the number of pieces; a longer file would keep its
				// remaining lines joined in the last piece.
				string[] jobFileStrings = File.ReadAllText(jobPathIni).Split(new string[] { Environment.NewLine }, 99999, StringSplitOptions.None);
				File.Delete(Path.Combine(jobFolder, "jobspecs.tmp"));
				using (StreamWriter newFile = File.CreateText(Path.Combine(jobFolder, "jobspecs.tmp")))
				{
					foreach (string jobFileString in jobFileStrings)
					{
						// Keys are matched case-insensitively at the start of the line, and the
						// rewritten line always uses the canonical key spelling.
						if (jobFileString.StartsWith("ppjobfolder", StringComparison.InvariantCultureIgnoreCase))
						{
							newFile.Write("ppJobFolder=" + jobFolder + Environment.NewLine);
						}
						else if (jobFileString.StartsWith("changespath", StringComparison.InvariantCultureIgnoreCase))
						{
							newFile.Write("changesPath=" + jobFolder + Environment.NewLine);
						}
						else
						{
							newFile.Write(jobFileString + Environment.NewLine);
						}
					}
					newFile.Close();
				}
				File.Delete(Path.Combine(jobFolder, jobSpecsFilename));
				File.Copy(Path.Combine(jobFolder, "jobspecs.tmp"), Path.Combine(jobFolder, jobSpecsFilename));
				File.Delete(Path.Combine(jobFolder, "jobspecs.tmp"));
			}
			foreach (string folder in Directory.GetDirectories(jobFolder, "POD*"))
			{
				string oldPodSpecsXmlFile = Path.Combine(jobFolder, folder, "PODSpecs.xml");
				if (File.Exists(oldPodSpecsXmlFile))
				{
					string[] jobFileStrings = File.ReadAllLines(oldPodSpecsXmlFile);
					foreach (var podFolderPath in new[] { "BasePath", "submissionBasePath", "JobPath" })
					{
						string parentPath = jobFolder;
						if (podFolderPath != "JobPath")
						{
							parentPath = Path.Combine(parentPath, folder);
						}
						for (int line = 0; line < jobFileStrings.Length; line++)
						{
							// Whole lines are replaced, so any other content on a matching line is
							// lost and indentation is dropped.
							if (jobFileStrings[line].Trim().StartsWith($"<{podFolderPath}", StringComparison.Ordinal))
							{
								jobFileStrings[line] = $"<{podFolderPath}>{parentPath}</{podFolderPath}>";
							}
						}
					}
					File.WriteAllLines(oldPodSpecsXmlFile, jobFileStrings, Encoding.UTF8);
				}
			}
		}

		/// <summary>
		/// With RestoreProject, each settings.xml is extracted locally and given a new time-based
		/// GUID, recorded in a PAProjectSettings.xml beside it and in guidDictionary. Its FullName
		/// gets a single "Restored: " prefix, and an existing local project is reloaded without its
		/// .hg folder. Then project entries are extracted: all of them for a full restore,
		/// otherwise only those under the primary job folder. Every JobSpecs5.ini gets the new
		/// GUIDs, and just-in-time backups may be copied over their working files.
		/// </summary>
		private static void RestoreAllParatextAndPaFiles(List<ZipMember> ssfZipMembers, List<ZipMember> projectMembers, BackupConfiguration configuration)
		{
			if (configuration.RestoreProject)
			{
				foreach (ZipMember ssfZipMember in ssfZipMembers)
				{
					var writableDataFilename = CalculateNewParatextFilename(ssfZipMember.FileName);
					ParatextAwareExtractAndWriteFile(ssfZipMember, writableDataFilename);

					// Modify file here
					var ssf = File.ReadAllText(writableDataFilename);
					// Only a GUID of exactly 40 characters is found; otherwise oldGuid is empty.
					var oldGuid = Regex.Match(ssf, @"<Guid>(.{40})</Guid>").Groups[1].Value;
					var settingsFile = Regex.Replace(writableDataFilename, "Settings.xml$", "PAProjectSettings.xml");
					// A 14-digit timestamp padded with 26 zeros to the 40-character GUID length.
					string newGuid = DateTime.Now.ToString("yyyyMMddHHmmss").PadRight(40, '0');

					// Wait 1 second between restores on a given computer to help ensure no duplicate Guid.
					System.Threading.Thread.Sleep(1000);

					// Save the Original and New project Guids to a settings file in the same folder
					// so that we can exactly restore the project folder to the saved state.
					if (File.Exists(settingsFile))
					{
						var projectSettings = PAProjectSettings.Load(settingsFile);
						if (string.IsNullOrEmpty(projectSettings.NewProjectGuid))
						{
							// This is a new settings file, with no newGuid; so let's give it one.
							projectSettings.NewProjectGuid = newGuid;
							projectSettings.Save();
						}
						else if (projectSettings.NewProjectGuid != projectSettings.OriginalProjectGuid)
						{
							// This is the second PA7 or PA8 because there is already a new guid saved in the settings file.
							newGuid = projectSettings.NewProjectGuid;
						}
						else
						{
							// Looks like there has been a backup since the second PA7 or PA8 restore. Sequence: PA7->PA8->PA7; so we need a new uid.
							projectSettings.NewProjectGuid = newGuid;
							projectSettings.Save();
						}
					}
					else
					{
						// Create the settings file, and save to it.
						var projectSettings = new PAProjectSettings(settingsFile)
						{
							OriginalProjectGuid = oldGuid,
							NewProjectGuid = newGuid,
						};
						projectSettings.Save();
					}

					// Note: Following Guid Help. Guid help will reset this guid when this is reloaded into a computer with that guid ALREADY in use.
					// To avoid that, we actually write this first to settings.xml, and then load the new settings and invalidate that settings file.
					/////////////////////////////////////////////////////////////////////////
					ssf = ssf.Replace(oldGuid, newGuid);
					// Prefixes every FullName, and the next line collapses a doubled prefix so
					// restoring a restored project still shows a single "Restored: ".
					ssf = Regex.Replace(ssf, "<FullName>(.*)</FullName>", "<FullName>Restored: $1</FullName>");
					ssf = ssf.Replace("<FullName>Restored: Restored:", "<FullName>Restored:");
					File.WriteAllText(writableDataFilename, ssf, Encoding.UTF8);

					// Continue with the actual Project restore.
					guidDictionary[oldGuid] = newGuid;
					/////////////////////////////////////////////////////////////////////////
					ScrText project = ScrTextCollection.Find(Path.GetFileName(Path.GetDirectoryName(ssfZipMember.FileName)));
					if (project != null)
					{
						FileUtils.DeleteDirectory_ErrorMasked(Path.Combine(project.Directory, ".hg"));
						project.Reload(false, false);
					}
				}
			}

			// Now we've got a new GUID of the project, the subfolder is known: extract and write all paratext project data.
			// Also: restore PA specs if the folder (job) already exists.
			List<string> uncategorizedJustInTimeBackupFilenames = new List<string>();
			foreach (ZipMember zipMember in projectMembers)
			{
				string properFilename = CalculateNewParatextFilename(zipMember.FileName);
				// Without a full project restore, only entries inside the primary job folder are
				// written.
				if (configuration.RestoreProject || properFilename.StartsWith(primaryJobFolder, StringComparison.InvariantCultureIgnoreCase))
				{
					try
					{
						// Skips a file that was already overwritten by a just-in-time backup
						// earlier in the loop; if the regular entry comes first in the archive,
						// the backup copy overwrites it afterwards instead.
						if (!uncategorizedJustInTimeBackupFilenames.Contains(properFilename.ToLowerInvariant()))
						{
							ParatextAwareExtractAndWriteFile(zipMember, properFilename);
						}
						// Any job specs file needs Guids updated.
						if (properFilename.EndsWith("JobSpecs5.ini", StringComparison.Ordinal))
						{
							var jobSpecsIni = File.ReadAllText(properFilename);
							foreach (var guidPair in guidDictionary)
							{
								jobSpecsIni = jobSpecsIni.Replace(guidPair.Key, guidPair.Value);
							}
							File.WriteAllText(properFilename, jobSpecsIni, Encoding.UTF8);
						}
					}
					catch (ArgumentException)
					{
						// Do nothing: Not a problem. A regex threw an exception because there was no filename.
						continue;
					}
					if (configuration.RestoreJustInTimeBackups && IsJustInTimeBackup(properFilename))
					{
						// Drops the four-character ".bad" ending and the Debug folder, so
						// "<job>\Debug\Ch01.indd.bad" is written to "<job>\Ch01.indd".
						string justInTimeBackupFilename = properFilename.Substring(0, properFilename.Length - 4).Replace("\\Debug\\", "\\");
						// Extract Justintime Backups to main PA7 directory, e,g,: Settings\MyParatextProjects\ProjectName\JobName\Changes\Backup.bad
						// This will not work: ParatextData.InvalidFilenameException: 'Backup.bad' is not a valid file. File extension must be in this format .extension. [5 letter max]'
						// That's why we rename to .bad.
						ParatextAwareExtractAndWriteFile(zipMember, justInTimeBackupFilename);
						uncategorizedJustInTimeBackupFilenames.Add(justInTimeBackupFilename.ToLowerInvariant());
					}
				}
			}
		}

		/// <summary>
		/// True when the name ends in "bad" and contains "debug", ignoring case;
		/// "Job1/Debug/x.indd.bad" matches, but "Job1/x.bad" does not.
		/// </summary>
		private static bool IsJustInTimeBackup(string filename)
		{
			return filename.EndsWith("bad", StringComparison.OrdinalIgnoreCase) & filename.Contains("debug", StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Maps an archive entry name to a local path. Slashes become backslashes, and any ".."
		/// segment is rejected. Names under the default projects folder move under
		/// PAGlobal.SettingsFolder and must still resolve inside it, while any other rooted name is
		/// rejected and other relative names come back unchanged. For example, "My Paratext 8
		/// Projects/ABC/InDesign/Job1/Book.indb" becomes
		/// "&lt;SettingsFolder&gt;\ABC\InDesign\Job1\Book.indb".
		/// </summary>
		public static string CalculateNewParatextFilename(string ptwFilename)
		{
			string newPAFilename = ptwFilename.Replace("/", "\\");
			if (newPAFilename.Split('\\').Any(segment => segment.Trim() == ".."))
			{
				ThrowInvalidMemberName(ptwFilename);
			}
			if (newPAFilename.StartsWith($@"{DEFAULT_PARATEXT_PROJECTS_FOLDER}\", StringComparison.InvariantCultureIgnoreCase))
			{
				newPAFilename = Path.Combine(PAGlobal.SettingsFolder, newPAFilename.Substring(DEFAULT_PARATEXT_PROJECTS_FOLDER.Length + 1));
				// The trailing backslash on the base folder keeps a sibling such as "<settings>2"
				// from passing the prefix test.
				string baseFolder = Path.GetFullPath(string.IsNullOrEmpty(PAGlobal.SettingsFolder) ? "." : PAGlobal.SettingsFolder).TrimEnd('\\') + "\\";
				if (!Path.GetFullPath(newPAFilename).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase))
				{
					ThrowInvalidMemberName(ptwFilename);
				}
			}
			else if (Path.IsPathRooted(newPAFilename))
			{
				ThrowInvalidMemberName(ptwFilename);
			}
			return newPAFilename;
		}

		private static void ThrowInvalidMemberName(string memberName)
		{
			string unlocalized = $"The backup contains the invalid file name {memberName}.";
			string localized = String.Format(Localizer.Str("The backup contains the invalid file name {0}."), memberName);
			throw new InvalidPADataException(unlocalized, localized);
		}

		/// <summary>
		/// Creates the destination folder and writes one entry there; zero-length entries write
		/// nothing. Stylesheet (.sty) and versification (.vrs) files are first written to the
		/// writable data folder under their bare file name and then copied into place with
		/// FileUtils.CopyVersionedTextFile.
		/// </summary>
		private static void ParatextAwareExtractAndWriteFile(ZipMember zipEntry, string destinationPath)
		{
			var shouldVersion = false;
			var sourcePath = destinationPath;
			var ext = Path.GetExtension(destinationPath);
			if (ext.Equals(".sty", StringComparison.InvariantCultureIgnoreCase) || ext.Equals(".vrs", StringComparison.InvariantCultureIgnoreCase))
			{
				sourcePath = Path.Combine(PathUtilities.WritableDataPath, FileUtils.GetFileName(destinationPath));
				File.Delete(sourcePath);
				shouldVersion = true;
			}

			var destinationDir = Path.GetDirectoryName(destinationPath);
			if (!Directory.Exists(destinationDir))
			{
				FileUtils.CreateFolder(destinationDir);
			}

			zipFile.Extract(zipEntry);

			// .lock files are 0 bytes, so skip if zero length.
			if (zipEntry.Data.Length > 0)
			{
				ExtractAndWriteFile(sourcePath, zipEntry);
				if (shouldVersion)
				{
					FileUtils.CopyVersionedTextFile(sourcePath, destinationPath, false);
				}
			}
		}

		/// <summary>
		/// Extract loads the entry's bytes into zipEntry.Data, which WriteMember then writes to
		/// fileSpec.
		/// </summary>
		private static void ExtractAndWriteFile(string fileSpec, ZipMember zipEntry)
		{
			zipFile.Extract(zipEntry);
			Unzip.WriteMember(zipEntry, fileSpec);
		}

		/// <summary>
		/// Repairs every project whose default stylesheet is "tmp.sty" by restoring the name saved
		/// in PaOriginalStylesheetName when that file exists in the settings folder. If it does not
		/// exist, or the setting is empty, a message is shown: OK ends the whole process with exit
		/// code 0, and Cancel moves on to the next project.
		/// </summary>
		private static void FixTmpStyleProblem()
		{
			foreach (ScrText scrText in ScrTextCollection.ScrTexts(default(IncludeProjects)))
			{
				if (scrText.Settings.DefaultStylesheetFileName == "tmp.sty")
				{
					string stylesheet = scrText.Settings.GetSetting("PaOriginalStylesheetName", "");
					if (File.Exists(Path.Combine(PAGlobal.SettingsFolder, stylesheet)))
					{
						scrText.Settings.DefaultStylesheetFileName = stylesheet;
						scrText.Settings.SetSetting("PaOriginalStylesheetName", "");
						scrText.Save();
					}
					else if (MessageBox.Show(String.Format(Localizer.Str("The Paratext project {0} is using the invalid stylesheet 'tmp.sty'!   Please use the Paratext menu 'Project\\Project Properties and Settings' to change the stylesheet property to something valid.   Click Cancel to ignore this error."), scrText.Name), Localizer.Str("Invalid Stylesheet"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error) == DialogResult.OK)
					{
						Environment.Exit(0);
					}
				}
			}
		}

		/// <summary>
		/// Options for one restore run, built either with fixed values by ClickRestoreJobBackup or
		/// from the dialog by GetConfiguration. ConvertToCS6 converts the job to the installed
		/// localIDVersion release, whatever that release is. RestoreProject decides whether project
		/// settings and all project entries are restored, or only the primary job's files.
		/// </summary>
		public class BackupConfiguration
		{
			public bool ShowFileList;
			public bool OpenNewFonts;
			public bool OpenOldFonts;
			public bool RestoreJustInTimeBackups;
			public bool ShowJobSpecs;
			public bool RestorePAIni;
			public bool OpenId;
			public bool ConvertToCS6;
			public bool RemoveDocuments;
			public bool RestoreProject;
		}
	}
}
