using InDesign;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities.Migration;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PublishingAssistant.Extensions;
using Directory = System.IO.Directory;
using File = System.IO.File;
using Path = System.IO.Path;
using Point = System.Drawing.Point;

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		public static JobCreatedTypes CurrentVersion => JobCreatedTypes.PA7;

		public static void CopyJobWithinProject(ScrText project, string oldJobName, string newJobName, IDApplicationVersion targetIDVersion)
		{
			CopyJobBetweenProjects(project, oldJobName, project, newJobName, targetIDVersion);
		}

		private static void CopyJobBetweenProjects(ScrText oldProject, string oldJobName, ScrText newProject, string newJobName, IDApplicationVersion targetIDVersion)
		{

			var sourceJob = new MigrationJob(PathUtilities.GetJobDirectory(oldProject, oldJobName));
			CopyJobBetweenProjects(sourceJob, newProject, newJobName, targetIDVersion, true);
		}

		public static void CopyJobBetweenProjects(Job job, ScrText newProject, string newJobName, IDApplicationVersion targetIDVersion)
		{
			CopyJobBetweenProjects(new MigrationJob(job), newProject, newJobName, targetIDVersion, true);
		}

		public static void MigrateJobFromPT7ToPT8(Paratext7ProjectInfo pt7XProject, string pa5XJobName, ScrText pt8XProject)
		{
			// check that the projects match, then carry on.
			if (pt7XProject.Guid != pt8XProject.Guid)
			{
				string message = Localizer.Str("The PT7 and PT8 projects have different GUIDs. They are probably different projects.") + "\r\n" + Localizer.Str("Are you sure you want to copy the job between them?");
				if (UI.TestableMessageBox("The PT7 and PT8 projects have different GUIDs. They are probably different projects. Are you sure you want to copy the job between them?",
					 message, Localizer.Str("Confirm Migration"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
					throw new QuietPACancel("The user declined continuing since the GUIDs are different.");
			}

			var sourceJob = new MigrationJob(PathUtilities.GetPT7XJobPath(pt7XProject, pa5XJobName));
			CopyJobBetweenProjects(sourceJob, pt8XProject, pa5XJobName, null, true);
		}
		
		public static void CopyJobBetweenProjects(MigrationJob sourceJob, ScrText newProject, string newJobName, IDApplicationVersion targetVersion, bool copyDocuments)
		{
			JobCreatedTypes jobCreatedVersion = sourceJob.JobCreatedVersion;
			string oldJobPath = sourceJob.JobDirectory;
			string newJobPath = PathUtilities.GetJobDirectory(newProject, newJobName);

			string oldJobName = Path.GetFileName(oldJobPath);
			string oldProjectPath = Path.GetFileName(sourceJob.ProjectDirectory);

			//Save the last project/job name to assist with troubelshooting metrics.
			var projectName = Directory.GetParent(oldJobPath).Parent?.FullName;

			ActiveCacheUtilities.RecordActiveNames(projectName, newJobName);

			PAGlobal.CurrentProjectGuid = newProject.Guid;

			CopyJobBetweenProjectsInputChecking(oldJobPath, newJobName, oldProjectPath, newJobPath);

			using (var progressForm = ProgressForm.Reinitialize())
			{
				progressForm.Show();

				// The maximum is 1005 when documents are copied, leaving room for the document
				// migration steps after value 4; without documents the whole run is 5 steps, and
				// the final value set below matches the maximum.
				progressForm.ProgressSetMax((copyDocuments ? 1005 : 5), "Updating Files...", Localizer.Str("Updating Files..."));

				progressForm.ProgressSetValue(0);

				CopyFolderWithoutSendReceiveData(newProject, newJobName, oldJobPath, newJobPath);

				if (!copyDocuments)
				{
					string objectStylesPath = PathUtilities.GetObjectStylesPath(newJobPath).Replace(".idml", ".indd");
					// Uses a temporary name outside the *.indd pattern so the object-styles
					// document survives the deletion of every .indd below and can be restored
					// afterwards.
					string tempObjectStylesPath = objectStylesPath.Replace(".indd", "ziz" + "nzd" + "zd");
					if (File.Exists(objectStylesPath))
						FileUtils.CopyFile(objectStylesPath, tempObjectStylesPath, true);
					// Without documents, only the object-styles document is kept; all other layout
					// documents and every import file are removed from the copy.
					FileUtils.DeleteFiles(newJobPath, "*.indd");
					FileUtils.DeleteFiles(PathUtilities.GetImportDirectory(newJobPath), "*.*");
					if (File.Exists(tempObjectStylesPath))
					{
						FileUtils.CopyFile(tempObjectStylesPath, objectStylesPath, true);
						FileUtils.DeleteFile(tempObjectStylesPath);
					}
				}

				if (jobCreatedVersion == JobCreatedTypes.PA2)
				{
					// some things were in different places in the PA2 data versions. Everything else will already be updated above.
					File.Copy(sourceJob.BookPath, PathUtilities.GetBookFilePath(newProject, newJobName));
					// A PA2 job cannot be migrated without at least one import INI, because the
					// first one found becomes the new job specs file.
					if (Directory.GetFiles(sourceJob.ImportDirectory, "*.ini").Count() == 0)
						throw new InvalidPADataException(
							"This PA2 job doesn't have any import INI files, and can't be migrated.",
							Localizer.Str("This PA2 job doesn't have any import INI files, and can't be migrated."));

					File.Copy(sourceJob.JobSpecsPath, PathUtilities.GetAdjustmentPropertiesPath(newProject, newJobName));

					// Despite its name, this variable holds file contents, not a path: the first
					// import INI is rewritten into the job specs format, renaming its section and
					// turning "\s" into spaces.
					string jobSpecsPath = File.ReadAllText(Directory.GetFiles(sourceJob.ImportDirectory, "*.ini").First());
					jobSpecsPath = jobSpecsPath.Replace("[Settings]", "[TypesettingSpecs]");
					jobSpecsPath = StringUtils.ReplaceUnicodeEscapeCharacters(jobSpecsPath);
					jobSpecsPath = jobSpecsPath.Replace("\\s", " ");
					File.WriteAllText(PathUtilities.GetJobSpecsPath(newJobPath), jobSpecsPath);

					FileUtils.CopyFolder(sourceJob.ImportDirectory, PathUtilities.GetImportDirectory(newProject, newJobName));
					AddValuesFromXmlToIni(sourceJob.ParatextSettingsPath, PathUtilities.GetJobSpecsPath(newProject, newJobName));
				}

				// The book file was copied under the source job's name, so it has to be renamed
				// before it is opened from GetBookFilePath below.
				if (oldJobName != newJobName)
				{
					string oldBook = Path.Combine(newJobPath, oldJobName + ".indb");
					string newBook = Path.Combine(newJobPath, newJobName + ".indb");

					File.Move(oldBook, newBook);
				}
				progressForm.ProgressSetValue(1);

				// mark all the (moved) documents.
				Dictionary<string, string> documentGuids = new Dictionary<string, string>();
				MigratePAFiles(sourceJob, newProject, newJobName, documentGuids);

				// MigratePAFiles may leave no import folder, so one is created here for later
				// steps that expect it to exist.
				var oldImportDirectory = PathUtilities.GetImportDirectory(newProject, newJobName);
				if (!Directory.Exists(oldImportDirectory))
					Directory.CreateDirectory(oldImportDirectory);

				progressForm.ProgressSetValue(2);

				var newJobSpecsIni = new IniFile(PathUtilities.GetJobSpecsPath(newProject, newJobName));
				newJobSpecsIni.Load();

				// get id version, and use the closest installed version.				
				var specifiedIDVersion =
					new IDApplicationVersion(newJobSpecsIni.Read(PAGlobal.RGTypesettingSpecs, "ppIDVersion"),
						newJobSpecsIni.Read(PAGlobal.RGTypesettingSpecs, "ppIDVersionRegion") ?? "Roman");
				IDApplicationVersion actualIDVersionToUse = specifiedIDVersion;
				var installedVersions = IDUtilities.GetAllInstalledIDVersions();
				// If the job's own InDesign version is not installed, move up to the requested
				// target when it is newer; otherwise use the newest installed version only if it
				// beats both. If neither applies, the half-built job folder is deleted before
				// throwing.
				if (!installedVersions.Contains(specifiedIDVersion))
				{
					// targetVersion can be null when migrating from PT7, so this comparison and
					// the ones below rely on how IDApplicationVersion orders a null operand.
					if (specifiedIDVersion < targetVersion)
						actualIDVersionToUse = targetVersion;
					else
					{
						var newestVersion = installedVersions.Max();
						if ((newestVersion > specifiedIDVersion) && (newestVersion > targetVersion))
							actualIDVersionToUse = newestVersion;
						else
						{
							var message =
								$"The job you want to migrate requires a version of InDesign at least as recent as \"{specifiedIDVersion.ReleaseName}\", and you do not have one installed.";
							var messageL =
								string.Format(
									Localizer.Str("The job you want to migrate requires a version of InDesign at least as recent as \"{0}\", and you do not have one installed."),
									specifiedIDVersion.ReleaseName);
							Directory.Delete(newJobPath, true);
							throw new InvalidPADataException(message, messageL);
						}
					}
				}
				else if ((specifiedIDVersion < targetVersion) && installedVersions.Contains(targetVersion))
				{
					actualIDVersionToUse = targetVersion;
				}

				string mainBookPath = PathUtilities.GetBookFilePath(newProject, newJobName);
				IDUtilities.FindOrCreateIdAppObject(actualIDVersionToUse);

				Book pageItDoc = IDUtilities.RobustOpenIDBook(mainBookPath);
				PABook paPageItDoc = new PABook(pageItDoc);

				progressForm.ProgressSetValue(3);

				// Automatic pagination is switched off while documents are removed and re-added,
				// then restored before saving so the book keeps its previous setting.
				bool oldAutomaticPagination = paPageItDoc.AutomaticPagination;
				paPageItDoc.AutomaticPagination = false;

				List<string> bookPaths = new List<string>();

				// Empties the book one entry at a time, always taking the first, and records each
				// document that exists in the copied folder so it can be added back after
				// MigrateIDFiles has updated it.
				while (pageItDoc.BookContents.Count > 0)
				{
					string bookPath = Path.GetFileName(pageItDoc.BookContents.IDFirst().FullName) ?? throw new ArgumentException();

					// if this is a known renamed book, change the filename
					foreach (var item in specialBookRenamingDictionary)
					{
						if (bookPath.StartsWith(item.Key, StringComparison.OrdinalIgnoreCase))
							bookPath = item.Value + bookPath.Substring(item.Key.Length);
					}

					var newBookPath = Path.Combine(newJobPath, bookPath);
					// remember the existing documents so they can be added back into the book
					// after migration (they may not exist in one or more projects).
					if (File.Exists(newBookPath))
						bookPaths.Add(newBookPath);
					pageItDoc.BookContents.IDFirst().Delete();
				}

				progressForm.ProgressSetValue(4);

				MigrateIDFiles(sourceJob, newJobName, newProject, bookPaths, actualIDVersionToUse, progressForm, documentGuids);

				// Add actual file references back in
				List<string> missingDocumentsList = new List<string>();
				// A document recorded earlier may have been removed during migration; such
				// documents are reported by file name instead of being added back.
				foreach (var oldBookPath in bookPaths)
				{
					if (File.Exists(oldBookPath))
					{
						pageItDoc.BookContents.Add(oldBookPath);
					}
					else
					{
						missingDocumentsList.Add(Path.GetFileName(oldBookPath));
					}
				}

				if (missingDocumentsList.Count > 0)
				{
					var message =
						$"The following documents were missing and were not copied: {String.Join(", ", missingDocumentsList)}.";
					var messageL =
						string.Format(
							Localizer.Str("The following documents were missing and were not copied: {0}."),
							String.Join(", ", missingDocumentsList));
					// Cancel closes InDesign without saving and deletes the new job folder, so a
					// partly migrated job is not left behind.
					if (UI.TestableMessageBox(message,
						 messageL, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error) ==
						DialogResult.Cancel)
					{
						IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idNo);
						FileUtils.DeleteDirectory_ErrorMasked(newJobPath);
						throw new QuietPACancel("The user decided to abort the copy since files were missing.");
					}
				}

				progressForm.ProgressSetValue((copyDocuments ? 1005 : 5));

				paPageItDoc.AutomaticPagination = oldAutomaticPagination;

				pageItDoc.Save(Type.Missing, Type.Missing, false);

				// old versions out there might have a JobSpecs.ini file instead of a JobSpecs5.ini file...
				if ((int)sourceJob.JobCreatedVersion < (int) JobCreatedTypes.PA7)
					MigrateSecondaryIniFiles(newProject, newJobName);

				RenameLibraries(oldJobName, newJobName, newJobPath);

				// ID result is also downgraded in the methods above, to ensure that everything
				// is the right version
				if (targetVersion != null)
				{
					ChangeIDVersionOfBook(PathUtilities.GetBookFilePath(newProject, newJobName), actualIDVersionToUse,
						targetVersion);
					// Reloads the job from its new location so the INI rewrite uses the copied
					// files and not the source job.
					UpdateIDVersionInIniFiles(new MigrationJob(PathUtilities.GetJobDirectory(newProject, newJobName)),
						specifiedIDVersion,
						targetVersion);
				}

			}
		}

		private static void CopyFolderWithoutSendReceiveData(ScrText newProject, string newJobName, string oldJobDirectory, string newJobDirectory)
		{
			// Clears read-only attributes throughout the tree first, because Directory.Delete
			// fails on read-only files.
			void DeleteDirectoryAndReadOnlyFiles(string directory)
			{
				if (Directory.Exists(directory))
				{
					// CA-3934: Take away read-only flags in the directory and all sub-directories
					DirectoryInfo dirInfo = new DirectoryInfo(directory);
					foreach (var fileSystemInfo in dirInfo.EnumerateFileSystemInfos("*", SearchOption.AllDirectories))
						fileSystemInfo.Attributes = FileAttributes.Normal;
					Directory.Delete(directory, true);
				}
			}

			// copy whole folder from source job to destination job, except some special folders
			FileUtils.CopyFolder(oldJobDirectory, newJobDirectory);
			// CA-3934: Get rid of read-only flags
			foreach (var fileInfo in new DirectoryInfo(newJobDirectory).EnumerateFiles())
				fileInfo.IsReadOnly = false;

			// Get rid of guid - will get replaced the next time the job is saved, but it will be unique then.
			JobSettings result = JobSettings.Load(PathUtilities.GetJobSettingsPath(newProject, newJobName), false);
			// A fresh GUID keeps the copy from sharing an identity with the source job.
			result.NewGuid();
			result.Save();

			// clear any files that might not be of relevance to the new job
			File.Delete(PathUtilities.GetSharedConfigPath(newProject, newJobName));
			File.Delete(PathUtilities.GetJobPermissionsPath(newProject, newJobName));
			File.Delete(PathUtilities.GetSharedBookOrderPath(newProject, newJobName));
			DeleteDirectoryAndReadOnlyFiles(PathUtilities.GetSendReceiveDirectory(newProject, newJobName));
			// CA-3289: clear the backups directory since we're cloning the job anyway
			DeleteDirectoryAndReadOnlyFiles(PathUtilities.GetJobBackupDirectory(newProject, newJobName));
		}

		private static void RenameLibraries(string oldJobName, string newJobName, string newJobPath)
		{
			if (oldJobName != newJobName)
			{
				var libraryPath = Path.Combine(newJobPath, "Libraries");

				if (Directory.Exists(libraryPath))
				{
					var existingLibraries = Directory.GetFiles(libraryPath);

					// GetFiles already returns full paths, so Path.Combine with newJobPath returns
					// the library path unchanged.
					foreach (var library in existingLibraries)
						if (library.Contains("(" + oldJobName + ")"))
							File.Move(Path.Combine(newJobPath, library),
								Path.Combine(newJobPath, library.Replace("(" + oldJobName + ")", "(" + newJobName + ")")));
				}
			}
		}

		/// <summary>
		/// copy values from primary file into the secondary files, if they aren't set in the secondary file already
		/// </summary>
		private static void MigrateSecondaryIniFiles(ScrText newProject, string newJobName)
		{
			var importValues = new List<MtData>()
			{
				MtData.mtChapterNumberScriptName,
				MtData.mtPageNumberScriptName,
				MtData.mtVerseNumberScriptName,
				MtData.mtDefaultHeader,
				MtData.mtBookNameInfos,
				MtData.mtShowFigReference
			};

			var secondaryIniDirectory = PathUtilities.GetImportDiglotDirectory(newProject, newJobName);
			if (!Directory.Exists(secondaryIniDirectory))
				return;

			var primaryDirectory = PathUtilities.GetImportDirectory(newProject, newJobName);

			foreach (var file in Directory.GetFiles(secondaryIniDirectory, "*.ini", SearchOption.TopDirectoryOnly))
			{
				// Pairs each secondary INI with the primary INI whose name equals its last 9
				// characters, e.g. a secondary "XYZ_GEN.ini" maps to "_GEN.ini"-length tail
				// "GEN.ini" padded to 9 characters; if no such primary exists, the file is only
				// traced.
				var primaryIniFileName = StringUtilities.Right(file, 9);
				var primaryIniPath = Path.Combine(primaryDirectory, primaryIniFileName);
				if (!File.Exists(primaryIniPath))
					Trace.TraceInformation("### No primary ini could be found at " + primaryIniPath + " for the secondary ini " + file + ".");
				else
				{
					var primaryIni = new IniFile(primaryIniPath);
					primaryIni.Load();

					var secondaryIni = new IniFile(file);
					secondaryIni.Load();

					foreach (var importItem in importValues)
					{
						var paramName = PAUtilities.ParameterName(importItem);
						// Only empty secondary values are filled in, so settings made explicitly
						// in the secondary file are kept.
						if (secondaryIni.Read(PAGlobal.RGSettings, paramName, "") == "")
							secondaryIni.Write(PAGlobal.RGSettings, paramName, primaryIni.Read(PAGlobal.RGSettings, paramName, ""));
					}
					secondaryIni.Save();
				}
			}

		}

		public static void UpdateIDVersionInIniFiles(MigrationJob job, IDApplicationVersion sourceIdVersion, IDApplicationVersion targetIdVersion, Encoding importEncoding = null)
		{
			if (importEncoding == null)
				importEncoding = Encoding.UTF8;

			// since the IDAppVersion may be a lot more extended these days, it may be in the actual InDesign
			// version we want to update from, so we funnel up in two stages
			string jobSpecsPath = job.JobSpecsPath;
			// Two-step replacement: the release name is first mapped to its back-migrated form and
			// then to the target, so values already stored in either form end up as the target.
			string idAppJobSpecsText = File.ReadAllText(jobSpecsPath, Encoding.UTF8);
			idAppJobSpecsText = idAppJobSpecsText.Replace("=" + sourceIdVersion.ReleaseName, "=" + BackMigrateIDVersion(sourceIdVersion.ReleaseName));
			idAppJobSpecsText = idAppJobSpecsText.Replace("=" + BackMigrateIDVersion(sourceIdVersion.ReleaseName), "=" + targetIdVersion.ReleaseName);
			File.WriteAllText(jobSpecsPath, idAppJobSpecsText, Encoding.UTF8);

			// Skip this step if the job has been migrated but not yet opened to have its data updated to the newest format.
			string jobDirectory = job.ImportDirectory;
			// Jobs that have been migrated but not yet opened have no import folder, so only the
			// job specs file is updated.
			if (Directory.Exists(jobDirectory))
			{
				foreach (string importEntry in Directory.GetFiles(jobDirectory, "*.ini"))
				{
					var contents = File.ReadAllText(importEntry, importEncoding);
					// UTF-16 import files are written with spaces around "=", so the search key
					// has to match that layout.
					string importEncodingSpaces = importEncoding.Equals(Encoding.Unicode) ? " = " : "=";
					contents = contents.Replace(importEncodingSpaces + sourceIdVersion.ReleaseName, importEncodingSpaces + BackMigrateIDVersion(sourceIdVersion.ReleaseName));
					contents = contents.Replace(importEncodingSpaces + BackMigrateIDVersion(sourceIdVersion.ReleaseName), importEncodingSpaces + targetIdVersion.ReleaseName);
					File.WriteAllText(importEntry, contents, importEncoding);
				}
			}
		}

		private static void MigratePAFiles(MigrationJob sourceJob, ScrText newProject, string newJobName, Dictionary<string, string> documentGuids)
		{
			string newJobDirectory = PathUtilities.GetJobDirectory(newProject, newJobName);

			// PA5 and PA6 jobs kept their settings in JobSpecs5.ini; the current file is deleted
			// so the move cannot fail because the target already exists.
			if ((sourceJob.JobCreatedVersion == JobCreatedTypes.PA6) || (sourceJob.JobCreatedVersion == JobCreatedTypes.PA5))
			{
				// we'll rename JobSpecs5.ini to JobSpecs.ini, and remove the old one, if we migrate from a PA5/6/7 job.
				var pa7JobSpecs = PathUtilities.GetJobSpecsPath(newProject, newJobName);
				File.Delete(pa7JobSpecs);
				File.Move(Path.Combine(newJobDirectory, "JobSpecs5.ini"), pa7JobSpecs);
			}

			// if the template being loaded is outdated from what was copied from the origin job (e.g. the flattenall flag,
			// which is default on)
			if (sourceJob.JobCreatedVersion < CurrentVersion)
			{
				var newJobSpecsIni = new IniFile(PathUtilities.GetJobSpecsPath(newProject, newJobName));
				newJobSpecsIni.Load();

				CopyTemplate(sourceJob, out var templateFilename, out var templateWasLocal, out var templateUsed);
				if (templateUsed)
					newJobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, "ppUseSavedStylesheet", templateFilename);
				else if (templateWasLocal)
					newJobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, "ppUseSavedStylesheet", "None");
				
				newJobSpecsIni.Save();
			}

			MigrateJobSpecs(sourceJob, newProject, newJobName);

			// remove outdated rule from finalChanges so it doesn't mess up the document (CA-2931)
			MigrateFinalChanges(newJobDirectory);

			// Rename _current text files to current_FILENAME (CA-2949) so the stylesheet works correctly
			// and it's easy to distinguish max files from PA 5 (and remove _current TXT style).
			MigrateCurrentText(newJobDirectory);

			AdjustPrimaryImportFolderContents(sourceJob, newProject, newJobName, newJobDirectory, documentGuids);

			if (sourceJob.IsDiglot)
				AdjustSecondaryImportFolderContents(sourceJob, newProject, newJobName, newJobDirectory);

			// secondary ini files were scrapped in favor of database properties (CA-3032)
			if ((int)sourceJob.JobCreatedVersion < (int)JobCreatedTypes.PA7)
			{
				SBMigrationUtilities.MigrateOldSBTextFile(newProject, newJobName);

				// non-sequential problems were solved in PA8, but moving between cncgnrl/xcncgnrl in met files otherwise
				// caused major data desyncs, so we'll fix this on upgrade too (CA-4018/CA-3974)
				FixCncTdxNdxFileNames(newJobDirectory);
			}
		}

		private static void MigrateCurrentText(string newJobDirectory)
		{
			foreach (string curFile in Directory.GetFiles(newJobDirectory))
			{
				if (curFile.EndsWith("_current.txt", StringComparison.InvariantCultureIgnoreCase))
				{
					// Cut at the system's folder separator. For example, "C:\Job\Gen_current.txt"
					// becomes "C:\Job\current_Gen.txt".
					var lastSlashPos = curFile.LastIndexOf(Path.DirectorySeparatorChar);
					var newCurFile = curFile.Substring(0, lastSlashPos + 1) + "current_" +
									 curFile.Substring(lastSlashPos + 1, curFile.Length - lastSlashPos - "_current.txt".Length - 1) + ".txt";
					File.Move(curFile, newCurFile);
				}
			}
		}

		private static void MigrateFinalChanges(string newJobDirectory)
		{
			string changesLocation = Path.Combine(newJobDirectory, "finalChanges.txt");
			if (File.Exists(changesLocation))
			{
				// Repeat all lines to a temp value, commenting some out as we go
				bool modified = false;
				var lines = File.ReadAllLines(changesLocation, Encoding.UTF8);
				for (int i = 0; i < lines.Length; i++)
				{
					var cur = lines[i];
					// Matching is ordinal on the trimmed line, and the line is commented out with
					// "#" instead of being deleted, so it stays in the file.
					if (cur.TrimStart().StartsWith(@"in ""<ParaStyle:toc1>.*?\r\n""", StringComparison.Ordinal))
					{
						lines[i] = "#" + cur;
						modified = true;
					}
				}

				// If anything was modified, write back the file
				if (modified)
					File.WriteAllLines(changesLocation, lines);
			}
		}

		private static void MigrateJobSpecs(MigrationJob sourceJob, ScrText newProject, string newJobName)
		{
			var jobPath = PathUtilities.GetJobDirectory(newProject, newJobName);
			var jobSpecsPath = PathUtilities.GetJobSpecsPath(newProject, newJobName);
			var jobSpecsIni = new IniFile(jobSpecsPath);

			// PA4 jobs have their stored number-script names translated; PA3 and older get the
			// project's number script, since earlier versions kept it elsewhere.
			if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA4)
			{
				jobSpecsIni.Load();

				var numberScript = DetermineNumberScript(sourceJob.ProjectDirectory);
				if (sourceJob.JobCreatedVersion == JobCreatedTypes.PA4)
				{
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPageNumberScriptName,
						TranslateNumberScriptName(jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs,
							PAGlobal.KeyPPPageNumberScriptName, ""), numberScript));
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPChapterNumberScriptName,
						TranslateNumberScriptName(jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs,
							PAGlobal.KeyPPChapterNumberScriptName, ""), numberScript));
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPVerseNumberScriptName,
						TranslateNumberScriptName(jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs,
							PAGlobal.KeyPPVerseNumberScriptName, ""), numberScript));
				}
				else if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA3)
				{
					// number script always used to vary between publications, but was stored in Job Properties
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPageNumberScriptName, numberScript);
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPChapterNumberScriptName, numberScript);
					jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPVerseNumberScriptName, numberScript);
				}

				jobSpecsIni.Save();
			}

			if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA7)
			{
				// Correct data in JobSpecs if the version is earlier than the present one.
				jobSpecsIni.Load();

				var ppPADataVersion = FixOldDataVersion(jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPADataVersion), sourceJob.JobCreatedVersion);
				MigrateIniEnums(jobSpecsPath, Encoding.UTF8, ppPADataVersion, sourceJob.JobCreatedVersion);

				// This seems to be the easiest way to have settings which look like this in the ini:
				// ppNumberScriptFontStyle={"29.0""Arial""Bold[]13.0"@fka""Arial""Bold"","RGBColor":"RGB/8 0 0 0"}
				// load back in using the JSONReader, and we shouldn't have any issues in the future.
				var jobSpecsText = File.ReadAllText(jobSpecsPath);
				// Strips the outer braces from single-line pp values ending in CR, e.g. "ppX={a}"
				// becomes "ppX=a"; this relies on CRLF line endings, and lines without them are
				// left unchanged.
				jobSpecsText = Regex.Replace(jobSpecsText, @"^(pp[a-zA-Z]+=)\{(.*)\}\r$", @"$1$2" + "\r", RegexOptions.Multiline);
				jobSpecsText = EnsureEscapedBackslashes(jobSpecsText);
				File.WriteAllText(jobSpecsPath, jobSpecsText);

				// The INI object is reloaded so it matches the text just rewritten on disk; the
				// order of these writes matters.
				jobSpecsIni.Load();
				AddPA70JobSpecsINIValues(jobSpecsIni, newProject, newJobName);

				// default the new options to there defaut or desired version.
				foreach (var item in BreakingChanges.UnderDevelopment)
				{
					BreakingChanges.SetValue(jobSpecsIni, item.Key, item.Value);
				}

				BreakingChanges.SetMissingValues(jobSpecsIni, true);
				jobSpecsIni.Save();
			}

			// Reloads from disk so the identity values below are written over the migrated
			// content, then stamps the job with the new project, folder, name and current data and
			// program versions.
			jobSpecsIni.Load();
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPtwProject, newProject.Settings.AnnotatedName);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPJobFolder, jobPath);
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, "ppTypesettingJob");
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, "ppFootnoteReferenceFontStyle");
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPJobName, newJobName);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPADataVersion, PAGlobal.AppDataVersion);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPPAProgramVersion, PAGlobal.AppVersion);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPProjectGuid, newProject.Guid.Id);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPProjectName, newProject.Name);
			jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPShowFigReference,
				jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPShowFigReference, "Yes"));
			if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA4)
			{
				// Fix diglot column width settings (pp170->DiglotColWidthFactor)
				jobSpecsIni.Write(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPDiglotSecondaryProjectColWidth,
					FixDiglotColumnWidth(jobSpecsIni.Read(PAGlobal.RGTypesettingSpecs, PAGlobal.KeyPPDiglotSecondaryProjectColWidth, "")));
			}

			// stuff that PA can do itself, or is no longer useful
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, PAGlobal.OutputFile);
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, PAGlobal.IndividualBooks);

			// CA-887: remove old PA5 settings that no longer mean anything & weren't removed
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, "ppRunningHeaderIncludeVerses");
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, "ppRunningHeaderPageNumberLocation");
			jobSpecsIni.Remove(PAGlobal.RGTypesettingSpecs, "ppRunningHeaderReferenceLocation");

			jobSpecsIni.Save();
		}

		const string PG_NUM_FORMATTING = "pgNum";
		const string REF_FORMATTING = "headFootRefText";
	}
}
