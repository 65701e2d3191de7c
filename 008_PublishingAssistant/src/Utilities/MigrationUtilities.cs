using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Different utility methods for migrating data from one state to another
	/// should be gathered here.
	/// </summary>
	public static class MigrationUtilities
	{
		/// <summary>
		/// Copies a job
		/// </summary>
		/// <param name="project"></param>
		/// <param name="oldJobName"></param>
		/// <param name="newJobName"></param>
		/// <param name="targetIDVersion"></param>
		public static void CopyJobWithinProject(ScrText project, string oldJobName, string newJobName, IDApplicationVersion targetIDVersion)
		{
			CopyJobBetweenProjects(project, oldJobName, project, newJobName, targetIDVersion);
		}

		/// <summary>
		/// Copies a job from one project to another
		/// </summary>
		/// <param name="oldProject"></param>
		/// <param name="oldJobName"></param>
		/// <param name="newProject"></param>
		/// <param name="newJobName"></param>
		/// <param name="targetIDVersion"></param>
		private static void CopyJobBetweenProjects(ScrText oldProject, string oldJobName, ScrText newProject, string newJobName, IDApplicationVersion targetIDVersion)
		{
			CopyJobBetweenProjects(PathUtilities.GetJobPath(oldProject, oldJobName), newProject, newJobName, targetIDVersion);
		}

		/// <summary>
		/// Migrates a job from PT7 to PT8
		/// </summary>
		/// <param name="pt7XProject"></param>
		/// <param name="pa5XJobName"></param>
		/// <param name="pt8XProject"></param>
		public static void MigrateJobFromPT7ToPT8(Paratext7ProjectInfo pt7XProject, string pa5XJobName, ScrText pt8XProject)
		{
			if (pt7XProject.Guid != pt8XProject.Settings.Guid)
			{
				if (MessageBox.Show(Localizer.Str("The PT7 and PT8 projects have different GUIDs. They are probably different projects.") + Environment.NewLine +
						Localizer.Str("Are you sure you want to copy the job between them?"), Localizer.Str("Confirm Migration"), MessageBoxButtons.YesNo) == DialogResult.No)
				{
					throw new QuietPACancel("The user declined continuing since the GUIDs are different.", null);
				}
			}

			// Copy files over
			CopyJobBetweenProjects(PathUtilities.GetPT7XJobPath(pt7XProject, pa5XJobName), pt8XProject, pa5XJobName, null, true);
		}

		private static void CopyJobBetweenProjects(string oldJobPath, ScrText newProject, string newJobName, IDApplicationVersion targetVersion = null, bool migrate5XTo6X = false)
		{
			string newJobPath = PathUtilities.GetJobPath(newProject, newJobName);
			string oldJobName = Path.GetFileName(oldJobPath);
			// This takes the job folder's grandparent as the project folder, for example
			// C:\P\ProjA\Jobs\J1 gives "ProjA". If there is no grandparent, the result is null,
			// and input checking rejects it.
			string oldProjectName = Path.GetFileName(Directory.GetParent(oldJobPath).Parent?.FullName);
			string newProjectName = newProject.Name;

			// We don't need anything that is set in GeneralSpecs.cs, so we won't load that

			ActiveCacheUtilities.RecordActiveNames(Directory.GetParent(oldJobPath).Parent?.FullName, oldJobName);

			// This validates the names, may close InDesign, and leaves an empty newJobPath,
			// deleting any existing job there first. Every cancel throws QuietPACancel before any
			// copying starts.
			CopyJobBetweenProjectsInputChecking(oldJobPath, newJobName, oldProjectName, newJobPath);


			// ACTUALLY DO WORK!
			using (var pf = ProgressForm.Reinitialize())
			{
				pf.Show();
				pf.ProgressSetMax(5, Localizer.Str("Updating Files..."));
				pf.ProgressSetValue(0);

				string templateFilename = null;
				bool hasPa5Template = false;
				bool hasPa6Template = false;

				// Copy the template attached to the job to Paratext 8 if it's a PT7 job
				if (migrate5XTo6X)
				{
					// This must run before the folder is copied. It reads JobSpecs5.ini from the
					// old job path and may cancel by throwing before anything is written to the
					// new job.
					CopyJobBetweenProjects5To6(oldJobPath, out templateFilename, out hasPa5Template, out hasPa6Template);
				}

				// Copy whole job to the new location!
				Paratext.Data.FileUtils.CopyFolder(oldJobPath, newJobPath, false);

				// Rename the InDesign file
				string idBookPath = Path.Combine(newJobPath, oldJobName + ".indb");
				string reidBookPath = Path.Combine(newJobPath, newJobName + ".indb");
				File.Move(idBookPath, reidBookPath);

				// JOBSPECS 5.0
				var newJobSpecs = new IniFile(Path.Combine(newJobPath, "JobSpecs5.ini"));
				newJobSpecs.Load();
				newJobSpecs.Write("TypesettingSpecs", "ppPtwProject", newProject.Settings.AnnotatedName);
				newJobSpecs.Write("TypesettingSpecs", "ppJobFolder", newJobPath);
				newJobSpecs.Write("TypesettingSpecs", "ppJobName", newJobName);
				var idVersion = new IDApplicationVersion(newJobSpecs.Read("TypesettingSpecs", "ppIDVersion"),
					newJobSpecs.Read("TypesettingSpecs", "ppIDVersionRegion"));

				// If the old job uses a saved template that can still be found, its name is
				// written back. If that template is missing, the setting becomes "None" and the
				// job is left with no template. When the old job has no saved template, the value
				// that was copied over is left as it is.
				if (migrate5XTo6X)
				{
					// Handles the missing earlier versions.
					if (hasPa6Template)
					{
						newJobSpecs.Write("TypesettingSpecs", "ppUseSavedStylesheet", templateFilename);
					}
					else if (hasPa5Template)
					{
						newJobSpecs.Write("TypesettingSpecs", "ppUseSavedStylesheet", "None");
					}
				}
				newJobSpecs.Save();

				pf.ProgressSetValue(0);

				// Fix ImportFolder contents!
				string newImportFolder = Path.Combine(newJobPath, "Import");
				if (!Directory.Exists(newImportFolder))
				{
					Directory.CreateDirectory(newImportFolder);
				}
				AdjustImportFolderContents(newProject, newJobName, newImportFolder, oldProjectName, newProjectName, newJobPath);

				//	Open the Book (document)
				pf.ProgressSetValue(1);

				string idbPath = Path.Combine(newJobPath, newJobName + ".indb");

				IDUtilities.CreateIdAppObject(idVersion);
				InDesign.Book workingBook = (InDesign.Book)PAGlobal.IDApp.Open(idbPath, true);

				// Wrap it in my object so I can use it as well
				var book = new PABook(workingBook);

				pf.ProgressSetValue(2);

				// We want to delete all the existing documents, temporarily disable pagination
				bool pagination = book.AutomaticPagination;
				book.AutomaticPagination = false;

				// Delete all vars and remove all documents, building a complete list.
				var documents = new List<string>();
				// Each pass removes the first entry and re-reads Count, so the loop ends once the
				// book is empty. Documents are collected by file name only, so they can be
				// re-added from the new job folder and not from the old one they still point at.
				while (workingBook.BookContents.Count > 0)
				{
					var relativePathToUse = Path.GetFileName(workingBook.BookContents.IDFirst().FullName);
					documents.Add(relativePathToUse);
					workingBook.BookContents.IDFirst().Delete();
				}

				pf.ProgressSetValue(3);

				// Add new files from the list built above, storing failures to be reported afterward
				var failureNames = new List<string>();
				// Documents are re-added in the order they were removed, which keeps the original
				// book order. A name that has no file in the new folder is skipped and reported
				// instead of failing the Add call.
				foreach (var name in documents)
				{
					var path = Path.Combine(newJobPath, name);
					if (File.Exists(path))
					{
						workingBook.BookContents.Add(path);
					}
					else
					{
						failureNames.Add(name);
					}
				}

				// Report failures
				if (failureNames.Count > 0)
				{
					string msgEng = $"The following documents were missing and were not copied: {string.Join(", ", failureNames)}.";
					string msgTrans = string.Format(Localizer.Str("The following documents were missing and were not copied: {0}."), string.Join(", ", failureNames));
					// Choosing Cancel closes InDesign without saving and deletes the whole new job
					// folder. The copy is then abandoned, and the source job is left untouched.
					if (UI.TestableMessageBox(msgEng, msgTrans, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OKCancel, MessageBoxIcon.Hand) == DialogResult.Cancel)
					{
						// Cleanup
						// Close InDesign without saving
						IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idNo);

						// Delete the folder
						Paratext.Data.FileUtils.DeleteDirectory_ErrorMasked(newJobPath);

						// Throw exception
						throw new QuietPACancel("The user decided to abort the copy since files were missing.");
					}
				}

				pf.ProgressSetValue(4);

				// Set saved pagination state from above.
				book.AutomaticPagination = pagination;

				// Avoid checking book, not worth it.
				workingBook.Save();

				// Fix database
				RenameLibraries(oldJobName, newJobName, newJobPath);

				if (targetVersion != null)
				{
					// This step runs only for a plain copy that names a target version; migration
					// passes null. The version read from JobSpecs5.ini before any changes is the
					// starting point.
					ChangeIDVersionOfBook(workingBook.FullName, idVersion, targetVersion);

					// Update JobSpecs.ini saved specs with new inDesign Version
					string jobSpecsPath = PathUtilities.GetJobSpecsFile(newProject, newJobName, true);
					string text = File.ReadAllText(jobSpecsPath);
					// This is a plain text replace of "=<old release name>" with no space after
					// the "=". Any other key whose value begins with the same release name is
					// changed too.
					File.WriteAllText(jobSpecsPath, text.Replace("=" + idVersion.ReleaseName, "=" + targetVersion.ReleaseName));

					// Update each Ini file in the Import folder
					var files = Directory.GetFiles(PathUtilities.GetImportPath(newProject, newJobName), "*.ini");
					foreach (var filepath in files)
					{
						// Avoid paratext breaking this during init
						// Load and resave the ini file
						// Needs to be unicode
						string filetext = File.ReadAllText(filepath, System.Text.Encoding.Unicode);
						// The Import ini files are written as "key = value", so this match has a
						// space after the "=". They are read and written as UTF-16
						// (Encoding.Unicode) so the encoding they were saved in is kept.
						filetext = filetext.Replace("= " + idVersion.ReleaseName, "= " + targetVersion.ReleaseName);
						File.WriteAllText(filepath, filetext, System.Text.Encoding.Unicode);
					}
				}
			}
		}

		private static void RenameLibraries(string oldJobName, string newJobName, string newJobPath)
		{
			// Find the new library.
			// There is probably actually just 1, but just in case there's an old one or
			// something, we'll handle the general case.
			string libraryFolder = Path.Combine(newJobPath, "Libraries");
			if (Directory.Exists(libraryFolder))
			{
				var files = Directory.GetFiles(libraryFolder);
				foreach (var filepath in files)
				{
					// Only files whose names contain "(oldJobName)" are renamed. For example "Lib
					// (Old).indl" becomes "Lib (New).indl" when the job is renamed from Old to
					// New.
					if (filepath.Contains("(" + oldJobName + ")"))
					{
						File.Move(Path.Combine(newJobPath, filepath), Path.Combine(newJobPath, filepath.Replace("(" + oldJobName + ")", "(" + newJobName + ")")));
					}
				}
			}
		}

		private static void AdjustImportFolderContents(ScrText newProject, string newJobName, string newImportFolder, string oldProjectName, string newProjectName, string newJobPath)
		{
			var files = Directory.GetFiles(newImportFolder);
			foreach (var filepath in files)
			{
				string localPath = filepath;
				// Need to rename filename prefix if project name is different
				if (oldProjectName != newProjectName)
				{
					string prefix = Path.GetFileName(filepath);
					// Ignore case here because I could see Windows users fiddling with it.
					if (prefix.StartsWith(oldProjectName, StringComparison.OrdinalIgnoreCase))
					{
						var prefixEnd = StringUtilities.EnsureNotStartsWith(prefix, oldProjectName);
						string newPrefix = newProjectName + prefixEnd;
						string newPath = Path.Combine(StringUtilities.EnsureNotEndsWith(filepath, prefix), newPrefix);
						File.Move(filepath, newPath);
						localPath = newPath;
					}
				}

				// The ini check runs on the renamed path, so a file that has just been renamed
				// still gets its settings updated.
				if (localPath.EndsWith(".ini", true, null))
				{
					// Load the file
					var iniFile = new EscapedIniFile(localPath)
					{
						AlternateFunctionality = true
					};
					iniFile.Load();

					// Fill out its information
					// Write to it
					iniFile.Write("Settings", "ppjobfolder", newJobPath);
					iniFile.Write("Settings", "ppjobname", newJobName);
					iniFile.Write("Settings", "pptypesettingjob", newJobName);
					iniFile.Write("Settings", "ppptwproject", newProject.Settings.AnnotatedName);

					// Save the file
					iniFile.Save();
				}
			}
		}

		/// <summary>
		/// This handlies copying a PT5/6 job forward into PT6.7/8. The migration does a couple of things.
		///  1. There's a guarantee that the template selected exists (however, it may or may not be called as such because PA prefixed it).
		///  2. Sometimes if you use the same A5 template in multiple publications, the internals of the file will be different.
		///     When this happens, notify the user and allow them to overwrite the existing template in PT8 with the one being migrated.
		///  3. Sets a useSavedStylesheet variable to indicate whether a user will be asked how to resolve differences between template and internals
		/// </summary>
		/// <param name="oldJobPath"></param>
		/// <param name="templateFilename"></param>
		/// <param name="hasPa5Template"></param>
		/// <param name="hasPa6Template"></param>
		private static void CopyJobBetweenProjects5To6(string oldJobPath, out string templateFilename, out bool hasPa5Template, out bool hasPa6Template)
		{
			// ** The ppUseSavedStylesheet variable is needed to handle the following necessary behavior
			// For PT5-PT7 jobs which the template was attached but deleted, if opened in PA6, you don't get a missing template message
			// but you DO have the option to use the current template in the Options menu.
			// When opened in PT7, PA7 does not have a MissingTemplate message and follows my expected behavior.

			string pt7Directory = new Paratext7ProjectLocator(null).SettingsDirectory;
			string pt8Directory = ScrTextCollection.SettingsDirectory;

			// This is irrelevant if its pagevieweroutput, but what are you doing copying that in the first place?
			var oldJobSpecs = new IniFile(Path.Combine(oldJobPath, "JobSpecs5.ini"));
			oldJobSpecs.Load();
			templateFilename = oldJobSpecs.Read("TypesettingSpecs", "ppUseSavedStylesheet");
			// A null value, "None" or "Current" all mean there is no saved template file to carry
			// across.
			hasPa5Template = templateFilename != null && !templateFilename.Equals("None") && !templateFilename.Equals("Current");

			// Setting this up to be modified later in the case of missing data
			hasPa6Template = hasPa5Template;
			if (hasPa5Template)
			{
				// Because we should have one, continue. The flag is there in case something is missing.
				string newTemplatePath = Path.Combine(pt7Directory, templateFilename);
				string oldTemplatePath = Path.Combine(pt8Directory, "_PA_StylesAndTemplates", templateFilename);

				// Handle not having a template.
				bool logicalcopy = true;

				// If the user continues without the template, logicalcopy is cleared so neither
				// the compare nor the overwrite runs on a file that does not exist.
				if (!File.Exists(newTemplatePath))
				{
					if (MessageBox.Show(Localizer.Str("The template attached to this job cannot be found.") + Environment.NewLine +
							Localizer.Str("Continue the migration with no template?"), Localizer.Str("Confirm Copy"), MessageBoxButtons.YesNo) == DialogResult.No)
					{
						throw new QuietPACancel("The user declined continuing with a missing template.");
					}

					// If they've continued after cancelling, the template needs to be cleared
					hasPa6Template = false;

					logicalcopy = false;
				}

				// Identical content clears logicalcopy, so no copy is made. Different content
				// leads to a prompt, and answering No throws to cancel the migration.
				if (File.Exists(oldTemplatePath) && logicalcopy)
				{
					// Compare files
					if (File.ReadAllText(newTemplatePath) == File.ReadAllText(oldTemplatePath))
					{
						// They're the same, just copy over.
						logicalcopy = false;
					}
					else
					{
						// Template file with the same name and different content found. Alert the user and ask.
						if (MessageBox.Show(string.Format(Localizer.Str("The template \"{0}\" has changed from the PT7 version.") + Environment.NewLine +
								Localizer.Str("Would you like to overwrite the existing template with the PT7 version?"), templateFilename), Localizer.Str("Confirm Migration"), MessageBoxButtons.YesNo) == DialogResult.No)
						{
							throw new QuietPACancel("User declined overwriting the template.");
						}
					}
				}

				// Otherwise they've declined the migration.
				if (logicalcopy)
				{
					// The template is deleted before copying because File.Copy without overwrite
					// would throw if the destination existed. Deleting a missing file does
					// nothing.
					File.Delete(oldTemplatePath);
					File.Copy(newTemplatePath, oldTemplatePath);
				}
			}
		}

		private static void CopyJobBetweenProjectsInputChecking(string oldJobPath, string newJobName, string oldProjectName, string newJobPath)
		{
			// Verify paths
			if (oldProjectName == null)
			{
				throw new ArgumentException("The old job path is invalid. This should be impossible.");
			}
			// This is a plain string comparison. Two paths that differ only in case or trailing
			// separators are not caught here.
			if (newJobPath == oldJobPath)
			{
				throw new InvalidPADataException("The source and destination are the same. Please change the destination name.", Localizer.Str("The source and destination are the same. Please change the destination name."));
			}
			// Make sure new name is valid if user entered one
			// There is no reason to end something with a space
			if (newJobName.EndsWith(" ", StringComparison.Ordinal))
			{
				throw new InvalidPADataException("The new job name cannot end with a space. Please change the name and try again.", Localizer.Str("The new job name cannot end with a space. Please change the name and try again."));
			}

			if (!PathUtilities.ValidFilename(newJobName))
			{
				throw new InvalidPADataException("The new job name contains invalid characters. Please change the name and try again.", Localizer.Str("The new job name contains invalid characters. Please change the name and try again."));
			}

			if (!PathUtilities.ValidJobName(newJobName))
			{
				throw new InvalidPADataException("The new job name has non-ASCII characters. Please change the name and try again.", Localizer.Str("The new job name has non-ASCII characters. Please change the name and try again."));
			}

			// Verify InDesign shut down
			if (IDUtilities.IsIDAppRunning())
			{
				if (MessageBox.Show(
						Localizer.Str("InDesign is currently open and must be closed before the operation can be completed.") + Environment.NewLine + Localizer.Str("Would you like to close InDesign and continue?"), Localizer.Str("Confirm Copy"),
						MessageBoxButtons.YesNo) == DialogResult.No)
				{
					throw new QuietPACancel("User declined closing InDesign.");
				}

				// With idAsk, InDesign prompts about any unsaved documents as it closes.
				IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idAsk);
			}

			// Handle already existing files
			if (!Directory.Exists(newJobPath))
			{
				Directory.CreateDirectory(newJobPath);
			}
			else
			{
				if (MessageBox.Show(Localizer.Str("The target project already has a PA job with this name. Do you want to overwrite it?") + Environment.NewLine + Localizer.Str("All existing data will be lost."), Localizer.Str("Confirm Copy"), MessageBoxButtons.YesNo) == DialogResult.No)
				{
					throw new QuietPACancel("User declined job overwrite.");
				}

				// Delete all the existing data.
				Directory.Delete(newJobPath, true);

				// Make the directory
				Directory.CreateDirectory(newJobPath);
			}
		}

		public static bool HandleNewChangesFolder(Job job)
		{
			// This is a job created in a pre-PA4 version, converted
			// After the pre I wouldn't move files to new changes into folder when
			// I converted,so they each have one.  Moving to not look in the project
			// I want to copy them into the job so they each only have one
			bool cancelUpgrade = false;
			// Jobs created before PA4 skip both prompts and always return true.
			if (job.JobCreationPaVersion >= PAVersions.PA4)
			{
				if (job.JobSpecs.GetValue("DoNotAskCopyChangesFiles") != "True")
				{
					// we whole load the specs here because this might write over a temporary
					// setting of # PA4
					NameValueCollection specs = job.JobSpecs.GetSavedSpecs();
					// get files in job folder
					Dictionary<string, FileInfo> jobChangesFiles = GetChangeFiles(job.JobPath, "*changes.txt");

					// get files in project folder
					Dictionary<string, FileInfo> projectChangesFiles = GetChangeFiles(job.ScrText.Directory, "*changes.txt");

					// get rid of globals
					if (projectChangesFiles.ContainsKey(Path.Combine(job.ScrText.Directory, "PrintDraftChanges.txt")))
					{
						projectChangesFiles.Remove(Path.Combine(job.ScrText.Directory, "PrintDraftChanges.txt"));
					}

					if (projectChangesFiles.ContainsKey(Path.Combine(job.ScrText.Directory, "dblChanges.txt")))
					{
						projectChangesFiles.Remove(Path.Combine(job.ScrText.Directory, "dblChanges.txt"));
					}

					// The prompt appears only when the job has no change files of its own and the
					// project has at least one.
					if ((jobChangesFiles.Count == 0) && (projectChangesFiles.Count > 0))
					{
						using (var form = new WarningForm())
						{
							form.SetStrings(
								Localizer.Str(
									"Beginning with PA4, jobs store their changes files in the job folder. Would you like the changes files in the project folder copied to the job folder?"),
								"Beginning with PA4, jobs store their changes files in the job folder. Would you like the changes files in the project folder copied to the job folder?",
								Localizer.Str("Warning!"), true, Localizer.Str("Do not ask me again for this job"), "");
							form.ShowDialog();
							if (form.UserResponse == DialogResult.Yes)
							{
								foreach (FileInfo fi in projectChangesFiles.Values)
								{
									// CopyTo without overwrite cannot fail on a name clash here,
									// because the job folder had no *changes.txt files.
									fi.CopyTo(Path.Combine(job.JobPath, fi.Name));
								}
							}
							else if (form.UserResponse == DialogResult.Cancel)
							{
								cancelUpgrade = true;
							}
							else if ((form.UserResponse == DialogResult.No) && form.DoNotTellAgain)
							{
								// The flag is written through the fully loaded saved specs and not
								// through the live job specs.
								specs["DoNotAskCopyChangesFiles"] = "True";

								job.JobSpecs.SaveSpecs(specs);
							}
							form.Close();
						}
					}
				}

				if (job.JobSpecs.GetValue("DoNotAskInitialChanges") != "True")
				{
					// See if initialChanges file exists
					string initialChangesFile = Path.Combine(job.JobPath, "initialChanges.txt");
					// determine if it only has comments. if so, we'll delete it
					if (File.Exists(initialChangesFile))
					{
						// A file that holds only comment lines or blank lines carries no changes,
						// so it is deleted without asking.
						if (File.ReadAllLines(initialChangesFile).All(l => l.StartsWith("#", StringComparison.Ordinal) || String.IsNullOrEmpty(l.Trim())))
						{
							File.Delete(initialChangesFile);
						}
					}

					// recheck because we may have deleted it
					if (File.Exists(initialChangesFile))
					{
						using (var form = new WarningForm())
						{
							form.SetStrings(
								Localizer.Str(
									"Beginning with PA6.1, initialChanges.txt is no longer supported. Would you like the contents of initialChanges.txt to be moved into changes.txt?"),
								"Beginning with PA6.1, initialChanges.txt is no longer supported. Would you like the contents of initialChanges.txt to be moved into changes.txt?",
								Localizer.Str("Warning!"), true, Localizer.Str("Do not ask me again for this job"), "");
							form.ShowDialog();
							if (form.UserResponse == DialogResult.Yes)
							{
								// Move file
								string newLocation = Path.Combine(job.JobPath, "changes.txt");
								if (!File.Exists(newLocation))
								{
									File.Move(initialChangesFile, newLocation);
								}
								else
								{
									// When changes.txt already exists, initialChanges.txt is
									// placed above it, with marker headers for each part.
									var otherLines = File.ReadAllLines(initialChangesFile);
									var changesLines = File.ReadAllLines(newLocation);
									var lines = new List<string>();
									
									lines.Add("##### From initialChanges.txt:");
									lines.AddRange(otherLines);
									lines.Add("");
									lines.Add("##### From changes.txt:");
									lines.AddRange(changesLines);
									
									File.WriteAllLines(newLocation, lines);
									File.Delete(initialChangesFile);
								}
							}
							else if (form.UserResponse == DialogResult.Cancel)
							{
								cancelUpgrade = true;
							}
							else if ((form.UserResponse == DialogResult.No) && form.DoNotTellAgain)
							{
								job.JobSpecs.SetValue("DoNotAskInitialChanges", "True");
								job.JobSpecs.SaveIni();
							}
							form.Close();
						}
					}
				}
			}
			// This returns false only if the user chose Cancel on one of the prompts.
			return !cancelUpgrade;
		}

		public static Dictionary<string, FileInfo> GetChangeFiles(string folder, string fileFilter)
		{
			var di = new DirectoryInfo(folder);
			// get files in job folder
			return di.GetFiles(fileFilter).ToDictionary(fi => fi.FullName, fi => fi);
		}

		/// <summary>
		/// Changes the version saved in the InDesign metadata to match that of the target version.
		/// </summary>
		/// <param name="bookPath"></param>
		/// <param name="originalVersion"></param>
		/// <param name="targetVersion"></param>
		private static void ChangeIDVersionOfBook(string bookPath, IDApplicationVersion originalVersion, IDApplicationVersion targetVersion)
		{
			// Don't do anything if they're the same
			if (originalVersion.Equals(targetVersion))
			{
				return;
			}

			// Changing the InDesign region is rejected before InDesign is shut down and before any
			// files are touched.
			if (originalVersion.IDRegion != targetVersion.IDRegion)
			{
				throw new InvalidPADataException("Publishing Assistant does not currently support changing the InDesign region of a publication.",
					Localizer.Str("Publishing Assistant does not currently support changing the InDesign region of a publication."));
			}

			// InDesign is closed with saving so the book can be reopened under a different
			// version.
			IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idYes);

			// A version that is going backwards cannot simply be resaved. It goes through IDML
			// export and reimport instead.
			if (originalVersion > targetVersion)
			{
				ChangeIDVersionOfBookBackwards(bookPath, originalVersion, targetVersion);
			}
			else
			{
				ChangeIDVersionOfBookForwards(bookPath, originalVersion, targetVersion);
			}
		}

		private static void ChangeIDVersionOfBookBackwards(string bookPath, IDApplicationVersion originalVersion, IDApplicationVersion targetVersion)
		{
			if (originalVersion < targetVersion)
			{
				throw new ArgumentException("This method only migrates InDesign docs backwards. Use ChangeIDVersionOfBookForwards() to move things forwards.");
			}

			if (!IDUtilities.CreateIdAppObject(originalVersion))
			{
				throw new InvalidPADataException("Could not open the version of InDesign corresponding to this job.",
					Localizer.Str("Could not open the version of InDesign corresponding to this job."));
			}

			string jobFolder = Path.GetDirectoryName(bookPath);
			InDesign.Book book = PAGlobal.IDApp.IDOpenBook(bookPath);

			// Build complete list of existing documents in the book
			var documentNames = new List<string>();
			// Each document is exported to a temporary IDML file before the backup moves the
			// originals away.
			foreach (InDesign.BookContent bookContent in book.BookContents.IDToList())
			{
				// First make sure I close non-temp things
				InDesign.Document document = PAGlobal.IDApp.IDOpenDocument(bookContent);
				// Make sure I get the list of files
				documentNames.Add(document.Name);

				// Export as IDML
				document.Export(InDesign.idExportFormat.idInDesignMarkup, PathUtilities.GetTempIdmlPath(document.Name), false);

				// Close all these docs
				document.Close(InDesign.idSaveOptions.idAsk, Type.Missing, Type.Missing, false);
			}

			// Just in case
			IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idNo);

			// clear out the old directory from all file types
			Directory.Delete(PathUtilities.GetBackupFolder(jobFolder), true);
			foreach (string file in Directory.GetFiles(jobFolder))
			{
				if (file.EndsWith(".indb", StringComparison.Ordinal) || file.EndsWith(".indd", StringComparison.Ordinal))
				{
					File.Move(file, Path.Combine(PathUtilities.GetBackupFolder(jobFolder), Path.GetFileName(file)));
				}
			}

			// We have to open a new copy of InDesign at the previous version to do this part
			if (!IDUtilities.CreateIdAppObject(targetVersion))
			{
				throw new InvalidPADataException("Could not open target version of InDesign.", Localizer.Str("Could not open target version of InDesign."));
			}

			// Create a new book at the original location with the same name
			InDesign.Book newBook = PAGlobal.IDApp.Books.Add(bookPath);
			newBook.Save(bookPath, Type.Missing, true);

			// Open each of the exported documents, make the change, then create a new document and save it as the old one with that name
			foreach (string name in documentNames)
			{
				InDesign.Document document = PAGlobal.IDApp.IDOpenDocument(PathUtilities.GetTempIdmlPath(name));
				// Set version to target
				DocumentMetadata.Metadata(document)[DocumentMetadata.MtData.mtIDVersion] = targetVersion.ReleaseName;

				document.Save(Path.Combine(jobFolder, name), false, Type.Missing, true);
				newBook.IDAddDocument(document);
				document.Close(InDesign.idSaveOptions.idYes);
			}

			// Just in case
			newBook.Save(Type.Missing, Type.Missing, true);
			IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idYes);
		}

		private static void ChangeIDVersionOfBookForwards(string bookPath, IDApplicationVersion originalVersion, IDApplicationVersion targetVersion)
		{
			if (originalVersion > targetVersion)
			{
				throw new ArgumentException("This method only migrates InDesign docs forwards. Use ChangeIDVersionOfBookForwards() to move things backwards.");
			}

			string jobFolder = Path.GetDirectoryName(bookPath);

			// back up all inDesign files
			foreach (string file in Directory.GetFiles(jobFolder))
			{
				// Forward migration copies the originals into the backup folder with overwrite,
				// and leaves them in place.
				if (file.EndsWith(".indb", StringComparison.Ordinal) || file.EndsWith(".indd", StringComparison.Ordinal))
				{
					File.Copy(file, Path.Combine(PathUtilities.GetBackupFolder(jobFolder), Path.GetFileName(file)), true);
				}
			}

			// We have to open a new copy of InDesign at the target version to do this part
			if (!IDUtilities.CreateIdAppObject(targetVersion))
			{
				throw new InvalidPADataException("Could not open target version of InDesign.", Localizer.Str("Could not open target version of InDesign."));
			}

			InDesign.Book httpClientSocketbook = PAGlobal.IDApp.IDOpenBook(bookPath);
			httpClientSocketbook.Save(Type.Missing, Type.Missing, true);

			// Open each of the documents, set the version and save it under the same name
			foreach (InDesign.BookContent bookContent in httpClientSocketbook.BookContents.IDToList())
			{
				// Get the doc
				InDesign.Document document = PAGlobal.IDApp.IDOpenDocument(bookContent);
				// Set version to target
				DocumentMetadata.Metadata(document)[DocumentMetadata.MtData.mtIDVersion] = targetVersion.ReleaseName;

				document.Save(bookContent.FullName, false, Type.Missing, true);
				document.Close(InDesign.idSaveOptions.idAsk);
			}

			// Just in case
			httpClientSocketbook.Save(Type.Missing, Type.Missing, true);
			IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idYes);
		}
	}
}
