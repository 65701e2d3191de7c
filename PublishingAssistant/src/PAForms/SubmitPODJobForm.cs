using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Archiving;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Prepares a print-on-demand submission of the job of the open document (Tools menu): the
	/// book's documents (inside), the inside and cover PDFs and the cover image the user gives, and
	/// a backup of the job, gathered with their sizes and checksums in the job's POD_name folder
	/// and described in its PODSpecs.xml. A submission whose pages do not fit a printer's size can
	/// be made compliant (ForceComplianceForm). Sending it to the print service goes through the
	/// Digital Bible Library, which this program cannot reach from here; the user is told so.
	/// </summary>
	public class SubmitPODJobForm : SimpleDialogForm
	{
		private readonly Job job;
		private readonly PABook book;
		private readonly PADocument doc;
		private readonly TextBox uiNameTextBox = new TextBox();
		private readonly TextBox uiInsidePdfTextBox = new TextBox();
		private readonly TextBox uiCoverPdfTextBox = new TextBox();
		private readonly TextBox uiCoverImageTextBox = new TextBox();

		private SubmitPODJobForm(Job job, PABook book, PADocument doc) : base("Prepare and Submit POD Bundle", new Size(560, 210))
		{
			this.job = job;
			this.book = book;
			this.doc = doc;
			uiNameTextBox.Text = job.JobName;
			AddRow("Submission name:", uiNameTextBox);
			AddFileRow("Inside PDF:", uiInsidePdfTextBox, "PDF (*.pdf)|*.pdf");
			AddFileRow("Cover PDF:", uiCoverPdfTextBox, "PDF (*.pdf)|*.pdf");
			AddFileRow("Cover image:", uiCoverImageTextBox, "JPEG (*.jpg)|*.jpg");
			OkButton.Text = "Prepare";
		}

		/// <summary>The Tools menu's command (modifier keys and options as the page tools pass them; none is used).</summary>
		public static object PrepareAndSubmit(bool shiftKey = false, bool controlKey = false, bool altKey = false, OperationOptions options = null)
		{
			if (!ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job))
				return null;
			return Prepare(job, book, doc);
		}

		/// <summary>The form on the job of the given document (the VB program hands in its own active document's).</summary>
		public static object Prepare(Job job, PABook book, PADocument doc)
		{
			using (var form = new SubmitPODJobForm(job, book, doc))
			{
				UI.SubmitPODJobFormHook = form;
				form.PAShowDialog();
				UI.SubmitPODJobFormHook = null;
			}
			return null;
		}

		private void AddFileRow(string label, TextBox textBox, string filter)
		{
			var panel = new TableLayoutPanel { ColumnCount = 2, AutoSize = true };
			panel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
			panel.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
			textBox.Dock = DockStyle.Fill;
			var browse = new Button { Text = "...", AutoSize = true };
			browse.Click += (sender, e) => DebugUtilities.CatchClickExceptions(() =>
			{
				using (var dialog = new OpenFileDialog { Filter = filter, CheckFileExists = true })
					if (dialog.PAShowDialog() == DialogResult.OK)
						textBox.Text = dialog.FileName;
			});
			panel.Controls.Add(textBox);
			panel.Controls.Add(browse);
			AddRow(label, panel);
		}

		protected override bool Accept()
		{
			var name = uiNameTextBox.Text.Trim();
			if (name.Length == 0 || name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
				return Refuse("Please give the submission a name that can be a folder name.",
					Localizer.Str("Please give the submission a name that can be a folder name."));
			var files = new[] { uiInsidePdfTextBox.Text, uiCoverPdfTextBox.Text, uiCoverImageTextBox.Text };
			if (files.Any(f => !File.Exists(f)))
				return Refuse("Please choose the inside and cover PDF files and the cover image.",
					Localizer.Str("Please choose the inside and cover PDF files and the cover image."));

			// In the job's folder (a VB job's is its project's InDesign folder's)
			var submission = new Submission(Path.Combine(job.JobDirectory, PathUtilities.POD_SUBMISSION_DIRECTORY_PREFIX + name), job);
			var order = 0;
			foreach (var document in book.IdBook.BookContents.IDToList<InDesign.BookContent>().Select(content => content.FullName))
			{
				var content = AddFile(submission, document, SubmissionContentTypeEnum.Inside, order++);
				var fileName = Path.GetFileName(document);
				content.BookId = fileName.Length >= 5 ? fileName.Substring(2, 3) : "";
			}
			AddFile(submission, files[0], SubmissionContentTypeEnum.InsidePDF, 0);
			AddFile(submission, files[1], SubmissionContentTypeEnum.CoverPDF, 0);
			AddFile(submission, files[2], SubmissionContentTypeEnum.CoverJPG, 0);
			var backup = Path.Combine(submission.BasePath, job.JobName + "_Backup.zip");
			File.Delete(backup);
			var allDocuments = book.IdBook.BookContents.IDToList<InDesign.BookContent>().ConvertAll(content => content.FullName);
			DebugBackup.BackupWithID(book, doc, job, backup, allDocuments, new List<string>(), true, new List<string>());
			if (File.Exists(backup))
				AddFile(submission, backup, SubmissionContentTypeEnum.Backup, 0);
			if (!submission.IsCompliant)
				using (var compliance = new ForceComplianceForm(submission))
					submission.ForceCompliance = compliance.PAShowDialog(this) == DialogResult.OK;
			submission.SerializeSubmission();

			var message = $"The print-on-demand submission is prepared in {submission.BasePath}. " +
				"Submitting it to the print service needs the Digital Bible Library, which cannot be reached from here.";
			UI.TestableMessageBox(message, string.Format(Localizer.Str("The print-on-demand submission is prepared in {0}. " +
				"Submitting it to the print service needs the Digital Bible Library, which cannot be reached from here."), submission.BasePath),
				Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
			return true;
		}

		/// <summary>The file copied into the submission's folder (when it is not there), as a content of the type.</summary>
		private static SubmissionContent AddFile(Submission submission, string path, SubmissionContentTypeEnum type, int order)
		{
			var target = Path.Combine(submission.BasePath, Path.GetFileName(path));
			if (!string.Equals(Path.GetFullPath(path), Path.GetFullPath(target), System.StringComparison.OrdinalIgnoreCase))
				File.Copy(path, target, true);
			var content = new SubmissionContent
			{
				RelativeFileName = Path.GetFileName(path), ContentType = type, Order = order,
				Size = new FileInfo(target).Length, MD5 = FileUtils.CalculateFileMD5(target)
			};
			submission.AddContent(content);
			return content;
		}
	}
}
