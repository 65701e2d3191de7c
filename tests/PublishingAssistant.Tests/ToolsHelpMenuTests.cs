using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;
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
		/// <summary>Job NT in two columns (as a Bible's pages are; the augmented reality JSON reads both), Jonah with an illustration.</summary>
		[OneTimeSetUp]
		public void CreateJobDocuments()
		{
			UseNewProjectsFolder();
			var jonah = Path.Combine(Project.Directory, "32JONSMP.SFM");
			File.WriteAllText(jonah, File.ReadAllText(jonah).Replace("\\v 3 ", "\\fig A ship at sea|src=\"ship.jpg\" size=\"col\" ref=\"1:3\"\\fig*\n\\v 3 "));
			Directory.CreateDirectory(Path.Combine(Project.Directory, "figures"));
			using (var picture = new System.Drawing.Bitmap(300, 200))
				picture.Save(Path.Combine(Project.Directory, "figures", "ship.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg);
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Field<ComboBox>(form, "ppNumberOfColumns").SelectedItem = "2";
				CreateDocuments(form, "RUT JON");
			});
		}

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[SetUp]
		public void SetUp() => UI.TestSetup("", new List<string>());

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		[Test]
		public void IllustrationsAreResizedAndReported()
		{
			// The user clicks in Jonah's text and places its illustration (toolbar); with no illustration selected, Increase Size does nothing.
			InDesign.Document jonah = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.Name == "32JON.indd");
			PAGlobal.IDApp.ActiveDocument = jonah;
			jonah.Select(((InDesign.Page)jonah.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(f => f.Label.StartsWith("body")).InsertionPoints.FirstItem());
			Field<Button>(mainForm, "uiImportIllustrationsButton").PerformClick();
			ThrowIfFailed();
			var group = ((InDesign.Page)jonah.Pages.FirstItem()).Groups.Cast<InDesign.Group>().First(g => g.Label.StartsWith("fig"));
			var picture = (InDesign.PageItem)group.AllGraphics.FirstItem();
			Click(mainForm, "IncreaseSizeOfIllustration");
			Assert.That(picture.HorizontalScale, Is.EqualTo(100));

			// Selected, it grows by the job's 5 % and shrinks back.
			jonah.Select(group);
			Click(mainForm, "IncreaseSizeOfIllustration");
			Assert.That(picture.HorizontalScale, Is.EqualTo(105).Within(0.001));
			Click(mainForm, "DecreaseSizeOfIllustration");
			Assert.That(picture.VerticalScale, Is.EqualTo(100).Within(0.5));

			// The report lists it, with its file, size, caption and page.
			Click(mainForm, "CreateIllustrationReportToolStripMenuItem");
			var report = Directory.GetFiles(Path.GetDirectoryName(jonah.FullName), "IllustrationReport*.csv").Single();
			Assert.That(File.ReadAllLines(report), Does.Contain("\"32JON.indd\",\"\",\"ship.jpg\",\"col\",\" \",\"\",\"A ship at sea (1:3)\",\" 1:3\",\"3\",\"30\""));
		}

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
			// Continue waits for a name; the new template holds the job's specifications and Jonah's s1 made larger, the style
			// changes (Yes) exported to the job's current.txt.
			var jonah = PAGlobal.IDApp.ActiveDocument = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.Name == "32JON.indd");
			((InDesign.ParagraphStyle)jonah.ParagraphStyles["s1"]).PointSize = 14;
			Expect("yo", "style changes found in the open InDesign document", "Successfully created template");
			WhenShown<CreateTemplateForm>(form =>
			{
				Assert.That(Field<Button>(form, "ButtonContinue").Enabled, Is.False);
				Field<TextBox>(form, "TextBoxTemplateName").Text = "NT layout";
				Field<CheckBox>(form, "CheckBoxUseCurrent").Checked = true;
				Field<Button>(form, "ButtonContinue").PerformClick();
			});
			Click(mainForm, "uiCreateTemplateToolStripMenuItem");
			ThrowIfFailed();
			var template = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, "NT layout.isty");
			Assert.That(File.ReadAllText(template), Does.Contain("ppNumberOfColumns=2"));

			// The job set to the template makes its documents with the template's styles.
			WithJobSpecificationsForm(form =>
			{
				Field<ListBox>(form, "uiTemplatesListBox").Text = "NT layout.isty";
				Field<Button>(form, "uiApplyTemplateButton").PerformClick();
				CreateDocuments(form, "RUT JON");
			});
			jonah = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.Name == "32JON.indd");
			Assert.That(((InDesign.ParagraphStyle)jonah.ParagraphStyles["s1"]).PointSize, Is.EqualTo(14));

			// Made as a bundle, only the .tb stays in the folder; a second job set to it makes its documents with its styles.
			Expect("yo", "style changes found in the open InDesign document", "Successfully created template");
			Action makeBundle = () =>
			{
				WhenShown<CreateTemplateForm>(form =>
				{
					Field<TextBox>(form, "TextBoxTemplateName").Text = "NT bundle";
					Field<RadioButton>(form, "RadioButtonTemplateBundle").Checked = true;
					Field<CheckBox>(form, "CheckBoxUseCurrent").Checked = true;
					Field<Button>(form, "ButtonContinue").PerformClick();
				});
				Click(mainForm, "uiCreateTemplateToolStripMenuItem");
				ThrowIfFailed();
			};
			makeBundle();
			Assert.That(Directory.GetFiles(PathUtilities.StylesAndTemplatesDirectory, "NT bundle*").Select(Path.GetFileName), Is.EqualTo(new[] { "NT bundle.tb" }));
			WithJobSpecificationsForm(form =>
			{
				Expect("n", "use the existing settings");
				CreateJob(form, "OT");
				Field<ListBox>(form, "uiTemplatesListBox").Text = "NT bundle.tb";
				Field<Button>(form, "uiApplyTemplateButton").PerformClick();
				CreateDocuments(form, "RUT JON");
			});
			jonah = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.FullName.EndsWith(Path.Combine("OT", "32JON.indd")));
			Assert.That(((InDesign.ParagraphStyle)jonah.ParagraphStyles["s1"]).PointSize, Is.EqualTo(14));

			// Made again from NT with s1 at 16, the bundle applied to OT again asks before overwriting OT's files.
			jonah = PAGlobal.IDApp.ActiveDocument = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.FullName.EndsWith(Path.Combine("NT", "32JON.indd")));
			((InDesign.ParagraphStyle)jonah.ParagraphStyles["s1"]).PointSize = 16;
			Expect("yoo", "style changes found in the open InDesign document", "already exists", "Successfully created template");
			makeBundle();
			WithJobSpecificationsForm(form =>
			{
				Field<ComboBox>(form, "ppJobName").SelectedItem = "OT";
				Field<ListBox>(form, "uiTemplatesListBox").Text = "NT bundle.tb";
				Expect("nnn", "It appears that the template bundle has been modified since the last time you used it", "not again", "save your Job Specification changes");
				Field<Button>(form, "uiApplyTemplateButton").PerformClick();
				Assert.That(UI.DisplayedMessage, Does.Contain("It appears that the template bundle has been modified"));
			});
		}

		[Test]
		public void ADamagedDocumentIsRepaired()
		{
			InDesign.Document jonah = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.Name == "32JON.indd");
			PAGlobal.IDApp.ActiveDocument = jonah;
			var body = ((InDesign.Page)jonah.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(frame => frame.Label.StartsWith("body")).ParentStory;
			var text = (string)body.Contents;

			// The numbers of the first verse's entry damaged: No leaves them, Yes numbers the entries in story order again.
			var entry = (InDesign.Text)((InDesign.HiddenText)body.HiddenTexts.FirstItem()).Texts.FirstItem();
			entry.Contents = Regex.Replace((string)entry.Contents, "^000000:000001", "000007:000009");
			Expect("n", "Do you wish to renumber the conditional text");
			Click(mainForm, "uiRenumberConditionalTextToolStripMenuItem");
			Assert.That(entry.Contents, Does.StartWith("000007:000009:"));
			Expect("y", "Do you wish to renumber the conditional text");
			Click(mainForm, "uiRenumberConditionalTextToolStripMenuItem");
			Assert.That(entry.Contents, Does.StartWith("000000:000001:"));

			// An illustration's frame the user marked as checked ("ok") is unmarked.
			var illustration = ((InDesign.Page)jonah.Pages.FirstItem()).Rectangles.Add();
			illustration.Label = "ok";
			Click(mainForm, "ResetIllustrationTagsToolStripMenuItem");
			Assert.That(illustration.Label, Is.Empty);

			// The font catalog is built again (the program's test mode does not start it, so it stays empty).
			Click(mainForm, "uiRebuildFontCatalogToolStripMenuItem");
			Click(mainForm, "uiQuickRebuildFontCatalogToolStripMenuItem");

			// Salvaged: saved through its markup (IDML) and opened again from its file, with its text.
			Click(mainForm, "uiSalvageDocumentToolStripMenuItem");
			var salvaged = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().Single(document => document.Name == "32JON.indd");
			Assert.That(salvaged, Is.Not.EqualTo(jonah));
			Assert.That(((InDesign.Page)salvaged.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(frame => frame.Label.StartsWith("body")).ParentStory.Contents, Is.EqualTo(text));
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
			var story = ((InDesign.Page)doc.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(frame => frame.Label.StartsWith("intro")).ParentStory;
			doc.Select(story.InsertionPoints.LastItem());
			ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument document, out PABook book);
			using (var form = new TableOfContentsForm(IDUtilities.GetSelectedInsertionPoint(doc), document, book))
			{
				form.Show();
				// The same field in two boxes is refused, and the form stays in view.
				var second = Field<ComboBox>(form, "uiSecondComboBox");
				second.SelectedIndex = Field<ComboBox>(form, "uiFirstComboBox").SelectedIndex + 1;
				Expect("o", "Duplicate codes are not allowed");
				Field<Button>(form, "uiEditDataButton").PerformClick();
				Assert.That(form.Visible, Is.True);
				second.SelectedIndex = 0;
				WhenShown<TableOfContentsDataForm>(data =>
				{
					var rows = ((DataTable)Field<DataGridView>(data, "dataGridView").DataSource).Rows;
					rows[0]["Long Name"] = "Ruth, a story";
					Field<Button>(data, "uiOKButton").PerformClick();
				});
				Field<Button>(form, "uiEditDataButton").PerformClick();
			}

			// Inserted where the user clicked (the end of the introduction), one line per book of the job (the columns chosen in the form),
			// with the page where the book starts in the job's book (Jonah after Ruth's two pages).
			UI.InputBoxResponses = new[] { "Long Name", "Abbreviation", "None" };
			Click(mainForm, "uiInsertReplaceTableOfContentsToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(story.Contents, Does.Contain("Ruth, a story\tRu\t1\r").And.Contain("The Book of Jonah\tJon\t3\r"));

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
			Assert.That(story.Contents, Does.Contain("Jonah\t3\r").And.Not.Contain("Jonah\t9"));
		}

		[Test]
		public void APrintOnDemandBundleIsPrepared()
		{
			// Without its PDFs and cover image it is refused; with them the job's documents (saved first), the files and a backup are gathered.
			var job = ActiveCacheUtilities.ActiveJob ?? throw new InvalidOperationException();
			foreach (InDesign.Document document in PAGlobal.IDApp.Documents)
				document.Save();
			var files = new[] { "inside.pdf", "cover.pdf", "cover.jpg" }.Select(name => Path.Combine(job.JobDirectory, name)).ToArray();
			WhenShown<SubmitPODJobForm>(form =>
			{
				Expect("o", "Please choose the inside and cover PDF files and the cover image");
				Field<Button>(form, "OkButton").PerformClick();
				Assert.That(form.Visible);
				foreach (var file in files)
					File.WriteAllText(file, file);
				Field<TextBox>(form, "uiInsidePdfTextBox").Text = files[0];
				Field<TextBox>(form, "uiCoverPdfTextBox").Text = files[1];
				Field<TextBox>(form, "uiCoverImageTextBox").Text = files[2];
				Expect("o", "The print-on-demand submission is prepared");
				Field<Button>(form, "OkButton").PerformClick();
			});
			Click(mainForm, "PrepareAndSubmitPODBundleToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(Directory.GetFiles(Path.Combine(job.JobDirectory, "POD_NT")).Select(Path.GetFileName),
				Is.SupersetOf(new[] { "08RUT.indd", "32JON.indd", "inside.pdf", "cover.pdf", "cover.jpg", "NT_Backup.zip", "PODSpecs.xml" }));
			// Each document of the job is an inside entry of the submission.
			var submission = PublishingAssistant.Archiving.Submission.DeserializeSubmission(Path.Combine(job.JobDirectory, "POD_NT", "PODSpecs.xml"));
			Assert.That(submission.GetContentsByType(SubmissionContentTypeEnum.Inside).Select(content => content.RelativeFileName), Is.EqualTo(new[] { "08RUT.indd", "32JON.indd" }));
			// The backup closes the saved documents it took: they are opened again, as the user would.
			foreach (var book in new[] { "08RUT", "32JON" })
				PAGlobal.IDApp.Open(Path.Combine(job.JobDirectory, book + ".indd"));
		}

		[Test]
		public void PagesAreReflectedAndVersesMarked()
		{
			InDesign.Document jonah = PAGlobal.IDApp.Documents.Cast<InDesign.Document>().First(document => document.Name == "32JON.indd");
			PAGlobal.IDApp.ActiveDocument = jonah;
			var path = jonah.FullName;

			// Each page's frames mirrored across the page (their width kept); reflected again, they are back.
			var frame = ((InDesign.Page)jonah.Pages.FirstItem()).TextFrames.Cast<InDesign.TextFrame>().First(f => f.Label.StartsWith("body"));
			var before = ((object[])frame.GeometricBounds).Cast<double>().ToArray();
			Click(mainForm, "uiReflectPagesInDocumentToolStripMenuItem");
			var reflected = ((object[])frame.GeometricBounds).Cast<double>().ToArray();
			Assert.That(reflected[1], Is.Not.EqualTo(before[1]).Within(1));
			Assert.That(reflected[3] - reflected[1], Is.EqualTo(before[3] - before[1]).Within(0.001));
			Click(mainForm, "uiReflectPagesInDocumentToolStripMenuItem");
			Assert.That(frame.GeometricBounds, Is.EqualTo(before).Within(0.001));

			// Each verse's number as ruby over its first letter, in the Chinese numerals' number script.
			Click(mainForm, "uiExperimentalRubyToolStripMenuItem");
			var rubies = jonah.Stories.Cast<InDesign.Story>().SelectMany(story => story.Characters.Cast<InDesign.Character>()).Where(c => c.RubyFlag).Select(c => c.RubyString);
			Assert.That(rubies, Is.EqualTo(new[] { "一", "二", "三", "一" }));

			// The augmented reality JSON beside each document: the verses of each column on its pages.
			Click(mainForm, "ProduceAugmentedRealityJSONToolStripMenuItem");
			ThrowIfFailed();
			var json = JObject.Parse(File.ReadAllText(Path.ChangeExtension(path, "json")));
			Assert.That(json.SelectTokens("pages[0].squares[*].book").Select(book => (string)book), Is.EqualTo(new[] { "JON" }));
			Assert.That(File.Exists(path.Replace("32JON.indd", "08RUT.json")));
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

		[Test]
		public void ToolsOfOtherJobTypesAreRefused()
		{
			// The Library Manager is for custom layout (study Bible) jobs, the white space report for diglot jobs:
			// the Library Manager says so, and on opening, the Tools menu disables both for job NT.
			Expect("o", "Function available for Custom Layout jobs only");
			Click(mainForm, "LibraryManagerToolStripMenuItem");
			ThrowIfFailed();
			Field<Button>(mainForm, "uiMenuButton").PerformClick();
			Field<ToolStripMenuItem>(mainForm, "ToolsToolStripMenuItem").ShowDropDown();
			Field<ContextMenuStrip>(mainForm, "uiMenuStrip").Close();
			Assert.That(new[] { "CreateDiglotWhiteSpaceReportToolStripMenuItem", "LibraryManagerToolStripMenuItem" }.Select(item => Field<ToolStripMenuItem>(mainForm, item).Enabled), Is.All.False);
			Assert.That(Field<ToolStripMenuItem>(mainForm, "CreateIllustrationReportToolStripMenuItem").Enabled);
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

	/// <summary>Tools › Diglot White Space Report on a diglot job (two projects' texts side by side), made by Create Documents.</summary>
	[TestFixture]
	public class DiglotToolsTests : ProgramFixture
	{
		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[Test]
		public void WhiteSpaceOfADiglotJobIsReported()
		{
			// A second project (the sample's books under another name, each verse's words said five times: Ruth's runs onto
			// a second page) with its job NT (no optical margin alignment), and a diglot job DG of the sample project on it: its
			// secondary text made (Diglot > Create Secondary), then its documents.
			UseNewProjectsFolder();
			var second = Path.Combine(projectsFolder, "SM2");
			CopyFolder(Path.Combine(SampleProjectsFolder(), ProjectName), second);
			foreach (var book in Directory.GetFiles(second, "*SMP.SFM"))
			{
				File.WriteAllText(book.Replace("SMP.SFM", "SM2.SFM"), Regex.Replace(File.ReadAllText(book), @"(\\v \d+ )([^\\\r\n]*)", "$1$2 $2 $2 $2 $2"));
				File.Delete(book);
			}
			var settings = Path.Combine(second, "Settings.xml");
			File.WriteAllText(settings, File.ReadAllText(settings).Replace("SMP", "SM2").Replace("a</Guid>", "b</Guid>"));
			Paratext.Data.ScrTextCollection.Initialize(projectsFolder, false);
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT", "SM2");
				Field<CheckBox>(form, "ppOMA").Checked = false;
				Expect("y", "save your Job Specification changes");
				CreateJob(form, "DG");
				Field<CheckBox>(form, "ppDiglot").Checked = true;
				var project = Field<ComboBox>(form, "ppDiglotSecondaryProject");
				project.SelectedItem = project.Items.Cast<object>().First(p => p.ToString().StartsWith("SM2", StringComparison.Ordinal));
				Field<ComboBox>(form, "ppDiglotSecondaryProjectJob").SelectedItem = "NT";
				UI.InputBoxResponse = "RUT JON";
				Field<Button>(form, "buttonBooks").PerformClick();
				Field<TabControl>(form, "tabControlJobSpecifications").SelectedTab = Field<TabPage>(form, "tabPageDiglot");
				Expect("yo", "font does not seem to be available", "has no defaults");
				Field<Button>(form, "buttonCreateSecondaryTaggedText").PerformClick();
				// The confirmation before Create Documents (which the program's test mode skips) starts with "just create tagged text" unchecked.
				PAGlobal.JustCreateTaggedTextFiles = false;
				CreateDocuments(form, "RUT JON");
			});
			// On each page the primary body and note frames stand in the primary column, left of the secondary column where the
			// secondary ones stand; the hidden fields are hidden. The primary text has the optical margin alignment DG asks for,
			// the secondary text none, as its job NT asks.
			foreach (var document in ((InDesign.Application)PAGlobal.IDApp).Documents.Cast<InDesign.Document>())
			{
				var firstPage = document.Pages.Cast<InDesign.Page>().First().TextFrames.Cast<InDesign.TextFrame>().ToList();
				Assert.That(new[] { "body", "body_DiglotSecondaryText" }.Select(label => firstPage.First(frame => frame.Label == label).ParentStory.StoryPreferences.OpticalMarginAlignment),
					Is.EqualTo(new[] { true, false }), document.Name);
				foreach (InDesign.Page page in document.Pages)
				{
					var left = page.TextFrames.Cast<InDesign.TextFrame>().ToDictionary(frame => frame.Label.TrimEnd(page.Name.ToCharArray()), frame => (double)((object[])frame.GeometricBounds)[1]);
					Assert.That(new[] { left["noteDGPrimary"], left["noteDGSecondary"] }, Is.EqualTo(new[] { left["body"], left["body_DiglotSecondaryText"] }), page.Name);
					Assert.That(left["body"], Is.LessThan(left["body_DiglotSecondaryText"]), page.Name);
				}
				Assert.That(document.Stories.Cast<InDesign.Story>().Select(story => story.Contents.ToString()), Has.None.Contains(":Field:"));
			}

			// Ruth chosen (the program's test mode takes the answer; the illustrations' question answered too), the report compares the two texts' share of the column on its pages.
			UI.InputBoxResponse = Path.Combine(projectsFolder, ProjectName, "PA7", "DG", "08RUT.indd");
			string report = null;
			WhenShown<DiglotWhitespaceReportForm>(form =>
			{
				report = Field<TextBox>(form, "uiStatsTextBox").Text;
				form.Close();
			});
			Expect("n", "backup illustrations");
			Click(mainForm, "CreateDiglotWhiteSpaceReportToolStripMenuItem");
			Assert.That(report, Does.Contain("Total analyzed InDesign pages = 2").And.Contain("Secondary Text Statistics:"));

			// Add Page on Ruth's last page adds a diglot page: both bodies threaded on from the page before, with its note frames.
			var ruth = ((InDesign.Application)PAGlobal.IDApp).Documents.Cast<InDesign.Document>().Single(d => d.Name == "08RUT.indd");
			((InDesign.Application)PAGlobal.IDApp).ActiveDocument = ruth;
			var last = (InDesign.Page)ruth.Pages[ruth.Pages.Count];
			last.Select();
			Field<Button>(mainForm, "uiAddPageButton").PerformClick();
			ThrowIfFailed();
			var added = ((InDesign.Page)ruth.Pages[ruth.Pages.Count]).TextFrames.Cast<InDesign.TextFrame>().ToList();
			Assert.That(new[] { "body", "body_DiglotSecondaryText" }.Select(label => ((InDesign.TextFrame)added.Single(frame => frame.Label == label).PreviousTextFrame).ParentPage.Name),
				Is.EqualTo(new[] { last.Name, last.Name }));
			Assert.That(added.Select(frame => frame.Label), Has.Some.StartsWith("noteDGPrimary").And.Some.StartsWith("noteDGSecondary"));
		}
	}
}
