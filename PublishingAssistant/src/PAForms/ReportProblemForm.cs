/*
 * Collects a problem report (an e-mail address, a description, and optional documents and extra
 * files) and, on Send, validates it, writes a summary text file and zips that summary with the
 * chosen items through DebugBackup. The summary and zip are attached to a support report sent by
 * ProblemReporter, and when it cannot connect the report goes to FeedbackManager for a manual
 * send. The fields book, doc and job are shared: SelectDocuments may fill them from the active
 * document, and Accept clears them when no documents were chosen so the backup takes the path that
 * does not use them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Feedback;
using Paratext.Data.ProblemReporter;
using Paratext.Data.Users;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Reports a problem to support (Help menu): the user's description and e-mail address, with a
	/// zip file of the chosen documents and files of the job (made as a debug backup) and a summary
	/// of the program and system. When the report cannot be sent it is put on the desktop to be
	/// e-mailed (the VB program's FrmReportProblem works the same way).
	/// </summary>
	public class ReportProblemForm : SimpleDialogForm
	{
		private const string SupportAddress = "support@helpdesk.example";
		private PABook book;
		private PADocument doc;
		private Job job;
		/// <summary>
		/// Replaced by the list SelectDocsInBook returns, which is given the current list so
		/// earlier choices carry over. Its count decides which backup path Accept takes and whether
		/// the user is asked about sending without documents.
		/// </summary>
		private List<string> docsToBackup = new List<string>();
		private readonly List<string> filesToBackup = new List<string>();
		/// <summary>
		/// Passed by ref so the selector can change it; only BackupWithID uses it, and
		/// BackupWithoutID is always given false.
		/// </summary>
		private bool backupAllIllustrations;
		private readonly TextBox uiEmailTextBox = new TextBox();
		private readonly TextBox uiDescriptionTextBox = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, Height = 160 };
		private readonly Label uiDocumentsLabel = new Label { AutoSize = true };
		private readonly Label uiFilesLabel = new Label { AutoSize = true };

		public ReportProblemForm(PABook book, PADocument doc, Job job) : base("Report a Problem", new Size(560, 330))
		{
			this.book = book;
			this.doc = doc;
			this.job = job;
			uiEmailTextBox.Text = RegistrationInfo.EmailAddress ?? "";
			AddRow("E-mail address:", uiEmailTextBox);
			AddRow("Description:", uiDescriptionTextBox);
			AddRow("Documents:", new Button { Text = "Add documents...", AutoSize = true }).Click +=
				(sender, e) => DebugUtilities.CatchClickExceptions(SelectDocuments);
			AddRow(null, uiDocumentsLabel);
			AddRow("Files:", new Button { Text = "Add files...", AutoSize = true }).Click +=
				(sender, e) => DebugUtilities.CatchClickExceptions(SelectFiles);
			AddRow(null, uiFilesLabel);
			OkButton.Text = "Send";
			ShowCounts();
		}

		private void ShowCounts()
		{
			uiDocumentsLabel.Text = string.Format(Localizer.Str("{0} documents have been included."), docsToBackup.Count);
			uiFilesLabel.Text = string.Format(Localizer.Str("{0} files have been included."), filesToBackup.Count);
		}

		/// <summary>Documents of the book of the open document (found now when the form had none).</summary>
		private void SelectDocuments()
		{
			// A form built without a book looks up the active document at click time, but only
			// while the application is running with at least one open document; otherwise the
			// click does nothing.
			if (book == null && IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
				ActiveCacheUtilities.GetActiveDocument(out doc, out book, out job);
			if (book == null)
				return;
			docsToBackup = IDUtilities.SelectDocsInBook(book, ref backupAllIllustrations, DocSelectorForm.DocSelectorModes.debugBackup, docsToBackup);
			ShowCounts();
		}

		private void SelectFiles()
		{
			using (var dialog = new OpenFileDialog { Multiselect = true, Title = Localizer.Str("Add files to the problem report") })
			{
				if (dialog.PAShowDialog() == DialogResult.OK)
					filesToBackup.AddRange(dialog.FileNames.Where(f => !filesToBackup.Contains(f)));
			}
			ShowCounts();
		}

		/// <summary>An e-mail address and a description are needed; a report without documents is sent only when the user agrees.</summary>
		private bool ValidateData()
		{
			if (!PtxUtils.StringUtils.IsValidEmail(uiEmailTextBox.Text))
				return Refuse("Please enter a valid email address", Localizer.Str("Please enter a valid email address"));
			if (uiDescriptionTextBox.Text == "")
				return Refuse("Please enter a description of the problem", Localizer.Str("Please enter a description of the problem"));
			const string noDocuments = "You have not added any documents. It is much easier to troubleshoot the problem when you include documents with your report. Do you want to continue?";
			// With documents chosen no question is asked; without them, only Yes lets the report
			// go ahead.
			return docsToBackup.Count > 0 ||
				UI.TestableMessageBox(noDocuments, Localizer.Str(noDocuments), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
		}

		protected override bool Accept()
		{
			// This runs before validation, so a refused Send also forgets the book, and the next
			// Add documents click looks it up again.
			if (docsToBackup.Count == 0)
			{
				book = null;
				doc = null;
				job = null;
			}
			if (!ValidateData())
				return false;
			ParatextUtilities.UpdateRegistrationEmailIfChanged(uiEmailTextBox.Text);
			// With a document the zip is named after the job and placed in its directory;
			// otherwise it is placed under the writable data directory.
			var zipFile = PtxUtils.PathUtils.GetCyclicFileName(doc == null ? Path.Combine(PathUtilities.WritableDataDirectory, "ReportFile")
				: Path.Combine(job.JobDirectory, job.JobName + "_Debug_Backup"), "zip");
			// An existing file of that name is removed first; File.Delete does nothing when the
			// file is absent.
			File.Delete(zipFile);
			var filesInZip = new List<string>();
			// A fresh random folder keeps summary.txt from colliding with an earlier report's
			// summary.
			var summaryDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(summaryDirectory);
			var summaryFile = Path.Combine(summaryDirectory, "summary.txt");
			var description = ProblemReporter.CreateStandardDetails(null, false, null, FeedbackType.Bug) +
				"      Application: " + Application.ProductName + " " + Application.ProductVersion + "\r\n" +
				"      PA path: " + PathUtilities.AppPath + "\r\n" +
				(PAGlobal.IDVersion == null ? "" : "      InDesign version: " + PAGlobal.IDVersion.FullReleaseNumber + " (" + PAGlobal.IDVersion.ReleaseName + ")\r\n") +
				"\r\nFull Description: " + uiDescriptionTextBox.Text;
			// Encoding.Unicode writes UTF-16 little-endian with a byte-order mark.
			File.WriteAllText(summaryFile, description, System.Text.Encoding.Unicode);
			var done = doc == null
				? DebugBackup.BackupWithoutID(ActiveCacheUtilities.LastActiveBookPath, ActiveCacheUtilities.LastActiveDocumentPath,
					ActiveCacheUtilities.LastActiveJobDirectory, zipFile, docsToBackup, filesToBackup.Concat(new[] { summaryFile }).ToList(), false, filesInZip)
				: DebugBackup.BackupWithID(book, doc, job, zipFile, docsToBackup, filesToBackup.Concat(new[] { summaryFile }).ToList(), backupAllIllustrations, filesInZip);
			// A failed zip is reported but does not stop the send; the summary is still attached,
			// and the zip only if it exists.
			if (!done)
				UI.TestableMessageBox("Problem creating zip file: " + zipFile, Localizer.Str("Problem creating zip file: ") + zipFile, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);

			// PadRight(121) keeps Substring(0, 120) from throwing on short text: a 30-character
			// description is padded, cut to 120 characters, has line breaks turned into spaces,
			// and Trim drops the padding.
			var subject = "Problem Report: " + uiDescriptionTextBox.Text.PadRight(121).Substring(0, 120).Replace("\n", " ").Replace("\r", " ").Trim();
			var attachments = new List<FeedbackAttachment> { new FeedbackAttachment(Path.GetFileName(summaryFile), File.ReadAllBytes(summaryFile)) };
			if (File.Exists(zipFile))
				attachments.Add(new FeedbackAttachment(Path.GetFileName(zipFile), File.ReadAllBytes(zipFile)));
			var report = new ParatextSupportFeedbackData("PAS", FeedbackType.Bug, subject, description, uiEmailTextBox.Text,
				"Publishing Assistant", false, attachments.ToArray());
			try
			{
				ProblemReporter.ReportProblem(report);
			}
			catch (CannotConnectException e)
			{
				PtxUtils.ErrorUtils.LogException(e);
				// An empty string is passed in place of the zip path when no zip exists.
				FeedbackManager.RequestManualSend(this, SupportAddress, File.Exists(zipFile) ? zipFile : "", report, "PA7");
			}
			// Send counts as done even when the report was handed over for a manual send.
			return true;
		}
	}
}
