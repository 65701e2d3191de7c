using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using Paratext.Data.Users;
using PublishingAssistant.PAForms;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The job specifications form as the program opens it (File > Open / Edit Job... of the main
	/// form, for a registered user, in the program's own test mode), and the jobs run from it, on a
	/// copy of the sample projects.
	/// </summary>
	[TestFixture]
	public class JobSpecificationsFormTests : ProgramFixture
	{
		/// <summary>
		/// Most tests create a job named NT, so each one needs its own folder to avoid finding the
		/// last test's job.
		/// </summary>
		[SetUp]
		public void SetUp() => UseNewProjectsFolder();

		/// <summary>
		/// NUnit runs this after a failed test as well, so a failed test leaves no job folder
		/// behind.
		/// </summary>
		[TearDown]
		public void TearDown() => RemoveProjectsFolder();

		#region Jobs of the form
		[Test]
		public void FileMenuOpensTheFormOnTheSampleProjects()
		{
			WithJobSpecificationsForm(form =>
			{
				var projects = Field<ComboBox>(form, "ppPtwProject");
				// StartsWith rather than equality, so a list item that shows more than the bare
				// project name still matches.
				Assert.That(projects.Items.Cast<object>().Select(p => p.ToString()), Has.Some.StartsWith(ProjectName));
				Assert.That(Field<ComboBox>(form, "ppIDVersion").Items.Count, Is.GreaterThan(0));
			});
		}

		[Test]
		public void NewJobGetsItsFolderAndSpecifications()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Contain("NT"));
			});

			string jobDirectory = PathUtilities.GetJobDirectory(Project, "NT");
			Assert.That(Directory.Exists(PathUtilities.GetImportDirectory(jobDirectory)), "import folder");
			Assert.That(new JobSpecs("NT", Project).GetValue("ppJobName"), Is.EqualTo("NT"));
			// In this setup a new job is given the ID2024 release, written as that version's
			// release name.
			Assert.That(new JobSpecs("NT", Project).GetValue("ppIDVersion"), Is.EqualTo(new IDApplicationVersion(IDReleases.ID2024).ReleaseName));
		}

		[Test]
		public void EditedSpecificationsAreSavedAndReadBackOnTheNextOpen()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				// SetValue enters the text as a user would, and the unit typed ("15 mm") is what
				// the file is expected to keep.
				Field<MeasurementTextBox>(form, "ppMarginTop").SetValue("15 mm");
				Field<CheckBox>(form, "ppHasFooter").Checked = true;
				// Saving from the form's own menu writes the value before the form closes, so the
				// assert below can read it from the file.
				Click(form, "saveToolStripMenuItem");
			});
			Assert.That(new JobSpecs("NT", Project).GetValue("ppMarginTop"), Is.EqualTo("15 mm"));

			WithJobSpecificationsForm(form =>
			{
				// A second open of the form lands on the last job used, with the saved values
				// loaded into its fields.
				Assert.That(Field<ComboBox>(form, "ppJobName").Text, Is.EqualTo("NT"), "the last job opens again");
				Assert.That(Field<MeasurementTextBox>(form, "ppMarginTop").Text, Is.EqualTo("15 mm"));
				Assert.That(Field<CheckBox>(form, "ppHasFooter").Checked, Is.True);
			});
		}

		[Test]
		public void CopyJobMakesASecondJobOfTheProject()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				// Two messages are expected in this order: the notice about InDesign, then the
				// report that the copy succeeded.
				Expect("oo", "close InDesign", "Copy Successful");
				WhenShown<CopyJobForm>(copy =>
				{
					Field<ComboBox>(copy, "JobComboBox").SelectedItem = "NT";
					Field<TextBox>(copy, "NewJobTextBox").Text = "NT2";
					Field<Button>(copy, "CopyButton").PerformClick();
				});
				Click(form, "copyJobToolStripMenuItem");
				// The form's job list is refreshed while the form is still open, not only on the
				// next open.
				Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Contain("NT2"));
			});
			Assert.That(File.Exists(PathUtilities.GetJobSpecsPath(PathUtilities.GetJobDirectory(Project, "NT2"))));
		}

		[Test]
		public void MigrateJobBringsAnOlderVersionsJobIntoThisVersion()
		{
			WithJobSpecificationsForm(form => CreateJob(form, "NT"));
			// A job as the previous version kept it: in the project's InDesign folder, its specifications
			// in JobSpecs5.ini with data version 6.
			string oldJob = Path.Combine(Project.Directory, "InDesign", "Old");
			// The old job is rebuilt from the new one: its book and specifications files are
			// renamed to the old names, and the data version is set to 6.0.
			CopyFolder(PathUtilities.GetJobDirectory(Project, "NT"), oldJob);
			File.Move(Path.Combine(oldJob, "NT.indb"), Path.Combine(oldJob, "Old.indb"));
			File.Move(PathUtilities.GetJobSpecsPath(oldJob), Path.Combine(oldJob, "JobSpecs5.ini"));
			// The last argument points JobSpecs at JobSpecs5.ini rather than at the job's usual
			// specifications path.
			var specs = new JobSpecs("Old", Project, false, Path.Combine(oldJob, "JobSpecs5.ini"));
			specs.SetValue("ppPADataVersion", "6.0");
			specs.SaveIni();

			WithJobSpecificationsForm(form =>
			{
				Expect("oo", "close InDesign", "Migration Successful");
				WhenShown<MigrateJobForm>(migrate =>
				{
					// The project is picked by its annotated name, which is the form in which this
					// combo box lists projects.
					Field<ComboBox>(migrate, "ProjectComboBox").SelectedItem = Project.Settings.AnnotatedName;
					var oldJobs = Field<ComboBox>(migrate, "OldJobComboBox");
					// The list item object itself is selected, found by its ToString, because
					// SelectedItem only takes an object that is in the list.
					oldJobs.SelectedItem = oldJobs.Items.Cast<object>().First(j => j.ToString() == "Old");
					Field<Button>(migrate, "MigrateButton").PerformClick();
				});
				Click(form, "migrateJobToolStripMenuItem");
			});
			// The migrated job gets the _PA7 suffix, and its data version now starts with 7
			// instead of 6.0.
			Assert.That(new JobSpecs("Old_PA7", Project).GetValue("ppPADataVersion"), Does.StartWith("7"));
			WithJobSpecificationsForm(form => Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Contain("Old_PA7")));
		}

		[Test]
		public void DeleteJobRemovesItFromTheProjectAndTheForm()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				// OK answers the InDesign notice and yes answers the delete question; a no here
				// would leave the job in place.
				Expect("oy", "close InDesign", "delete");
				WhenShown<DeleteJobForm>(delete =>
				{
					Field<ComboBox>(delete, "uiJobComboBox").SelectedItem = "NT";
					// This is the first action in the list; the asserts below show that it removes
					// the job's folder.
					Field<ComboBox>(delete, "uiActionComboBox").SelectedIndex = 0;
					Field<Button>(delete, "uiOKButton").PerformClick();
				});
				Click(form, "deleteJobsToolStripMenuItem");
				Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Not.Contain("NT"));
				// The job that was open on the form was the one deleted, so the form is left with
				// no job.
				Assert.That(form.Job, Is.Null);
			});
			Assert.That(Directory.Exists(PathUtilities.GetJobDirectory(Project, "NT")), Is.False);
		}

		[Test]
		public void JobSettingsAreSavedInTheJob()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				WhenShown<JobSettingsForm>(settings =>
				{
					// The adjustment limits must cover the specifications' spacing (word 90-125 %,
					// letter -5-5 %, glyph 97-103 %).
					settings.txtMaxIW.Text = "130";
					settings.txtMinIC.Text = "-5";
					settings.txtMaxIC.Text = "5";
					settings.txtMinGS.Text = "97";
					settings.txtMaxGS.Text = "103";
					// With the limits widened (word spacing max 130), OK saves them to the job's
					// adjustment properties file, which is read back below.
					settings.cmdOK.PerformClick();
				});
				Click(form, "jobSettingsAndAdjustOverridesToolStripMenuItem");
			});
			var settingsSaved = new AdjustmentProperties(PathUtilities.GetAdjustmentPropertiesPath(Project, "NT"));
			Assert.That(settingsSaved.MaxWordSpacing, Is.EqualTo(130));
		}

		[Test]
		public void AnOptionChangedInAnOlderJobSettingsFileStaysChangedAfterSaving()
		{
			WithJobSpecificationsForm(form => CreateJob(form, "NT"));
			string path = PathUtilities.GetJobSettingsPath(Project, "NT");
			// The job's settings as version 7 kept them, its options also in the older dictionary.
			var settings = JobSettings.Load(path, false);
			// Version 7 kept the option in DevelopmentOptions; here it is stored there as false.
			settings.FileVersion = 7;
			settings.DevelopmentOptions = new PtxUtils.SerializableDictionary<DevelopmentOption, bool> { [DevelopmentOption.SkipNoteFrameResize] = false };
			settings.Save();
			settings = JobSettings.Load(path, false);
			// The option is then set by name in the newer Development dictionary; after saving and
			// loading again, the true value has to win over the older dictionary's false.
			settings.Development[nameof(DevelopmentOption.SkipNoteFrameResize)] = true.ToString();
			settings.Save();
			Assert.That(JobSettings.Load(path, false).GetDevelopmentOption(DevelopmentOption.SkipNoteFrameResize), Is.True);
		}

		[Test]
		public void AJobWithoutAConcordanceEntryIsRead()
		{
			WithJobSpecificationsForm(form => CreateJob(form, "NT"));
			// An older version's job: its specifications have no concordance entry.
			string specsPath = PathUtilities.GetJobSpecsPath(PathUtilities.GetJobDirectory(Project, "NT"));
			// An ordinal StartsWith removes only the concordance line and keeps every other line
			// as it was.
			File.WriteAllLines(specsPath, File.ReadAllLines(specsPath).Where(line => !line.StartsWith("ppConcordance=", StringComparison.Ordinal)));
			// Reading must still work without the entry; ppJobName coming back as NT shows the
			// rest of the file was read.
			Assert.That(new JobSpecs("NT", Project).GetSavedSpecs()["ppJobName"], Is.EqualTo("NT"));
		}

		[Test]
		public void CustomPageLayoutIsEditedAndSavedForACustomLayoutJob()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "SB");
				var jobTypes = Field<ComboBox>(form, "ppJobType");
				jobTypes.SelectedItem = jobTypes.Items.Cast<ListItem>().First(t => (JobTypes)t.Key == JobTypes.CustomLayoutStandard);
				var tabs = Field<TabControl>(form, "tabControlJobSpecifications");
				// The Basics tab is brought to the front before its Edit Page Layout button is
				// clicked.
				tabs.SelectedTab = Field<TabPage>(form, "tabPageBasics");
				WhenShown<CustomPageLayoutForm>(layout =>
				{
					Field<CheckBox>(layout, "CheckBoxMirrorPages").Checked = true;
					layout.cmdOK.PerformClick();
				});
				Field<Button>(form, "buttonEditPageLayout").PerformClick();
				// The job type changed: closing asks to save it.
				Expect("y", "save your Job Specification changes");
			});
			Assert.That(new JobSpecs("SB", Project).GetValue("ppJobType"), Is.EqualTo(nameof(JobTypes.CustomLayoutStandard)));
			var layoutSaved = StudyBible.SBPageDefinition.InitializeFromFile(PathUtilities.GetJobDirectory(Project, "SB"));
			// The page definition is read back from the job folder; the ?. lets a missing file
			// fail the assert rather than throw.
			Assert.That(layoutSaved?.MirroredPages, Is.True);
		}

		[Test]
		public void CreateDocumentsMakesTheBooksDocumentsInInDesign()
		{
			// Ruth gets a poem long enough to run past its intro page.
			File.AppendAllText(Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM"),
				string.Concat(Enumerable.Range(4, 200).Select(v => "\n\\q1 \\v " + v + " A line of the poem.")));
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Field<ComboBox>(form, "ppNumberOfColumns").SelectedItem = "2";
				CreateDocuments(form, "RUT JON");
			});
			// Each book's text runs from its first paragraph, in the job's size and leading (its style's, based on
			// the default style), its lines a leading apart, through the threaded columns of as many pages as it needs.
			foreach (var book in new[] { "08RUT", "32JON" })
			{
				var document = ((InDesign.Application)PAGlobal.IDApp).Documents.Cast<InDesign.Document>().Single(d => d.Name == book + ".indd");
				var story = document.Stories.Cast<InDesign.Story>().Single(s => s.Label == book + "_body");
				var first = (InDesign.Paragraph)story.Paragraphs.FirstItem();
				Assert.That(((InDesign.ParagraphStyle)first.AppliedParagraphStyle).Name, Is.EqualTo("s1"));
				Assert.That(new double[] { first.PointSize, first.Leading }, Is.EqualTo(new[] { 9.0, 11.0 }));
				// Lines of the paragraph at index 2; the gaps between neighbouring baselines, for
				// example 20, 31 and 42, give 11 and 11.
				var baselines = ((InDesign.Paragraph)story.Paragraphs[2]).Lines.Cast<InDesign.Line>().Select(l => l.Baseline).ToList();
				// Is.Not.Empty makes sure the paragraph has at least two lines, so the check of
				// every gap being 11 points is not passed on an empty list.
				Assert.That(baselines.Zip(baselines.Skip(1), (above, below) => below - above), Is.Not.Empty.And.All.EqualTo(11).Within(0.001));
				// No overflow means the threaded frames hold all of the text, including the long
				// poem.
				Assert.That(story.Overflows, Is.False);
			}
		}

		[Test]
		public void CreateDocumentsSetsChapterNumbersAsHeadingsOrInline()
		{
			// Heading, label "Chapter", Philemon's one chapter shown: each chapter a heading paragraph; Inline (one-chapter
			// books hidden, the default): the chapter's first paragraph starts with it.
			foreach (var (format, oneChapterHidden) in new[] { ("Heading", false), ("Inline", true) })
			{
				// Each pass makes its own NT job; the folder is reset at the end of the pass so
				// the second CreateJob does not meet the first.
				WithJobSpecificationsForm(form =>
				{
					CreateJob(form, "NT");
					Field<ComboBox>(form, "ppChapterNumber").SelectedItem = format;
					Field<TextBox>(form, "ppChapterString").Text = "Chapter";
					Field<CheckBox>(form, "ppSingleChapterBookHideChapterNum").Checked = oneChapterHidden;
					CreateDocuments(form, "RUT JON PHM");
				});
				// Each document's name maps to the contents of all its paragraphs, across every
				// story, so a book can be searched in one list.
				var paragraphs = ((InDesign.Application)PAGlobal.IDApp).Documents.Cast<InDesign.Document>().ToDictionary(d => d.Name,
					d => d.Stories.Cast<InDesign.Story>().SelectMany(s => s.Paragraphs.Cast<InDesign.Paragraph>()).Select(p => (string)p.Contents).ToList());
				// Chapter 0 marks Philemon's hidden chapter, for which no "Chapter" text may
				// appear; Heading expects a whole paragraph such as "Chapter 2", Inline expects
				// "Chapter 2 " followed by text.
				foreach (var (book, chapter) in new[] { ("08RUT", 1), ("08RUT", 2), ("32JON", 1), ("32JON", 2), ("57PHM", oneChapterHidden ? 0 : 1) })
					Assert.That(paragraphs[book + ".indd"], chapter == 0 ? Has.None.Contains("Chapter") : Has.Some.Match(format == "Heading" ? $"^Chapter {chapter}\\s*$" : $"^Chapter {chapter} \\S"), format + " " + book);
				// The folder is reset here instead of in TearDown because both formats run inside
				// one test.
				RemoveProjectsFolder();
				UseNewProjectsFolder();
			}
		}

		[Test]
		public void CreateDocumentsWritesATablesSpacingWithAPointInACommaCulture()
		{
			// Ruth ends with a table (its markers added to the project's stylesheet), made on a machine whose culture writes
			// decimals with a comma: the space around its header row (three quarters of the 11 pt leading) is a tagged text number.
			File.AppendAllText(Path.Combine(projectsFolder, ProjectName, "usfm.sty"), "\n\\Marker tr\n\\OccursUnder c\n\\TextProperties paragraph publishable vernacular\n\\TextType VerseText\n\\StyleType Paragraph\n"
				+ string.Concat(new[] { "th1", "th2", "tc1", "tc2" }.Select(m => $"\n\\Marker {m}\n\\Endmarker {m}*\n\\OccursUnder tr\n\\TextProperties publishable vernacular\n\\TextType VerseText\n\\StyleType Character\n")));
			File.AppendAllText(Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM"), "\n\\tr \\th1 Name \\th2 Age\n\\tr \\tc1 Naomi \\tc2 50\n");
			// A job made before the table's space before and after could be set: three quarters of the leading.
			WithJobSpecificationsForm(form => CreateJob(form, "NT"));
			string specs = PathUtilities.GetJobSpecsPath(PathUtilities.GetJobDirectory(Project, "NT"));
			// Turning off the newer setting gives the older rule: space before and after is three
			// quarters of the leading.
			File.WriteAllText(specs, File.ReadAllText(specs).Replace("ppNewTableSpaceBefore=Yes", "ppNewTableSpaceBefore=No"));
			var culture = Thread.CurrentThread.CurrentCulture;
			// Under de-DE a number formatted with the current culture would read 8,25, which is
			// what the tagged text check below is meant to catch.
			Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
			try
			{
				WithJobSpecificationsForm(form => CreateDocuments(form, "RUT"));
			}
			finally
			{
				// The culture is restored in finally so that a failure does not leave later tests
				// running under de-DE.
				Thread.CurrentThread.CurrentCulture = culture;
			}
			var tagged = File.ReadAllText(Path.Combine(PathUtilities.GetJobDirectory(Project, "NT"), "Import", "08RUT.txt"));
			// 0.75 × 11 pt of leading = 8.25, which must appear with a point in both the before
			// and after tags.
			Assert.That(tagged, Does.Contain("<tBeforeSpace:8.25><tAfterSpace:8.25>"));
		}

		[Test]
		public void CreateDocumentsOfAStudyBibleWritesNoExtendedFootnoteToTheFootnotesFile()
		{
			// Ruth's footnote made an extended footnote, in a custom layout (study Bible) job: it is a note, not a footnote.
			var ruth = Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM");
			// The footnote at 2:1 is turned into an \ef extended footnote, keeping the same text.
			File.WriteAllText(ruth, File.ReadAllText(ruth).Replace("\\f + \\fr 2:1 \\ft A man of standing in the town.\\f*", "\\ef + \\fr 2:1 \\ft A man of standing in the town.\\ef*"));
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				var jobTypes = Field<ComboBox>(form, "ppJobType");
				jobTypes.SelectedItem = jobTypes.Items.Cast<ListItem>().First(t => (JobTypes)t.Key == JobTypes.CustomLayoutStandard);
				CreateDocuments(form, "RUT");
			});
			string import = Path.Combine(PathUtilities.GetJobDirectory(Project, "NT"), "Import");
			Assert.That(File.ReadAllText(Path.Combine(import, "08RUT_notes.txt")), Does.Contain("ef0001|").And.Contain("A man of standing"));
			// The same text must be missing from the footnotes file, so it ends up only among the
			// notes.
			Assert.That(File.ReadAllText(Path.Combine(import, "08RUT_fnotes.txt")), Does.Not.Contain("A man of standing"));
		}
		#endregion

		#region Rules the jobs rest on
		[Test]
		public void AnInvalidValueIsRefusedAndNotSaved()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				// Two faults at once: a width that is no measurement, and a note size of 30 pt
				// above the 9 pt body size seen in the Create Documents test.
				Field<MeasurementTextBox>(form, "ppPageWidth").SetValue("wide");
				// Notes larger than the body text break a rule across two fields.
				Field<MeasurementTextBox>(form, "ppFontSizeNotes").SetValue("30 pt");
				Expect("o", "not valid");
				Click(form, "saveToolStripMenuItem");
				// Both faults are reported together in one message, not one per save.
				Assert.That(UI.DisplayedMessage, Does.Contain("PageWidth: Invalid Measurement"));
				Assert.That(UI.DisplayedMessage, Does.Contain("note font size cannot be larger"));
				// Closing without saving.
				Expect("n", "save your Job Specification changes");
			});
			Assert.That(new JobSpecs("NT", Project).GetValue("ppPageWidth"), Is.Not.EqualTo("wide"));
		}
		#endregion
	}
}
