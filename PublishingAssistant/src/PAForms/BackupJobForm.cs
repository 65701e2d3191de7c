/*
 * Collects a zip path and a list of documents, then writes a backup of a job through DebugBackup
 * and reports the file's size. The constructor proposes a zip name next to the job directory, or
 * in the writable data directory when no job directory is known. For an archive with a book, it
 * preselects every document of the book and all illustrations. The constructor and ChooseDocuments
 * both replace docsToBackup and then refresh the count label. Accept calls BackupWithID when a
 * document object was given and BackupWithoutID otherwise; the latter gets the last active book,
 * document and job paths.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Backs up the job of the open document (or, with none, the job last worked on) into a zip
	/// file: its settings and the chosen documents, with their illustrations or all the job's. An
	/// archive backup takes every document and illustration of the book.
	/// </summary>
	public class BackupJobForm : SimpleDialogForm
	{
		private readonly PABook book;
		private readonly PADocument doc;
		private readonly Job job;
		private readonly TextBox uiZipFileTextBox = new TextBox();
		private readonly Label uiDocumentsLabel = new Label { AutoSize = true };
		private readonly CheckBox uiAllIllustrationsCheckBox = new CheckBox { Text = "Include all the illustrations of the job", AutoSize = true };
		private List<string> docsToBackup = new List<string>();

		public BackupJobForm(PABook book, PADocument doc, Job job, bool isArchive = false)
			: base(isArchive ? "Archive Job" : "Backup Job", new Size(560, 190))
		{
			this.book = book;
			this.doc = doc;
			this.job = job;
			// The last active job directory has any trailing ':' characters stripped before it is
			// used as a file name base.
			var jobDirectory = job?.JobDirectory ?? ActiveCacheUtilities.LastActiveJobDirectory?.TrimEnd(':');
			var baseName = string.IsNullOrEmpty(jobDirectory) ? Path.Combine(PathUtilities.WritableDataDirectory, "Backup")
				: jobDirectory + (isArchive ? "_Archive" : "_Backup");
			uiZipFileTextBox.Text = PtxUtils.PathUtils.GetCyclicFileName(baseName, "zip");
			AddRow("Backup file:", uiZipFileTextBox);
			// Enabled only when a book was given, because ChooseDocuments passes the book to
			// SelectDocsInBook.
			var uiDocumentsButton = AddRow("Documents:", new Button { Text = "Choose documents...", AutoSize = true, Enabled = book != null });
			uiDocumentsButton.Click += (sender, e) => DebugUtilities.CatchClickExceptions(ChooseDocuments);
			AddRow(null, uiDocumentsLabel);
			AddRow(null, uiAllIllustrationsCheckBox);
			OkButton.Text = "Backup";
			if (isArchive && book != null)
			{
				// The full paths of all the book's contents, kept until the user chooses documents
				// again.
				docsToBackup = book.IdBook.BookContents.IDToList<InDesign.BookContent>().ConvertAll(content => content.FullName);
				uiAllIllustrationsCheckBox.Checked = true;
			}
			ShowDocumentCount();
		}

		private void ChooseDocuments()
		{
			var allIllustrations = uiAllIllustrationsCheckBox.Checked;
			// allIllustrations goes in by ref so the selector can change the check box's choice,
			// and the current list is passed in as the preselection.
			docsToBackup = IDUtilities.SelectDocsInBook(book, ref allIllustrations, DocSelectorForm.DocSelectorModes.debugBackup, docsToBackup);
			uiAllIllustrationsCheckBox.Checked = allIllustrations;
			ShowDocumentCount();
		}

		private void ShowDocumentCount() =>
			uiDocumentsLabel.Text = string.Format(Localizer.Str("{0} documents have been included."), docsToBackup.Count);

		/// <summary>Writes the backup and tells where it is and how big.</summary>
		protected override bool Accept()
		{
			var zipPath = uiZipFileTextBox.Text.Trim();
			if (zipPath.Length == 0 || !Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(zipPath))))
				return Refuse("Please give the backup file a name in a folder that exists.",
					Localizer.Str("Please give the backup file a name in a folder that exists."));
			// Any existing file at the path is removed before writing, so the File.Exists check
			// below can only see the new backup.
			File.Delete(zipPath);
			var filesInZip = new List<string>();
			var done = doc != null
				? DebugBackup.BackupWithID(book, doc, job, zipPath, docsToBackup, new List<string>(), uiAllIllustrationsCheckBox.Checked, filesInZip)
				: DebugBackup.BackupWithoutID(ActiveCacheUtilities.LastActiveBookPath, ActiveCacheUtilities.LastActiveDocumentPath,
					job?.JobDirectory ?? ActiveCacheUtilities.LastActiveJobDirectory, zipPath, docsToBackup, new List<string>(), false, filesInZip);
			// Failure is reported when the backup call returns false or left no file behind.
			if (!done || !File.Exists(zipPath))
				return Refuse("Problem creating zip file: " + zipPath, Localizer.Str("Problem creating zip file: ") + zipPath);
			var size = DebugBackup.FileSizeFormat(new FileInfo(zipPath).Length);
			UI.TestableMessageBox($"The backup ({size}) is in {zipPath}.", string.Format(Localizer.Str("The backup ({0}) is in {1}."), size, zipPath),
				Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
			return true;
		}
	}
}
