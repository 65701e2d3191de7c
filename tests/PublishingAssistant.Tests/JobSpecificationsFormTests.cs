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

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The job specifications form as the program opens it (File > Open / Edit Job... of the main
	/// form, for a registered user, in the program's own test mode), and the jobs run from it, on a
	/// copy of the sample projects.
	/// </summary>
	[TestFixture, Apartment(ApartmentState.STA)]
	public class JobSpecificationsFormTests
	{
		private const string ProjectName = "SMP";
		private string projectsFolder;
		private PublishingAssistantForm mainForm;
		private readonly List<Exception> reported = new List<Exception>();

		/// <summary>Keeps what the program reports as failed instead of only tracing it.</summary>
		private class RecordingReporter : ErrorReporter
		{
			private readonly List<Exception> reported;
			public RecordingReporter(List<Exception> reported) => this.reported = reported;
			public override void ReportException(Exception exception) => reported.Add(exception);
		}

		/// <summary>The program's main form, started once as the program starts it.</summary>
		[OneTimeSetUp]
		public void StartProgram()
		{
			UI.TestSetup("", new List<string>());
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			mainForm = new PublishingAssistantForm();
			mainForm.Show();
			Application.DoEvents();
		}

		[OneTimeTearDown]
		public void StopProgram()
		{
			mainForm?.Dispose();
			RegistrationInfo.SetRegistration(ParatextUser.Unregistered);
			PAGlobal.IDApp = null;
		}

		[SetUp]
		public void SetUp()
		{
			UI.TestSetup("", new List<string>());
			// Jobs are written into their project, so each test works on its own copy of the projects
			// folder, with the program's default files installed in it as its installer does.
			projectsFolder = Path.Combine(Path.GetTempPath(), "PAJobSpecsTests-" + Guid.NewGuid().ToString("N"));
			CopyFolder(Path.Combine(SampleProjectsFolder(), ProjectName), Path.Combine(projectsFolder, ProjectName));
			string program = Path.Combine(SampleProjectsFolder(), "..", "..", "..", "011_PublishingAssistant");
			CopyFolder(Path.Combine(program, "DefaultFiles"), Path.Combine(projectsFolder, "_PA_DefaultFiles", "PublishingAssistant70"));
			CopyFolder(Path.Combine(program, "StylesAndTemplates"), Path.Combine(projectsFolder, "_PA_StylesAndTemplates", "PublishingAssistant70"));
			ScrTextCollection.Initialize(projectsFolder, false);
			// The program takes its projects folder from the collection once a run; the tests change it.
			typeof(PathUtilities).GetField("paratextSettingsDirectoryWithSlash", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
			FontCatalog.TestInit();
			reported.Clear();
			failures.Clear();
			waiting = 0;
			ErrorReporter.Default = new RecordingReporter(reported);
		}

		[TearDown]
		public void TearDown()
		{
			// The next test starts InDesign afresh, without this test's documents open.
			PAGlobal.IDApp = null;
			Directory.Delete(projectsFolder, true);
		}

		#region Jobs of the form
		[Test]
		public void FileMenuOpensTheFormOnTheSampleProjects()
		{
			WithJobSpecificationsForm(form =>
			{
				var projects = Field<ComboBox>(form, "ppPtwProject");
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
			Assert.That(new JobSpecs("NT", Project).GetValue("ppIDVersion"), Is.EqualTo(new IDApplicationVersion(IDReleases.ID2024).ReleaseName));
		}

		[Test]
		public void EditedSpecificationsAreSavedAndReadBackOnTheNextOpen()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Field<MeasurementTextBox>(form, "ppMarginTop").SetValue("15 mm");
				Field<CheckBox>(form, "ppHasFooter").Checked = true;
				Click(form, "saveToolStripMenuItem");
			});
			Assert.That(new JobSpecs("NT", Project).GetValue("ppMarginTop"), Is.EqualTo("15 mm"));

			WithJobSpecificationsForm(form =>
			{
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
				Expect("oo", "close InDesign", "Copy Successful");
				WhenShown<CopyJobForm>(copy =>
				{
					Field<ComboBox>(copy, "JobComboBox").SelectedItem = "NT";
					Field<TextBox>(copy, "NewJobTextBox").Text = "NT2";
					Field<Button>(copy, "CopyButton").PerformClick();
				});
				Click(form, "copyJobToolStripMenuItem");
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
			CopyFolder(PathUtilities.GetJobDirectory(Project, "NT"), oldJob);
			File.Move(Path.Combine(oldJob, "NT.indb"), Path.Combine(oldJob, "Old.indb"));
			File.Move(PathUtilities.GetJobSpecsPath(oldJob), Path.Combine(oldJob, "JobSpecs5.ini"));
			var specs = new JobSpecs("Old", Project, false, Path.Combine(oldJob, "JobSpecs5.ini"));
			specs.SetValue("ppPADataVersion", "6.0");
			specs.SaveIni();

			WithJobSpecificationsForm(form =>
			{
				Expect("oo", "close InDesign", "Migration Successful");
				WhenShown<MigrateJobForm>(migrate =>
				{
					Field<ComboBox>(migrate, "ProjectComboBox").SelectedItem = Project.Settings.AnnotatedName;
					var oldJobs = Field<ComboBox>(migrate, "OldJobComboBox");
					oldJobs.SelectedItem = oldJobs.Items.Cast<object>().First(j => j.ToString() == "Old");
					Field<Button>(migrate, "MigrateButton").PerformClick();
				});
				Click(form, "migrateJobToolStripMenuItem");
			});
			Assert.That(new JobSpecs("Old_PA7", Project).GetValue("ppPADataVersion"), Does.StartWith("7"));
			WithJobSpecificationsForm(form => Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Contain("Old_PA7")));
		}

		[Test]
		public void DeleteJobRemovesItFromTheProjectAndTheForm()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Expect("oy", "close InDesign", "delete");
				WhenShown<DeleteJobForm>(delete =>
				{
					Field<ComboBox>(delete, "uiJobComboBox").SelectedItem = "NT";
					Field<ComboBox>(delete, "uiActionComboBox").SelectedIndex = 0;
					Field<Button>(delete, "uiOKButton").PerformClick();
				});
				Click(form, "deleteJobsToolStripMenuItem");
				Assert.That(Field<ComboBox>(form, "ppJobName").Items, Does.Not.Contain("NT"));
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
					settings.cmdOK.PerformClick();
				});
				Click(form, "jobSettingsAndAdjustOverridesToolStripMenuItem");
			});
			var settingsSaved = new AdjustmentProperties(PathUtilities.GetAdjustmentPropertiesPath(Project, "NT"));
			Assert.That(settingsSaved.MaxWordSpacing, Is.EqualTo(130));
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
				UI.InputBoxResponse = "RUT JON";
				Field<Button>(form, "buttonBooks").PerformClick();
				// The test font is not one of InDesign's: the documents take InDesign's first font. At the
				// end the styles that the stylesheet gives no defaults are named.
				Expect("yooo", "font does not seem to be available", "problem with the font", "problem with the font", "has no defaults");
				Field<Button>(form, "buttonCreateIDDocs").PerformClick();
			});
			// Each book's text runs from its first paragraph, in its style's size and leading, through
			// the threaded columns of as many pages as it needs.
			foreach (var book in new[] { "08RUT", "32JON" })
			{
				var document = ((InDesign.Application)PAGlobal.IDApp).Documents.Cast<InDesign.Document>().Single(d => d.Name == book + ".indd");
				var story = document.Stories.Cast<InDesign.Story>().Single(s => s.Label == book + "_body");
				var first = (InDesign.Paragraph)story.Paragraphs.FirstItem();
				Assert.That(((InDesign.ParagraphStyle)first.AppliedParagraphStyle).Name, Is.EqualTo("s1"));
				Assert.That(new double[] { first.PointSize, first.Leading }, Is.EqualTo(new[] { 10.0, 12.0 }));
				Assert.That(story.Overflows, Is.False);
			}
		}
		#endregion

		#region Rules the jobs rest on
		[Test]
		public void AnInvalidValueIsRefusedAndNotSaved()
		{
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				Field<MeasurementTextBox>(form, "ppPageWidth").SetValue("wide");
				// Notes larger than the body text break a rule across two fields.
				Field<MeasurementTextBox>(form, "ppFontSizeNotes").SetValue("30 pt");
				Expect("o", "not valid");
				Click(form, "saveToolStripMenuItem");
				Assert.That(UI.DisplayedMessage, Does.Contain("PageWidth: Invalid Measurement"));
				Assert.That(UI.DisplayedMessage, Does.Contain("note font size cannot be larger"));
				// Closing without saving.
				Expect("n", "save your Job Specification changes");
			});
			Assert.That(new JobSpecs("NT", Project).GetValue("ppPageWidth"), Is.Not.EqualTo("wide"));
		}
		#endregion

		#region Helpers
		private static ScrText Project => ScrTextCollection.Find(ProjectName);

		private static T Field<T>(object form, string name) => TestingUtilities.ReflectedPrivateField<T>(form, name);

		private static void Click(Form form, string menuItemName) => Field<ToolStripMenuItem>(form, menuItemName).PerformClick();

		/// <summary>The answers (y, n, c, o) to the messages the program will show, by part of their text.</summary>
		private static void Expect(string answers, params string[] messages)
		{
			UI.MoreDialogResults(answers, messages.ToList());
		}

		/// <summary>Selects the sample project and InDesign 2024 and makes a new job through the form's New Job button.</summary>
		private static void CreateJob(JobSpecificationsForm form, string jobName)
		{
			Field<ComboBox>(form, "ppIDVersion").SelectedItem = new IDApplicationVersion(IDReleases.ID2024).ReleaseName;
			Field<ComboBox>(form, "ppIDVersionRegion").SelectedItem = "Roman";
			var projects = Field<ComboBox>(form, "ppPtwProject");
			projects.SelectedItem = projects.Items.Cast<object>().First(p => p.ToString().StartsWith(ProjectName, StringComparison.Ordinal));
			UI.InputBoxResponse = jobName;
			Field<Button>(form, "buttonCreateNewJob").PerformClick();
			Assert.That(form.Job?.JobName, Is.EqualTo(jobName), UI.DisplayedMessage);
		}

		/// <summary>
		/// Opens the job specifications form from the main form's File menu, runs the steps on it
		/// and closes it.
		/// </summary>
		private void WithJobSpecificationsForm(Action<JobSpecificationsForm> steps)
		{
			WhenShown<JobSpecificationsForm>(form =>
			{
				try
				{
					steps(form);
				}
				finally
				{
					form.Close();
				}
			});
			Field<ToolStripMenuItem>(mainForm, "CreateInDesignDocumentsToolStripMenuItem").PerformClick();
			ThrowIfFailed();
		}

		private readonly List<Exception> failures = new List<Exception>();
		private int waiting;

		/// <summary>
		/// Runs the steps on the next form of type T once it is shown (a modal form keeps its
		/// opener waiting, so the steps run from a timer).
		/// </summary>
		private void WhenShown<T>(Action<T> steps) where T : Form
		{
			waiting++;
			var timer = new System.Windows.Forms.Timer { Interval = 50 };
			timer.Tick += (sender, e) =>
			{
				var form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
				if (form == null)
					return;
				timer.Stop();
				timer.Dispose();
				waiting--;
				try
				{
					steps(form);
				}
				catch (Exception ex)
				{
					failures.Add(ex);
				}
				finally
				{
					// A dialog the steps did not close would keep the test waiting.
					if (!form.IsDisposed)
						form.Close();
				}
			};
			timer.Start();
		}

		private void ThrowIfFailed()
		{
			string details = string.Join("\n", reported) + "\nShown: " + UI.DisplayedMessage;
			if (failures.Count > 0)
				throw new AggregateException(details, failures);
			Assert.That(waiting, Is.Zero, "a form did not open\n" + details);
			Assert.That(reported, Is.Empty, details);
		}

		private static string SampleProjectsFolder()
		{
			for (var folder = new DirectoryInfo(TestContext.CurrentContext.TestDirectory); folder != null; folder = folder.Parent)
			{
				var samples = Path.Combine(folder.FullName, "stubs", "ParatextData", "SampleProjects");
				if (Directory.Exists(samples))
					return samples;
			}
			throw new DirectoryNotFoundException("stubs/ParatextData/SampleProjects");
		}

		private static void CopyFolder(string from, string to)
		{
			Directory.CreateDirectory(to);
			foreach (var file in Directory.GetFiles(from))
				File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
			foreach (var folder in Directory.GetDirectories(from))
				CopyFolder(folder, Path.Combine(to, Path.GetFileName(folder)));
		}
		#endregion
	}
}
