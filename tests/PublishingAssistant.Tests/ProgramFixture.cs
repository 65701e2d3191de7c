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
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The program's main form, started once a fixture as the program starts it (its test mode, a
	/// registration set by the test), on a copy of the sample project with the program's default files
	/// installed in it as its installer does; and the steps a user takes on its forms.
	/// </summary>
	[Apartment(ApartmentState.STA)]
	public abstract class ProgramFixture
	{
		protected const string ProjectName = "SMP";
		protected string projectsFolder;
		protected PublishingAssistantForm mainForm;
		protected readonly List<Exception> reported = new List<Exception>();
		private readonly List<Exception> failures = new List<Exception>();
		private int waiting;

		[OneTimeSetUp]
		public void StartProgram()
		{
			UI.TestSetup("", new List<string>());
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			PAGlobal.Logger?.Close();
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

		/// <summary>Jobs are written into their project: a new copy of the projects folder, which the program then uses.</summary>
		protected void UseNewProjectsFolder()
		{
			UI.TestSetup("", new List<string>());
			var folder = Path.Combine(Path.GetTempPath(), "PATests-" + Guid.NewGuid().ToString("N"));
			CopyFolder(Path.Combine(SampleProjectsFolder(), ProjectName), Path.Combine(folder, ProjectName));
			string program = Path.Combine(RepoFolder(), "PublishingAssistant");
			CopyFolder(Path.Combine(program, "DefaultFiles"), Path.Combine(folder, "_PA_DefaultFiles", "PublishingAssistant70"));
			CopyFolder(Path.Combine(program, "StylesAndTemplates"), Path.Combine(folder, "_PA_StylesAndTemplates", "PublishingAssistant70"));
			UseProjectsFolder(folder);
		}

		/// <summary>The program uses that projects folder from now on, as if started on it.</summary>
		protected void UseProjectsFolder(string path)
		{
			projectsFolder = path;
			ScrTextCollection.Initialize(projectsFolder, false);
			PAGlobal.SettingsDirectory = projectsFolder;
			// The program takes its projects folder (and its default files' folder there) once a run; the tests change it.
			foreach (var folder in new[] { "paratextSettingsDirectoryWithSlash", "defaultFilesFolder" })
				typeof(PathUtilities).GetField(folder, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
			FontCatalog.TestInit();
			reported.Clear();
			failures.Clear();
			waiting = 0;
			ErrorReporter.Default = new RecordingReporter(reported);
		}

		/// <summary>InDesign starts afresh next time, without these documents open, and the copy goes.</summary>
		protected void RemoveProjectsFolder()
		{
			PAGlobal.IDApp = null;
			Directory.Delete(projectsFolder, true);
		}

		protected static ScrText Project => ScrTextCollection.Find(ProjectName);

		protected static void Click(Form form, string menuItemName) => Field<ToolStripMenuItem>(form, menuItemName).PerformClick();

		/// <summary>The answers (y, n, c, o) to the messages the program will show, by part of their text.</summary>
		protected static void Expect(string answers, params string[] messages)
		{
			UI.MoreDialogResults(answers, messages.ToList());
		}

		/// <summary>Selects the sample project (or the one named) and InDesign 2024 and makes a new job through the form's New Job button.</summary>
		protected static void CreateJob(JobSpecificationsForm form, string jobName, string project = ProjectName)
		{
			Field<ComboBox>(form, "ppIDVersion").SelectedItem = new IDApplicationVersion(IDReleases.ID2024).ReleaseName;
			Field<ComboBox>(form, "ppIDVersionRegion").SelectedItem = "Roman";
			var projects = Field<ComboBox>(form, "ppPtwProject");
			projects.SelectedItem = projects.Items.Cast<object>().First(p => p.ToString().StartsWith(project, StringComparison.Ordinal));
			UI.InputBoxResponse = jobName;
			Field<Button>(form, "buttonCreateNewJob").PerformClick();
			Assert.That(form.Job?.JobName, Is.EqualTo(jobName), UI.DisplayedMessage);
		}

		/// <summary>Makes the job's documents of the books (ids separated by spaces) through Create Documents.</summary>
		protected static void CreateDocuments(JobSpecificationsForm form, string books)
		{
			UI.InputBoxResponse = books;
			Field<Button>(form, "buttonBooks").PerformClick();
			// The test font is not one of InDesign's: each document takes InDesign's first font. At the
			// end the styles that the stylesheet gives no defaults are named.
			var fontProblems = books.Split(' ').Select(book => "problem with the font");
			Expect("y" + new string('o', books.Split(' ').Length + 1), new[] { "font does not seem to be available" }.Concat(fontProblems).Append("has no defaults").ToArray());
			Field<Button>(form, "buttonCreateIDDocs").PerformClick();
		}

		/// <summary>
		/// On a new copy of the projects folder, job NT (its specifications given their values on the form)
		/// with the books' documents made by Create Documents, left open in InDesign.
		/// </summary>
		protected void CreateJobWithDocuments(string books = "RUT JON", Action<JobSpecificationsForm> specifications = null)
		{
			UseNewProjectsFolder();
			WithJobSpecificationsForm(form =>
			{
				CreateJob(form, "NT");
				specifications?.Invoke(form);
				CreateDocuments(form, books);
			});
		}

		/// <summary>Opens job NT of the sample project through the main form's Open Job.</summary>
		protected void OpenJob()
		{
			WhenShown<OpenJobForm>(dialog =>
			{
				var projects = Field<ComboBox>(dialog, "ProjectComboBox");
				projects.SelectedItem = projects.Items.Cast<object>().First(p => p.ToString().StartsWith(ProjectName));
				Field<ComboBox>(dialog, "JobComboBox").Text = "NT";
				Field<Button>(dialog, "OpenButton").PerformClick();
			});
			Click(mainForm, "OpenJobToolStripMenuItem");
			ThrowIfFailed();
		}

		/// <summary>
		/// Opens the job specifications form from the main form's File menu, runs the steps on it
		/// and closes it.
		/// </summary>
		protected void WithJobSpecificationsForm(Action<JobSpecificationsForm> steps)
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

		/// <summary>
		/// Runs the steps on the next form of type T once it is shown (a modal form keeps its
		/// opener waiting, so the steps run from a timer).
		/// </summary>
		protected void WhenShown<T>(Action<T> steps) where T : Form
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

		protected void ThrowIfFailed()
		{
			string details = string.Join("\n", reported) + "\nShown: " + UI.DisplayedMessage;
			if (failures.Count > 0)
				throw new AggregateException(details, failures);
			Assert.That(waiting, Is.Zero, "a form did not open\n" + details);
			Assert.That(reported, Is.Empty, details);
		}
	}
}
