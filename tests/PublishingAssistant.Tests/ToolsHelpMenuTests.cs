using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using PublishingAssistant.Documents;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The main form's Tools and Help › Advanced menu items on an open job document: job NT of the
	/// sample project, its books Ruth and Jonah made into documents, open in the InDesign stand-in.
	/// </summary>
	[TestFixture]
	public class ToolsHelpMenuTests : ProgramFixture
	{
		[OneTimeSetUp]
		public void CreateJobDocuments() => CreateJobWithDocuments();

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[SetUp]
		public void SetUp() => UI.TestSetup("", new List<string>());

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		[Test]
		public void JobSettingsAreSavedAndReadBack()
		{
			// A minimum word spacing above the maximum is refused and the form stays open; the corrected limits are saved.
			WhenShown<JobSettingsForm>(form =>
			{
				form.txtMinIW.Text = "130";
				Expect("o", "Minimum Inter-Word Adjustment must be less than Maximum");
				form.cmdOK.PerformClick();
				Assert.That(form.DialogResult, Is.EqualTo(DialogResult.None));
				// The limits cover the specifications' spacing (word 90-125 %, letter -5-5 %, glyph 97-103 %).
				form.txtMinIW.Text = "70";
				form.txtMaxIW.Text = "130";
				form.txtMinIC.Text = "-5";
				form.txtMaxIC.Text = "5";
				form.chkAllowGS.Checked = false;
				form.cmdOK.PerformClick();
			});
			Click(mainForm, "JobSettingsandAdjustmentOverridesToolStripMenuItem");
			ThrowIfFailed();
			string[] shown = null;
			WhenShown<JobSettingsForm>(form => shown = new[] { form.txtMinIW.Text, form.txtMaxIW.Text });
			Click(mainForm, "JobSettingsandAdjustmentOverridesToolStripMenuItem");
			Assert.That(shown, Is.EqualTo(new[] { "70 %", "130 %" }));
			Assert.That(File.ReadAllText(Path.Combine(ActiveCacheUtilities.ActiveJob.JobDirectory, "AdjustmentProps.ini")), Does.Contain("MaxInterWord=130"));
		}

		[Test]
		public void ATemplateIsCreatedFromTheJobsConfiguration()
		{
			// Continue waits for a name; the new template holds the job's specifications.
			Expect("no", "style changes found in the open InDesign document", "Successfully created template");
			WhenShown<CreateTemplateForm>(form =>
			{
				Assert.That(Field<Button>(form, "ButtonContinue").Enabled, Is.False);
				Field<TextBox>(form, "TextBoxTemplateName").Text = "NT layout";
				Field<Button>(form, "ButtonContinue").PerformClick();
			});
			Click(mainForm, "uiCreateTemplateToolStripMenuItem");
			ThrowIfFailed();
			var template = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, "NT layout.isty");
			Assert.That(File.ReadAllText(template), Does.Contain("ppNumberOfColumns=1"));
		}

		[Test]
		public void ATableOfContentsIsInsertedReplacedAndUpdated()
		{
			// Nothing clicked in the text: refused.
			InDesign.Document doc = PAGlobal.IDApp.ActiveDocument;
			Expect("o", "click in the text before using this command");
			Click(mainForm, "uiInsertReplaceTableOfContentsToolStripMenuItem");
			ThrowIfFailed();

			// The user's own long name for Ruth, given in the form's Edit Data (TableOfContentsDataForm; the menu shows the form outside the program's test mode).
			var story = ((InDesign.Page)doc.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(frame => frame.Label == "intro").ParentStory;
			doc.Select(story.InsertionPoints.LastItem());
			ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument document, out PABook book);
			using (var form = new TableOfContentsForm(IDUtilities.GetSelectedInsertionPoint(doc), document, book))
			{
				form.Show();
				WhenShown<TableOfContentsDataForm>(data =>
				{
					var rows = ((DataTable)Field<DataGridView>(data, "dataGridView").DataSource).Rows;
					rows[0]["Long Name"] = "Ruth, a story";
					Field<Button>(data, "uiOKButton").PerformClick();
				});
				Field<Button>(form, "uiEditDataButton").PerformClick();
			}

			// Inserted where the user clicked (the end of the introduction), one line per book of the job (the columns chosen in the form).
			UI.InputBoxResponses = new[] { "Long Name", "Abbreviation", "None" };
			Click(mainForm, "uiInsertReplaceTableOfContentsToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(story.Contents, Does.Contain("Ruth, a story\tRu\t1\r").And.Contain("The Book of Jonah\tJon\t1\r"));

			// Replaced with other columns.
			Expect("y", "already a table of contents in this document");
			UI.InputBoxResponses = new[] { "Short Name", "None", "None" };
			Click(mainForm, "uiInsertReplaceTableOfContentsToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(story.Contents, Does.Contain("Ruth\t1\r").And.Not.Contain("The Book of Ruth"));

			// A page number the user changed is put right.
			var jonah = story.Paragraphs.Cast<InDesign.Paragraph>().Last(paragraph => paragraph.Contents.ToString().Contains("Jonah\t"));
			((InDesign.Character)jonah.Characters[-2]).Contents = "9";
			Click(mainForm, "uiUpdateTableOfContentsToolStripMenuItem");
			Assert.That(story.Contents, Does.Contain("Jonah\t1\r").And.Not.Contain("Jonah\t9"));
		}

		[Test]
		public void TheReleaseThatSavedTheJobsFilesIsReported()
		{
			// Cancelled: nothing is reported. The job's document and book, saved by the InDesign 2024 stand-in, tell that release.
			ChooseFile(null);
			Click(mainForm, "DetermineInDesignFileVersionToolStripMenuItem");
			Assert.That(UI.DisplayedMessage, Is.Empty);
			foreach (var file in new[] { PAGlobal.IDApp.ActiveDocument.FullName, PAGlobal.IDApp.ActiveBook.FullName })
			{
				ChooseFile(file);
				Expect("o", "File Version = ID 2024 (v 19)");
				Click(mainForm, "DetermineInDesignFileVersionToolStripMenuItem");
			}
		}

		[Test]
		public void DocumentMetadataIsEdited()
		{
			// The warning answered Cancel: nothing is edited.
			Expect("c", "Editing the metadata of a document can seriously damage the document");
			Click(mainForm, "UserEditDocumentMetadataToolStripMenuItem");
			ThrowIfFailed();

			// Jonah's default header changed, saved on choosing other documents (Ruth), Ruth's changed and saved on OK.
			Expect("oyoy", "Editing the metadata", "Save these changes?", "backup illustrations", "Save these changes?");
			InDesign.Document jonah = PAGlobal.IDApp.ActiveDocument;
			var ruth = jonah.FullName.Replace("32JON", "08RUT");
			UI.InputBoxResponse = ruth;
			WhenShown<UserEditDocMetadataForm>(form =>
			{
				var property = Field<ComboBox>(form, "propertyComboBox");
				property.SelectedItem = nameof(MtData.mtDefaultHeader);
				var rows = ((DataTable)Field<DataGridView>(form, "dataGridView").DataSource).Rows;
				rows[0]["New Value"] = "Jonah the Prophet";
				Field<Button>(form, "selectDocumentsButton").PerformClick();
				rows = ((DataTable)Field<DataGridView>(form, "dataGridView").DataSource).Rows;
				rows[0]["New Value"] = "Ruth of Moab";
				Field<Button>(form, "ButtonOK").PerformClick();
			});
			Click(mainForm, "UserEditDocumentMetadataToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(DocumentMetadata.Metadata(jonah)[MtData.mtDefaultHeader], Is.EqualTo("Jonah the Prophet"));
			Assert.That(DocumentMetadata.Metadata((InDesign.Document)PAGlobal.IDApp.Open(ruth))[MtData.mtDefaultHeader], Is.EqualTo("Ruth of Moab"));

			// The supporters' editing of every item, on the active document.
			WhenShown<AdvancedEditDocumentMetadataForm>(form =>
			{
				var row = Field<DataGridView>(form, "uiMetadataGrid").Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == nameof(MtData.mtDefaultHeader));
				row.Cells[2].Value = "Ruth";
				Field<Button>(form, "OkButton").PerformClick();
			});
			Click(mainForm, "uiAdvancedEditDocumentMetadataToolStripMenuItem");
			Assert.That(DocumentMetadata.Metadata(PAGlobal.IDApp.ActiveDocument)[MtData.mtDefaultHeader], Is.EqualTo("Ruth"));
		}

		/// <summary>Opens the file in the next file dialog (the system's), or cancels it when null.</summary>
		private static void ChooseFile(string path)
		{
			// Mono's file dialog starts in the desktop folder and refuses to open while it is missing (a machine without a desktop).
			Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.GetTempPath());
			var timer = new Timer { Interval = 50 };
			timer.Tick += (sender, e) =>
			{
				var dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(form => form.Visible && form.Text == "Select InDesign File");
				if (dialog == null)
					return;
				timer.Dispose();
				if (path != null)
					dialog.Controls.OfType<ComboBox>().First(box => box.Text == "").Text = path;
				dialog.Controls.OfType<Button>().First(button => button.Text == (path == null ? "Cancel" : "Open")).PerformClick();
			};
			timer.Start();
		}
	}
}
