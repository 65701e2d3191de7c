using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

using InDesign;
using System.Text.RegularExpressions;

using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PublishingAssistant.NumberScripts;
using PublishingAssistant.Headers;


using Paratext.Data;
using SIL.Extensions;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		/// <summary>
		/// The file is read as UTF-16 and written back as UTF-8, so after this method has run the
		/// file is always UTF-8 on disk.
		/// </summary>
		static private void MigrateStylesheetFile(JobCreatedTypes sourceVersion, string targetTemplatePath)
		{
			// We don't bother to check the version because the template might be identical despite a different version,
			// since it's only updated once per release rather than once per development build,
			// Or the template might have been updated, even if the former was on that very same dev build.
			string stylesheetText = File.ReadAllText(targetTemplatePath, Encoding.Unicode);
			// The ini update runs before the version keys are stamped, so the version values
			// written below are the final ones.
			stylesheetText = UpdateIni(stylesheetText, targetTemplatePath, sourceVersion);
			if (stylesheetText.Contains("ppPADataVersion"))
				stylesheetText = Regex.Replace(stylesheetText, @"(ppPADataVersion=)(\S*)", "$1" + PAGlobal.AppDataVersion);
			else
			{
				// A missing key is inserted before the first line that starts with "pp". If no
				// such line exists, the key is not added.
				int index = stylesheetText.IndexOf("\npp", StringComparison.Ordinal);
				if (index >= 0)
					stylesheetText = stylesheetText.Insert(index, "\nppPADataVersion=" + PAGlobal.AppDataVersion + "\r");
			}
			if (stylesheetText.Contains("ppPAProgramVersion"))
				stylesheetText = Regex.Replace(stylesheetText, @"(ppPAProgramVersion=)(\S*)", "$1" + PAGlobal.AppVersion);
			else
			{
				// A missing program version key is inserted the same way as the data version key.
				// If no "pp" line exists, it is not added.
				int index = stylesheetText.IndexOf("\npp", StringComparison.Ordinal);
				if (index >= 0)
					stylesheetText = stylesheetText.Insert(index, "\nppPAProgramVersion=" + PAGlobal.AppVersion + "\r");
			}
			File.WriteAllText(targetTemplatePath, stylesheetText, Encoding.UTF8);
		}

		/// <summary>
		/// Checks the input for copying an InDesign book and its associated resources from one Paratext project to another,
		/// and prepares an empty destination folder.
		/// </summary>
		/// <param name="oldJobPath">The full path to a .pajob file in a Paratext project.</param>
		/// <param name="newJobName">The Job name, not the whole path.</param>
		/// <param name="oldProjectName">The old project's name.</param>
		/// <param name="newJobPath">The full path of the new job.</param>
		private static void CopyJobBetweenProjectsInputChecking(
			string oldJobPath,
			string newJobName, // just the name, not the whole path
			string oldProjectName,
			string newJobPath)
		{
			if (oldProjectName == null)
			{
				throw(new ArgumentException("The old job path is invalid. This should be impossible."));
			}
			// The paths are compared as plain strings, so two paths that differ only in case or
			// form count as different.
			if (newJobPath == oldJobPath) // If the new and old are the same, user hit same name twice.
			{
				throw (new InvalidPADataException(
					"The source and destination are the same. Please change the destination name.",
					NetLoc.Localizer.Str("The source and destination are the same. Please change the destination name."))
					);
			}
			PathUtilities.CheckJobNameValidity(newJobName);
			IDUtilities.PromptUserToCloseInDesign();
			// An existing job folder is only deleted after the user agrees. Declining throws
			// QuietPACancel and leaves the folder untouched.
			if (Directory.Exists(newJobPath))
			{
				string message = "The target project already has a PA job with this name. Do you want to overwrite it? All existing data will be lost.";
				string localizedMessage = NetLoc.Localizer.Str("The target project already has a PA job with this name. Do you want to overwrite it?")
					+ "\r\n" +NetLoc.Localizer.Str("All existing data will be lost.");
				if (UI.TestableMessageBox(message, localizedMessage,
					NetLoc.Localizer.Str("Confirm Copy"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
				{
					throw new QuietPACancel("User declined job overwrite.");
				}
				Directory.Delete(newJobPath, true);
			}
			// The destination is always empty after this, whether it was new or just cleared.
			Directory.CreateDirectory(newJobPath);
		}

		/// <summary>
		/// Beginning with PA4, changes files are stored in the .pajob directory, rather than the
		/// Paratext Project directory.
		/// </summary>
		public static bool HandleNewChangesFolder(Job job)
		{
			bool cancelled = false;
			// Jobs created before PA4 skip both the changes-file step and the initialChanges step.
			if ((job.JobCreationPaVersion >= JobCreatedTypes.PA4))
			{
				if (job.JobSpecs.GetValue("DoNotAskCopyChangesFiles") != "Yes")
				{
					Dictionary<string, string> savedSpecs = job.JobSpecs.GetSavedSpecs();

					Dictionary<string, System.IO.FileInfo> jobChangeFiles =
						GetChangeFiles(job.JobDirectory, "*changes.txt");
					Dictionary<string, System.IO.FileInfo> projectChangeFiles =
						GetChangeFiles(job.ScrText.Directory, "*changes.txt");
					// Below is needed in case the file got into the other dictionary.
					if (projectChangeFiles.ContainsKey(Path.Combine(job.ScrText.Directory, "PrintDraftChanges.txt")))
						projectChangeFiles.Remove(Path.Combine(job.ScrText.Directory, "PrintDraftChanges.txt"));
					if (projectChangeFiles.ContainsKey(Path.Combine(job.ScrText.Directory, "dblChanges.txt")))
						projectChangeFiles.Remove(Path.Combine(job.ScrText.Directory, "dblChanges.txt"));

					// The copy is only offered when the job has no changes files of its own, so
					// existing job files are never overwritten by this step.
					if ((jobChangeFiles.Count == 0) && (projectChangeFiles.Count > 0))
					{
						using WarningForm form = new WarningForm();
						form.SetStrings(
							NetLoc.Localizer.Str("Beginning with PA4, jobs store their changes files in the job folder. Would you like the changes files in the project folder copied to the job folder?"),
							"Beginning with PA4, jobs store their changes files in the job folder. Would you like the changes files in the project folder copied to the job folder?", // i.e. without localization
							NetLoc.Localizer.Str("Warning!"), true,
							NetLoc.Localizer.Str("Do not ask me again for this job"), "");
						FormUtilities.PAShowDialog(form);
						if (form.UserResponse == DialogResult.Yes)
						{
							// CopyTo without overwrite throws if a file with that name already
							// exists in the job folder.
							foreach (FileInfo fi in projectChangeFiles.Values)
								fi.CopyTo(Path.Combine(job.JobDirectory, fi.Name));
						}
						else if (form.UserResponse == DialogResult.Cancel)
							cancelled = true;
						else if (form.UserResponse == DialogResult.No)
						{
							// "Do not ask again" is saved only when the answer is No. Yes and
							// Cancel ask again next time if the conditions still hold.
							if (form.DoNotTellAgain)
							{
								savedSpecs["DoNotAskCopyChangesFiles"] = "Yes";
								job.JobSpecs.SaveSpecs(savedSpecs);
							}
						}
					}
				}
				if (job.JobSpecs.GetValue("DoNotAskInitialChanges") != "Yes")
				{
					string initialChangesPath = Path.Combine(job.JobDirectory, "initialChanges.txt");
					if (File.Exists(initialChangesPath))
					{
						// A file that holds only comments or blank lines is deleted without
						// asking. An empty file is also deleted, since All is true for no lines.
						if (File.ReadAllLines(initialChangesPath).All(l => l.StartsWith("#", StringComparison.Ordinal) || string.IsNullOrEmpty(l.Trim())))
							File.Delete(initialChangesPath);
					}
					if (File.Exists(initialChangesPath))
					{
						using WarningForm form = new WarningForm();
						form.SetStrings(NetLoc.Localizer.Str("Beginning with PA6.1, initialChanges.txt is no longer supported. Would you like the contents of initialChanges.txt to be moved into changes.txt?"),
							"Beginning with PA6.1, initialChanges.txt is no longer supported. Would you like the contents of initialChanges.txt to be moved into changes.txt?", // Untranslated version
							NetLoc.Localizer.Str("Warning!"), true,
							NetLoc.Localizer.Str("Do not ask me again for this job"), "");
						FormUtilities.PAShowDialog(form);
						if (form.UserResponse == DialogResult.Yes)
						{
							string changesPath = Path.Combine(job.JobDirectory, "changes.txt");
							if (!File.Exists(changesPath))
							{
								File.Move(initialChangesPath, changesPath);
							}
							else
							{
								// The initial changes go first, then the existing changes, each
								// under its own marker line. The merged result replaces
								// changes.txt.
								var savedInitialChanges = File.ReadAllLines(initialChangesPath);
								var savedChanges = File.ReadAllLines(changesPath);
								List<string> newChanges = new List<string>();
								newChanges.Add("##### From initialChanges.txt:");
								newChanges.AddRange(savedInitialChanges);
								newChanges.Add("");
								newChanges.Add("##### From changes.txt:");
								newChanges.AddRange(savedChanges);
								File.WriteAllLines(changesPath, newChanges);
								File.Delete(initialChangesPath);
							}
						}
						else if (form.UserResponse == DialogResult.Cancel)
							cancelled = true;
						else if (form.UserResponse == DialogResult.No)
						{
							if (form.DoNotTellAgain)
							{
								job.JobSpecs.SetValue("DoNotAskInitialChanges", "Yes");
								job.JobSpecs.SaveIni();
							}
						}
					}
				}
			}
			// True unless the user cancelled one of the prompts. Choosing No still counts as going
			// on.
			return !cancelled;
		}

		public static Dictionary<string, System.IO.FileInfo> GetChangeFiles(string folder,
			string fileFilter)
		{
			DirectoryInfo di = new DirectoryInfo(folder);
			FileInfo[] projectChangesFiles = di.GetFiles(fileFilter);
			// Keys are full paths, so the same file name in two folders gives two separate
			// entries.
			return projectChangesFiles.ToDictionary(fi => fi.FullName);
			}

		private static void ChangeIDVersionOfBook(
			string bookPath,
			IDApplicationVersion originalVersion,
			IDApplicationVersion targetVersion)
		{
			// When the versions are equal, nothing is shut down or changed.
			if (originalVersion.Equals(targetVersion))
			{
				return;
			}
			// Only the version can change here. A change of region is rejected before InDesign is
			// shut down.
			if (originalVersion.IDRegion != targetVersion.IDRegion)
			{
				throw(new InvalidPADataException("Publishing Assistant does not currently support changing the " +
					"InDesign region of a publication.", NetLoc.Localizer.Str("Publishing Assistant does not currently support changing the " +
					"InDesign region of a publication.")));
			}
			// InDesign is shut down with saving, so open documents are written out before their
			// files are backed up or moved.
			IDUtilities.ShutdownInDesign(idSaveOptions.idYes);

			if (originalVersion > targetVersion)
			{
				ChangeIDVersionOfBookBackwards(bookPath, originalVersion, targetVersion);
			}
			else
			{
				ChangeIDVersionOfBookForwards(bookPath, originalVersion, targetVersion);
			}
		}

		private static void ChangeIDVersionOfBookBackwards(
			string bookPath,
			IDApplicationVersion originalVersion,
			IDApplicationVersion targetVersion)
		{
			if (originalVersion < targetVersion)
			{
				throw(new ArgumentException("This method only migrates InDesign docs backwards. "
					+ "Use ChangeIDVersionOfBookForwards() to move things forwards."));
			}
			// We need to open the old InDesign version so we can save documents and html in IDML format
			if(!IDUtilities.FindOrCreateIdAppObject(originalVersion))
			{
				throw(new InvalidPADataException(
					"Could not open the version of InDesign corresponding to this job.", NetLoc.Localizer.Str("Could not open the version of InDesign corresponding to this job.")));
			}
			string bookDirectory = Path.GetDirectoryName(bookPath);
			Book b = IDUtilities.RobustOpenIDBook(bookPath);
			List<string> filenames = new List<string>();
			var bookContents = b.BookContents.IDToList();
			foreach (var d in bookContents)
			{
				Document doc = PAGlobal.IDApp.IDOpenDocument(d);
				filenames.Add(doc.Name);
				IDO.Export(doc, idExportFormat.idIDML, PathUtilities.GetTempIdmlPath(doc.Name));
				doc.Close(idSaveOptions.idAsk); // This may not be necessary
			}

			// At this point, it seems that the save operations aren't even finished, even though they're done.
			IDBugFixUtilities.IDSleep(2000);

			IDUtilities.ShutdownInDesign(idSaveOptions.idNo);
			// The backup folder is deleted and then filled again with the current .indb and .indd
			// files. After this step the book folder holds only the exported IDML as a source
			// until the rebuild below.
			Directory.Delete(PathUtilities.GetMigrationBackupDirectory(bookDirectory), true);
			foreach (var f in Directory.GetFiles(bookDirectory))
			{
				if (f.EndsWith(".indb", StringComparison.Ordinal) || f.EndsWith(".indd", StringComparison.Ordinal))
				{
					File.Move(f, Path.Combine(PathUtilities.GetMigrationBackupDirectory(bookDirectory), Path.GetFileName(f)));
				}
			}

			if(!IDUtilities.FindOrCreateIdAppObject(targetVersion))
			{
				throw(new InvalidPADataException(
					"Could not open target version of InDesign.", NetLoc.Localizer.Str("Could not open target version of InDesign.")));
			}
			// A new book is created at the original path, because the old .indb file has just been
			// moved into the backup folder.
			var newb = PAGlobal.IDApp.Books.Add(bookPath);
			newb.Save(bookPath, Type.Missing, true); // Save the book so we can delete it without confirmation prompting.
			foreach (var filename in filenames)
			{
				var doc = PAGlobal.IDApp.IDOpenDocument(PathUtilities.GetTempIdmlPath(filename)) as Document;
				var metadata = DocumentMetadata.Metadata(doc);
				metadata[MtData.mtIDVersion] = targetVersion.ReleaseName;
				// Only CS5 or earlier CJK targets get the fixed first-baseline offset, taken from
				// the document's default font size converted from points to millimetres.
				if (targetVersion.IDRelease <= IDReleases.CS5 && targetVersion.IDRegion == IDRegions.CJK)
				{
					foreach (var page in doc.Pages.IDToList())
					{
						foreach (var textFrame in page.TextFrames.IDToList())
						{
							if (textFrame.Label.Contains("body"))
							{
								textFrame.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idFixedHeight;
								textFrame.TextFramePreferences.MinimumFirstBaselineOffset = UnitUtilities.ConvertStringValueToUnits(
									metadata[MtData.mtDefaultFontSize], MeasuringUnits.MuPoints,  MeasuringUnits.MuMillimeters);
							}
						}
					}
				}
				// The document is saved as .indd in the book folder under its original name, so it
				// no longer depends on the temp IDML file.
				doc.Save(Path.Combine(bookDirectory, filename), false, Type.Missing, true); // Needed so we can delete the temp IDML file.
				// The document must be added to the book while it is still open. Documents are
				// added in the order the original book listed them.
				newb.IDAddDocument(doc); // Important to do this before closing the doc.
				doc.Close(idSaveOptions.idYes); // Likewise.
			}
			newb.Save(Type.Missing, Type.Missing, true); // Doesn't get done automatically.
		}

		private static void ChangeIDVersionOfBookForwards(
			string bookPath,
			IDApplicationVersion originalVersion,
			IDApplicationVersion targetVersion)
		{
			if (originalVersion > targetVersion)
			{
				throw(new ArgumentException("This method only migrates InDesign docs forwards. "
					+ "Use ChangeIDVersionOfBookForwards() to move things backwards."));
			}
			string bookDirectory = Path.GetDirectoryName(bookPath);
			// The forward path copies rather than moves. The .indb and .indd files stay in place
			// and are upgraded where they are, with existing backups overwritten.
			foreach (var f in Directory.GetFiles(bookDirectory))
			{
				if (f.EndsWith(".indb", StringComparison.Ordinal) || f.EndsWith(".indd", StringComparison.Ordinal))
				{
					File.Copy(f, Path.Combine(PathUtilities.GetMigrationBackupDirectory(bookDirectory), Path.GetFileName(f)), true);
				}
			}

			if(!IDUtilities.FindOrCreateIdAppObject(targetVersion))
			{
				throw(new InvalidPADataException(
					"Could not open target version of InDesign.", NetLoc.Localizer.Str("Could not open target version of InDesign.")));
			}
			var b = IDUtilities.RobustOpenIDBook(bookPath);
			b.Save(Type.Missing, Type.Missing, true); // Save the book so we can delete it without confirmation prompting.
			var bookContents = b.BookContents.IDToList();
			foreach (var d in bookContents)
			{
				Document doc = PAGlobal.IDApp.IDOpenDocument(d);
				DocumentMetadata.Metadata(doc)[MtData.mtIDVersion] = targetVersion.ReleaseName;
				// The document is saved in place with the target version recorded in its metadata.
				doc.Save(d.FullName, false, Type.Missing, true);
				doc.Close(idSaveOptions.idAsk);
			}
			b.Save(Type.Missing, Type.Missing, true); // Probably not needed.
		}

		public static void MigrateIniEnums(string jobSpecsPath, Encoding encoding,
			string dataVersion, JobCreatedTypes sourceVersion)
		{
			string[] headerSpecs = new string[]{
				"ppHeaderInsideLP", "ppHeaderCenterLP", "ppHeaderOutsideLP",
				"ppHeaderInsideRP", "ppHeaderCenterRP", "ppHeaderOutsideRP",
				"ppFooterInside", "ppFooterCenter", "ppFooterOutside",
				"ppHeaderReferenceHandling" };
			string[] noteSpecs = new string[]{
				"ppXrefNumbering", "ppFnoteNumbering", "ppEFnoteNumbering" };
			string[] jobSpecsLines = File.ReadAllLines(jobSpecsPath, encoding);
			// PA3 and earlier jobs get their missing header fields filled in first, and that step
			// also updates the separators. PA4 jobs only get the separators updated.
			if (sourceVersion <= JobCreatedTypes.PA3)
				jobSpecsLines = AddMissingIniHeaderFieldsInPA3Job(jobSpecsLines);
			if (sourceVersion == JobCreatedTypes.PA4)
			{
				List<string> iniList = jobSpecsLines.ToList();
				UpdateSeparatorsInJob(iniList);
				jobSpecsLines = iniList.ToArray();
			}
			bool anyChanges = false;
			for (int i = 0; i < jobSpecsLines.Length; ++i)
			{
				string oldLine = jobSpecsLines[i];
				string newLine = oldLine;
				foreach (string hs in headerSpecs)
				{
					if (oldLine.StartsWith(hs, StringComparison.OrdinalIgnoreCase))
					{
						// Values are replaced from the highest enum value down to zero, so a
						// two-digit number is renamed before any one-digit number that is its
						// prefix. For example, if the line held 12, replacing 1 first would leave
						// a name followed by "2".
						for (HeaderContentsEnum h = HeaderContentsEnum.PartialVerseNo; h >= 0; --h)
						{
							// (e.g. "ppHeaderInsideLP = {0}" to "1")
							// The expression "RegexOptions.IgnoreCase" fixes a bug in an early job that prevented Unknown Reference
							// from being correctly converted from the old enumeration to the new enumeration.
							newLine = Regex.Replace(newLine,
								string.Format(@"({0} ?= ?){1}", hs, (int)h),
								string.Format("$1{0}", h), RegexOptions.IgnoreCase);
							// Group 1 is the text after the first "=", with an optional space
							// skipped.
							var match = Regex.Match(newLine, "= ?(.*)"); // Get header expression.
							// This keeps everything up to where the value starts, then puts the
							// converted header expression in place of the value. The user-defined
							// style is read from the file on disk, so edits already made to
							// jobSpecsLines in memory are not seen here.
							newLine = newLine.Substring(0, match.Groups[1].Index)
								+ ConvertHeader(
									match.Groups[1].Value,
									dataVersion,
									Regex.Match(File.ReadAllText(jobSpecsPath, encoding), "ppHeaderUserDefinedStyle=(.*?)\\r\\n").Groups[1].Value);
						}
					}
				}
				foreach (string ns in noteSpecs)
				{
					if (oldLine.StartsWith(ns, StringComparison.OrdinalIgnoreCase))
					{
						// As with the header fields, this counts down from the highest value so
						// longer numbers are replaced before their one-digit prefixes.
						for (NoteRenumberingOptions n = NoteRenumberingOptions.Page; n >= 0; --n)
						{
							// (e.g. "ppXrefNumbering = {0}" to "1")
							newLine = Regex.Replace(newLine,
								string.Format(@"({0} ?= ?){1}", ns, (int)n),
								string.Format("$1{0}", n), RegexOptions.IgnoreCase);
						}
					}
				}
				// The file is rewritten only if some line changed, and it keeps the encoding it
				// was read with.
				if (newLine != jobSpecsLines[i])
				{
					anyChanges = true;
					jobSpecsLines[i] = newLine;
				}
			}
			if (anyChanges)
				File.WriteAllLines(jobSpecsPath, jobSpecsLines, encoding);
		}

		public static void UpdateDocumentMetadataEnums(Document d, string sourceVersion)
		{
			DocumentMetadata metadata = DocumentMetadata.Metadata(d);
			MtData[] headerMetadata = new MtData[]{
				MtData.mtHeaderInsideLP, MtData.mtHeaderCenterLP, MtData.mtHeaderOutsideLP,
				MtData.mtHeaderInsideRP, MtData.mtHeaderCenterRP, MtData.mtHeaderOutsideRP,
				MtData.mtFooterInside, MtData.mtFooterCenter, MtData.mtFooterOutside,
				MtData.mtHeaderReferenceHandling };
			MtData[] noteMetadata = new MtData[]{
				MtData.mtXRefRenumberingOptions, MtData.mtFNoteRenumberingOptions,
				MtData.mtEFNoteRenumberingOptions };
			foreach (MtData mt in headerMetadata)
			{
				// This counts down from the highest value so multi-digit numbers are replaced
				// before the shorter numbers they contain. The replacement works on the whole
				// metadata string, not on a key=value line.
				for (HeaderContentsEnum h = HeaderContentsEnum.PartialVerseNo; h >= 0; --h)
				{
					metadata[mt] = metadata[mt].Replace(((int)h).ToString(), h.ToString()); // We don't have a file handle to pass.
				}
				metadata[mt] = ConvertHeader(metadata[mt], sourceVersion, metadata[MtData.mtHeaderUserDefinedStyle]);
			}
			foreach (MtData mt in noteMetadata)
			{
				for (NoteRenumberingOptions n = NoteRenumberingOptions.Page; n >= 0; --n)
				{
					metadata[mt] = metadata[mt].Replace(((int)n).ToString(), n.ToString()); // We don't have a file handle to pass.
				}
			}
		}

		private static string GetValueFromIniLines (string value, List<string> iniLines)
		{
			// The match is a case-insensitive prefix, so a key that begins another key's name can
			// match the longer key. The value is taken after the last "=". A missing key gives "".
			string result = iniLines.FirstOrDefault(x => x.StartsWith(value, StringComparison.OrdinalIgnoreCase));
			if (result != null)
				return result.Substring(result.LastIndexOf("=", StringComparison.Ordinal)+1).Trim();
			else
				return "";
		}

		private static void SetValueFromIniLines (string key, string value, List<string> iniLines)
		{
			// Same prefix matching as the getter. A missing key is appended at the end, and an
			// existing line is replaced with key=value with no spaces.
			int resultIndex = iniLines.IndexOf(x => x.StartsWith(key, StringComparison.OrdinalIgnoreCase));
			string newValue = key + "=" + value;
			if (resultIndex == -1)
				iniLines.Add(newValue);
			else
				iniLines[resultIndex] = newValue;
		}

		/// <summary>
		/// There are too many moving parts here:
		/// displayReferenceLocation, headerContentsExplicit, pageNumberKind, displayReferenceStyle,
		/// runningHeaderIncludeVerses, and runningHeaderReferenceLocation.
		/// These have to be consolidated into two parameters: headerContentsExplicit (which is
		/// in a sense a different type of enumeration), and displayReferenceStyle.
		/// </summary>
		private static string[] AddMissingIniHeaderFieldsInPA3Job(string[] iniLines)
		{
			List<string> iniList = iniLines.ToList();
			string displayReferenceLocation = GetValueFromIniLines("ppRunningHeaderReferenceLocation", iniList);
			// "yes" picks preset 5, and anything else, including a missing value, picks preset 2.
			string displayReferenceStyle = HeaderContentsOptions.ExplicitPresetDefaults(
				GetValueFromIniLines("ppRunningHeaderIncludeVerses", iniList).ToLowerInvariant() ==
				"yes" ? "5" : "2");
			// Initialize all the header and footer fields to zero (i.e. "(blank)").
			SetValueFromIniLines("ppHeaderInsideLP", "0", iniList);
			SetValueFromIniLines("ppHeaderCenterLP", "0", iniList);
			SetValueFromIniLines("ppHeaderOutsideLP", "0", iniList);
			SetValueFromIniLines("ppHeaderInsideRP", "0", iniList);
			SetValueFromIniLines("ppHeaderCenterRP", "0", iniList);
			SetValueFromIniLines("ppHeaderOutsideRP", "0", iniList);
			SetValueFromIniLines("ppFooterInside", "0", iniList);
			SetValueFromIniLines("ppFooterCenter", "0", iniList);
			SetValueFromIniLines("ppFooterOutside", "0", iniList);
			// The reference is placed on both the left and right pages at the chosen position. An
			// unknown or "(none)" location leaves every field at 0.
			switch (displayReferenceLocation.ToLowerInvariant())
			{
			case "inside":
				SetValueFromIniLines("ppHeaderInsideLP", displayReferenceStyle, iniList);
				SetValueFromIniLines("ppHeaderInsideRP", displayReferenceStyle, iniList);
				break;
			case "center":
				SetValueFromIniLines("ppHeaderCenterLP", displayReferenceStyle, iniList);
				SetValueFromIniLines("ppHeaderCenterRP", displayReferenceStyle, iniList);
				break;
			case "outside":
				SetValueFromIniLines("ppHeaderOutsideLP", displayReferenceStyle, iniList);
				SetValueFromIniLines("ppHeaderOutsideRP", displayReferenceStyle, iniList);
				break;
			// In PA2, there was also a "(none)" option, but we're handling it by setting them all to zero just above.
			}
			// This runs after the reference placement, so when both share a position, the page
			// number overwrites the reference.
			string pageNumberLocation = GetValueFromIniLines("ppRunningHeaderPageNumberLocation", iniList);
			string pageNumberStyle = Convert.ToInt32(HeaderContentsEnum.PageNumber).ToString();
			switch (pageNumberLocation.ToLowerInvariant())
			{
			case "inside":
				SetValueFromIniLines("ppHeaderInsideLP", pageNumberStyle, iniList);
				SetValueFromIniLines("ppHeaderInsideRP", pageNumberStyle, iniList);
				break;
			case "center":
				SetValueFromIniLines("ppHeaderCenterLP", pageNumberStyle, iniList);
				SetValueFromIniLines("ppHeaderCenterRP", pageNumberStyle, iniList);
				break;
			case "outside":
				SetValueFromIniLines("ppHeaderOutsideLP", pageNumberStyle, iniList);
				SetValueFromIniLines("ppHeaderOutsideRP", pageNumberStyle, iniList);
				break;
			case "bottom inside":
				SetValueFromIniLines("ppFooterInside", pageNumberStyle, iniList);
				break;
			case "bottom center":
				SetValueFromIniLines("ppFooterCenter", pageNumberStyle, iniList);
				break;
			case "bottom outside":
				SetValueFromIniLines("ppFooterOutside", pageNumberStyle, iniList);
				break;
			// In PA2, there was also a "(none)" option, but we're handling it by setting them all to zero, above.
			}
			// Anything other than PartialVerseYes, including a missing value, becomes
			// PartialVerseNo.
			if (GetValueFromIniLines("ppHeaderReferenceHandling", iniList) !=
				Convert.ToInt32(HeaderContentsEnum.PartialVerseYes).ToString())
			{
				SetValueFromIniLines("ppHeaderReferenceHandling",
					Convert.ToInt32(HeaderContentsEnum.PartialVerseNo).ToString() ,
					iniList);
			}
			UpdateSeparatorsInJob(iniList);
			return iniList.ToArray();
		}

		private static void UpdateSeparatorsInJob(List<string> iniList)
		{
			string consecutive = GetValueFromIniLines("ppRunningHeaderConsecutiveSeparator", iniList);
			// Only these two old values are changed to ",figurespace". Any other separator is kept
			// as it is.
			if (consecutive == "," || consecutive == "{'}")
				SetValueFromIniLines("ppRunningHeaderConsecutiveSeparator", ",figurespace", iniList);
			// In PA3, there was no ppRunningHeaderNonConsecutiveSeparatorVerseOnly,
			// so if the latter is blank or missing, use ppRunningHeaderNonConsecutiveSeparator.
			if (GetValueFromIniLines("ppRunningHeaderNonConsecutiveSeparatorVerseOnly", iniList) == "")
				SetValueFromIniLines("ppRunningHeaderNonConsecutiveSeparatorVerseOnly",
					GetValueFromIniLines("ppRunningHeaderNonConsecutiveSeparator", iniList), iniList);
		}

		/// <summary>
		/// In PA3 there was only one "book name" per document, stored
		/// in the Document.Name property.  But starting in PA4 there can be multiple
		/// book names on the document, and BookName fields in the text area are labeled
		/// with the appropriate value.  This routine examines the pages in the document
		/// and tries to figure out which book name goes where.
		/// </summary>
		private static void UpdateBookNamesInDocument(ScrText scrText, Document doc, PADocPreferences docPrefs)
		{
			Migration.BookNameDiscoverer bookNames = new Migration.BookNameDiscoverer(scrText, doc, docPrefs);
			// InDesign pages are numbered from 1. The scan stops early once the discoverer reports
			// it is finished.
			for (int pageNum = 1; pageNum <= doc.Pages.Count; pageNum++)
			{
				InDesign.Page pg = doc.Pages.IDItem(pageNum);
				bookNames.BookNamesOnPage(pg);
				if (bookNames.Finished())
					break;
			}
			bookNames.StoreResult(docPrefs);
		}

		private static string DetermineNumberScript(string oldProjectDirectory)
		{
			// Determine Number Script
			string targetScript = "";
			if (File.Exists(Path.Combine(oldProjectDirectory, "AlternateNumbering.py")))
			{
				targetScript = File.ReadAllText(Path.Combine(oldProjectDirectory, "AlternateNumbering.py"));
				// Group 1 is the quoted text after "LangID". If there is no match, the result is
				// "" and the default script is used below.
				targetScript = Regex.Match(targetScript, "LangID.*\\\"(.*)\\\"", RegexOptions.Multiline).Groups[1].Value;
				if (targetScript == "Chinese (Traditional)")
				{
					// the version in pretty English, for when the program is run in the English localization:
					string messageText = string.Format("The \"{0}\" number script is not defined in PA 5.0. \"{1}\" has been used in its place. If this is a problem, contact your support person for assistance.",
						targetScript, "Chinese Traditional Long");
					// Localized to the system language.
					string itMessageText = string.Format(NetLoc.Localizer.Str("The \"{0}\" number script is not defined in PA 5.0. \"{1}\" has been used in its place. If this is a problem, contact your support person for assistance."),
						targetScript, "Chinese Traditional Long");
					UI.TestableMessageBox(messageText, itMessageText,
						NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
					targetScript = "Chinese Traditional Long";
				}
			}
			if (string.IsNullOrEmpty(targetScript))
				targetScript = "European (Western Arabic)";
			// An unknown script shows an error and falls back to the default, so callers always
			// get a defined script name.
			if (!NumberScripts.NumberScripts.Exists(targetScript))
			{
				// The version in pretty English, for when the program is run in the English localization:
				string messageText = string.Format("The {0} number script is not defined in PA 5.0. Contact your support person for assistance.",
					targetScript);
				// Localized to the system language.
				string itMessageText = string.Format(NetLoc.Localizer.Str("The {0} number script is not defined in PA 5.0. Contact your support person for assistance."),
					targetScript);
				UI.TestableMessageBox(messageText, itMessageText,
					NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return "European (Western Arabic)";
			}
			return targetScript;
		}

		private static string TranslateNumberScriptName (string currentName, string defaultName)
		{
			// An empty name takes the script found in the project folder.
			if (currentName == "")
				return defaultName;
			// PA2.x templates used the term "Arabic" to mean "Eastern Arabic", but PA4 and above uses that
			// term to mean modern Arabic, hence the need for the name change.
			if (currentName == "WesternArabic (Default)")
				return "European (Western Arabic)";
			if (currentName == "Arabic")
				return "Arabic (Eastern Arabic)";
			return currentName;
		}

		private static bool UpdateNumberScriptsInDocument(string oldProjectDirectory, PADocPreferences docPrefs)
		{
			bool changed = true;
			string targetScript = DetermineNumberScript(oldProjectDirectory);
			// The result is false only when the page number script was empty. The chapter and
			// verse names are still translated either way.
			if (docPrefs.PageNumberScriptName == "")
				changed = false;
			string currentScript = TranslateNumberScriptName(docPrefs.PageNumberScriptName, targetScript);
			docPrefs.PageNumberScriptName = currentScript;
			currentScript = TranslateNumberScriptName(docPrefs.ChapterNumberScriptName, targetScript);
			docPrefs.ChapterNumberScriptName = currentScript;
			currentScript = TranslateNumberScriptName(docPrefs.VerseNumberScriptName, targetScript);
			docPrefs.VerseNumberScriptName = currentScript;
			return changed;
		}

		/// <summary>
		/// HeaderReferenceHandling is in TEMPLATE.  We need to make sure PA3 documents have all the prefs that PA4 docs will need.
		///
		/// OutputFramesAcrossBooksAsSpread and
		/// MirroredHeaderFooterTemplate are in PREFS.
		/// We need to make sure PA3 documents have all the prefs that PA4 docs will need.
		///
		/// pivotTemplateSubPage is in METADATA.
		///
		/// If one wanted to make the PA4 work properly in edge cases in which it contradicts
		/// the PA3 default, one would LaunchConstraintChecker() here, for each page in the
		/// document (although the Constraint Checker should only be run for caller-specified pages...)
		/// However, that doesn't seem a pressing issue, given that PA3 templates have been
		/// shared freely despite being mostly incompatible with PA4 jobs.
		/// </summary>
		private static void UpdateHeaderMetaDataInDocument(
			bool isPA41,
			PADocPreferences docPrefs,
			JobCreatedTypes sourceVersion,
			DocumentMetadata metadata)
		{
			// PA4 gets only the header-field update, and PA2 and PA3 get the metadata update. Any
			// other version is left unchanged.
			if (sourceVersion == JobCreatedTypes.PA4)
			{
				UpdateHeaderFieldsInPA40Document(isPA41, docPrefs);
			}
			else if (sourceVersion == JobCreatedTypes.PA3 ||
				sourceVersion == JobCreatedTypes.PA2)
			{
				UpdateHeaderMetaDataInPA3Document(docPrefs, metadata);
			}
		}
	}
}
