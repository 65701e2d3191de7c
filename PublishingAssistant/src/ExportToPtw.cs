using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.Text;
using NetLoc;
using PtxUtils;
using Paratext.Data;
using Paratext.Data.Users;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;
using PublishingAssistant.Documents;
using PublishingAssistant.PAForms;
using SIL.Scripture;

namespace PublishingAssistant
{
	public class ExportToPtw
	{
		/// <summary>
		/// This will do the whole Export to Ptw process (if possible), but will return before processing
		/// if it is not.  Error messages will be written within this method depending on where the return is.
		/// </summary>
		public static void Export(PADocument doc, PABook book, Job job)
		{
			// Only books whose InDesign book file lives in the job directory are exported;
			// anything else stops here before any prompt or file change.
			if (!book.IdBook.FilePath.Equals(job.JobDirectory, StringComparison.OrdinalIgnoreCase))
			{
				UI.TestableMessageBox(@"This InDesign book file was not created by PA. Please export the original job(s).",
					Localizer.Str("This InDesign book file was not created by PA. Please export the original job(s)."),
					null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return;
			}

			ScrText srcScrText = null;

			// The out values are all null or false when the dialog is cancelled, so a null newName
			// is the only cancel signal the caller checks.
			PromptForScrText(job, out string newName, out string newFullName, out bool onlyActiveDocument, out BookSet booksToExport);
			if (newName == null)
				return; // User cancelled

			// Get the info on all the InDesign docs that are open.
			var allPreferences = new Dictionary<string, Dictionary<string, string>>();
			// Fills allPreferences with one entry per exported document; false means either
			// nothing exported or the user declined to continue past skipped documents.
			if (!ExportInDesignDocsToTaggedText(doc, book, job, allPreferences, onlyActiveDocument, booksToExport))
				return;

			// The export closes and reopens documents, so doc, book and job are fetched again from
			// the active document rather than reusing the parameters.
			if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book, out job) &&
				job.CreateUSFMFromTaggedText(allPreferences, job.ScrText) == true)
			{
				// If the project already exists, the export stops before CreatePtwProjectFromUsfmFiles.
				if (!ScrTextCollection.IsPresent(newName, false))
				{
					// The clone inherits the job project's content; the settings below turn it
					// into an auxiliary project based on the job's project and GUID.
					srcScrText = job.ScrText.Clone(newName, true);
					srcScrText.Settings.FullName = newFullName;

					srcScrText.Permissions.CreateFirstAdminUser();
					srcScrText.Settings.MinParatextDataVersion = ParatextInfo.MinSupportedParatextDataVersion;
					srcScrText.Settings.TranslationInfo =
						new Paratext.Data.ProjectSettingsAccess.TranslationInformation(ProjectType.Auxiliary,
							job.ScrText.Name, job.ProjectGuid);

					// save settings & set license				
					srcScrText.Save();
					ProjectLicense copyThisLicense = ((ProjectPermissionManager)job.ScrText.Permissions).License;

					((ProjectPermissionManager)srcScrText.Permissions).UpdateLicense(copyThisLicense, false,
						false);

					ScrTextCollection.Add(srcScrText, false, false);
				}
				else
				{
					ErrorUtils.FirstTimeTraceFail("Project " + newName + " already exists.");
					UI.TestableMessageBox($"Project {newName} already exists.",
						string.Format(Localizer.Str("Project {0} already exists."), newName), null,
						MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return;
				}

				CreatePtwProjectFromUsfmFiles(job, srcScrText);
			}
			else
			{
				UI.TestableMessageBox("Problem converting InDesign Tagged text to USFM",
					Localizer.Str("Problem converting InDesign Tagged text to USFM"), null,
					MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}
		}

		private static void PromptForScrText(Job job, out string newName, out string newFullName, out bool onlyActiveDocument, out BookSet booksToExport)
		{
			// This test exists so that the unit test doesn't have to actually popup the Name dialog.
			if (UI.TestMode)
			{
				// For testing any name would work by default.
				newName = UI.InputBoxResponse;
				newFullName = UI.InputBoxResponse;
				onlyActiveDocument = false;
				booksToExport = null;
				return;
			}

			// Create the name for the ScrText Project to be created
			var letter = '0';
			// Appends the first free suffix 1-9, then A onward, e.g. project "ABC" with ABC1 taken
			// gives ABC2; a project counts as taken if its settings file exists or the collection
			// already knows the name.
			do
			{
				letter++;
				// Skips the punctuation characters between '9' and 'A' so the suffix stays
				// alphanumeric.
				if (letter > '9' && letter < 'A')
					letter = 'A';
				newName = job.ScrText.Name + letter;
			}
			// Make sure it doesn't already exist.
			while (File.Exists(Path.Combine(ScrTextCollection.SettingsDirectory, newName, "Settings.xml")) ||
				   ScrTextCollection.IsPresent(newName, false));

			// Only the suggested names come from the loop; the user may type any short name in the
			// dialog.
			using (var dlg = new ProjectNameForm(job.ScrText.Settings.FullName + "-" + letter, newName,
				job.ScrText.Settings.Copyright, false, true))
			{
				if (FormUtilities.PAShowDialog(dlg) == DialogResult.OK)
				{
					newName = dlg.ShortName;
					newFullName = dlg.FullName;
					onlyActiveDocument = dlg.OnlyActive;
					booksToExport = dlg.BooksToExport;
				}
				else
				{
					newName = null;
					newFullName = null;
					onlyActiveDocument = false;
					booksToExport = null;
				}
			}
		}
		
		private static bool ExportInDesignDocsToTaggedText(PADocument doc, PABook book, Job job, Dictionary<string, Dictionary<string, string>> allPreferences, bool onlyActiveDocument, BookSet booksToExport)
		{
			var activeDocumentName = doc.IDDoc.FullName;
			// Picking specific books overrides the active-document-only option.
			if (booksToExport != null)
				onlyActiveDocument = false;
			bool bContinue;

			// Get rid of all the old tagged text files that may be left over from the bug where idml
			// documents with the same name in different directories would not be saved correctly.
			foreach (string f in Directory.GetFiles(job.ImportDirectory, "*out*.txt"))
				File.Delete(f);

			// get tagged text out of all the InDesign documents
			int totalBooks;
			// totalBooks only feeds the progress display; the loop still walks every book content
			// and skips the ones not selected.
			if (onlyActiveDocument)
				totalBooks = 1;
			else if (booksToExport != null)
				totalBooks = booksToExport.Count;
			else
				totalBooks = book.BookContents.Count;
			CancelUtilities.ProgressCancel = false;
			var skippedDocs = "";
			var count = 0;
			// InDesign collections are 1-based, so the index runs from 1 to Count inclusive.
			for (var index=1; index <= book.BookContents.Count; index++)
			{
				var bc = book.BookContents.IDItem(index);
				// get all the preferences for a given book content document
				var idDocFileName = bc.FullName;
				if (onlyActiveDocument && idDocFileName != activeDocumentName)
					continue;
				if (booksToExport != null && !booksToExport.SelectedBookNumbers.Contains(PAUtilities.GuessBookNum(bc)))
					continue;			
				count++;

				// Close the book in case it is a duplicate of an already open book (e.g. RVR09 and RVR95).  PAU-399.
				if (doc != null)
				{
					IDUtilities.SaveDocument(doc.IDDoc, null);
					doc.IDDoc.Close(InDesign.idSaveOptions.idYes, Type.Missing, Type.Missing, true);
					doc = null;
				}

				// Only on developer machines is a missing file skipped silently; otherwise the
				// missing file goes on to the open call.
				if (PtxUtils.PADeveloper.IsDeveloper && !File.Exists(idDocFileName))
				{
					// This doesn't actually check that the document is in the current Job; that's too late.
					// But if it's not in the current Job, then the export to tagged text messes up the other
					// job.
					continue;
				}

				// Open the subordinate indexes since you can't really run scripts on closed documents.
				PAGlobal.IDApp.Open(idDocFileName, true, InDesign.idOpenOptions.idDefaultValue);
				// Get a default set of preferences
				var iniFileName = Path.Combine(job.ImportDirectory, Path.GetFileNameWithoutExtension(idDocFileName) + ".ini");
				// Without the matching .ini file the document has no preferences, so it is listed
				// as skipped rather than exported.
				if (!File.Exists(iniFileName))
				{
					skippedDocs += string.Format(Localizer.Str("Ini file not found: {0}."), iniFileName) + "\r\n";
					continue;
				}

				var idDocProblem = IdDocFileNameProblem(idDocFileName, job.JobName);
				if (!string.IsNullOrEmpty(idDocProblem))
				{
					skippedDocs += idDocProblem;
					continue;
				}

				try
				{
					string p;
					if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book))
					{
						// Documents with "cnc" in their file name are never exported.
						if (doc.DocFileName.ToLowerInvariant().Contains("cnc"))
							continue;
						// Note edits must be saved into the document before tagged text is
						// exported, otherwise they would be missing from the output.
						doc.DoSaveNoteEdits(doc.IDDoc.Pages.IDFirst(), true,
							totalBooks, count,
							new OperationOptions().SetNoChanges(true));
						CancelUtilities.CheckCancel();
						// Update any drop caps.  This must be done before the doc is closed or else problems occur.
						// See PAU-405.
						doc.SaveCaptionEdits();

						// get tagged text of this document
						doc.DoExportToTaggedText(allPreferences);
						CancelUtilities.CheckCancel();
					}
					else
					{
						p = $"Problem exporting {idDocFileName}.";
						var message = string.Format(Localizer.Str("Problem exporting {0}."), idDocFileName);
						UI.TestableMessageBox(p, message, null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
					}
				}
				catch (PACancelledException)
				{
					// Cancellation is rethrown so it aborts the whole export; other PA errors only
					// skip the current document.
					throw;
				}
				catch (PAException pe)
				{
					pe.ReportToUser();
					skippedDocs += string.Format(Localizer.Str("Problem exporting file: {0}."), idDocFileName) + "\r\n";
				}
			}

			// This is closing the open and last opened IDD/ID3; if it is called after the app.Open below, then
			// it close the session's open document without saving it!
			if (doc != null && doc.IDDoc != null)
			{
				IDUtilities.SaveDocument(doc.IDDoc, null);
				doc.IDDoc.Close(InDesign.idSaveOptions.idYes, Type.Missing, Type.Missing, true);
			}

			// reopen the currently active book content document
			PAGlobal.IDApp.Open(activeDocumentName, true, InDesign.idOpenOptions.idDefaultValue);
			PAGlobal.ProgressForm.Close(); // Done exporting all the books

			// No preferences means no document exported at all, so the export stops even if the
			// user would want to continue.
			if (allPreferences.Count == 0)
			{
				string p = "All the files had errors. You may fix them and try again. " + skippedDocs;
				var messageTemp = Localizer.Str("All the files had errors. You may fix them and try again.") + "\r\n\r\n" + skippedDocs;
				UI.TestableMessageBox(p, messageTemp, Localizer.Str("Export to Paratext"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				bContinue = false;
			}
			else if (skippedDocs != "")
			{
				using (var dlg = new WarningForm())
				{
				// Any skipped document makes the user choose; only a Yes answer continues the
				// export.
				dlg.SetStrings(skippedDocs, skippedDocs, Localizer.Str("The following docs were skipped. Do you want to continue?"), false, "", "");
				FormUtilities.PAShowDialog(dlg);
				bContinue = (dlg.UserResponse == DialogResult.Yes);
			}
			}
			else
			{
				bContinue = true;
			}

			return bContinue;
		}

		private static string IdDocFileNameProblem(string bookContentName, string jobName)
		{
			// A document must sit in a folder ending in PA7\jobName, e.g. ...\PA7\MyJob\file.idml
			// for job "MyJob".
			if (!Path.GetDirectoryName(bookContentName).EndsWith(Path.Combine("PA7", jobName), StringComparison.OrdinalIgnoreCase))
				return "This document is in the wrong folder: " + bookContentName + "\r\n";
			var name = Path.GetFileNameWithoutExtension(bookContentName);
			// Names under 5 characters are rejected, names of exactly 5 pass here, and longer
			// names pass only as peripheral names.
			if (name.Length < 5)
				return "This name is too short to be a valid PA name: " + bookContentName + "\r\n";
			if (name.Length < 6)
				return ""; // This will give a proper error message elsewhere.  If we're lucky.
			if (!name.Contains("periph"))
				return "This name is too long to be a valid PA name: " + bookContentName + "\r\n";
			// A peripheral name is seven code characters, "periph", a space and a title, e.g.
			// "41MAT01periph Intro".
			if (new Regex("[0-9A-F][0-9B][A-Z123][A-Z][A-Z][0-9][0-9]periph .+").IsMatch(name))
				return "";
			return "This is not a valid peripheral name: " + bookContentName + "\r\n";
		}

		/// <summary>
		/// Converts sfm files in a folder into a ParaText Project.
		/// </summary>
		protected static void CreatePtwProjectFromUsfmFiles(Job job, ScrText scrText)
		{
			// The USFM written by CreateUSFMFromTaggedText is read from the job's export folder.
			var dirExportFiles = Path.Combine(job.JobDirectory, "Export");

			var importer = new ImportSfmText(scrText);

			if (!Directory.Exists(scrText.Directory))
				Utilities.PathUtilities.CreateFolder(scrText.Directory);

			// Copy and clean up the files
			var filesToImport = new List<string>();
			var dirInfo = new DirectoryInfo(dirExportFiles);
			foreach (var fileInfo in dirInfo.GetFiles("*.sfm"))
			{
				var contents = File.ReadAllText(fileInfo.FullName, Encoding.UTF8);
				// Fix the verse range separators
				if (scrText.Settings.VerseRangeSeparatorList.First() == "-")
					contents = contents.Replace("‑", "-");
				// Tests will need to put debugging here to check that the problem is the empty file, not something else.
				if (UI.TestMode && contents.Length < 10)
				{
					var message = string.Format(Localizer.Str("\"{0}\" is empty."), fileInfo.FullName);
					UI.TestableMessageBox($"\"{fileInfo.FullName}\" is empty.", message, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				else
				{
					// Write out the changes.
					Paratext.Data.FileUtils.WriteTextToFile(contents, fileInfo.FullName, scrText.Settings.Encoder);
					filesToImport.Add(fileInfo.FullName);
				}
			}
			var fileInfosToImport = importer.ReadAndParseFilesIntoBooks(filesToImport);

			var importedSrcAndDestFiles = importer.GetMatchingDestFiles(fileInfosToImport);
			// Each book is unflattened with its own book's stylesheet before import.
			foreach (var fileInfo in importedSrcAndDestFiles)
			{
				var flattener =
					new Paratext.Data.UsfmFlattener(scrText.ScrStylesheet(
						fileInfo.SourceFile.BookNum)); // create a flattener based on the imported scrText or the current working source scrText
				fileInfo.SourceFile.Text = flattener.Unflatten(fileInfo.SourceFile.Text);
			}

			var ok = importer.ImportBooks(importedSrcAndDestFiles, true);

			// Copy over necessary files
			var sourceBookNames = Path.Combine(job.ScrText.Directory, "BookNames.xml");
			if (File.Exists(sourceBookNames))
			{
				Paratext.Data.FileUtils.CopyFile(sourceBookNames, Path.Combine(scrText.Directory, "BookNames.xml"), true);
			}

			if (ok)
			{
				var message = string.Format(Localizer.Str("The files have been exported to the \"{0}\" project. You may need to restart Paratext to see this new project."), scrText.Name);
				UI.TestableMessageBox($"The files have been exported to the \"{scrText.Name}\" project. You may need to restart Paratext to see this new project.", message, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			else
			{
				var strdir = Path.Combine(job.JobDirectory, "Export");
				{
					var messageTemp = string.Format(Localizer.Str("There were problems exporting the files to the \"{0}\" project. If the problems were chapter number problems, and if you are feeling adventurous, you might be able to manually edit the chapter tags in the SFM files in \"{1}\" and then use Paratext to manually import them."), scrText.Name, strdir);
					UI.TestableMessageBox($"There were problems exporting the files to the \"{scrText.Name}\" project. If the problems were chapter number problems, and if you are feeling adventurous, you might be able to manually edit the chapter tags in the SFM files in \"{strdir}\" and then use Paratext to manually import them.", messageTemp, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
		}
	}
}
