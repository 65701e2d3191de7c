using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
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
	/// The program's start (PublishingAssistantForm) as a user meets it: the registration check, and
	/// behind it (the program's test mode, a registration set by the test) the toolbar, the projects'
	/// job list and the connection to the InDesign stand-in.
	/// </summary>
	[TestFixture, Apartment(ApartmentState.STA)]
	public class PublishingAssistantFormTests
	{
		/// <summary>The program opens its log once a run (Main makes one form): a test's form closes the log of the forms before.</summary>
		[SetUp]
		public void SetUp() => PAGlobal.Logger?.Close();

		[TearDown]
		public void TearDown()
		{
			RegistrationInfo.SetRegistration(ParatextUser.Unregistered);
			PAGlobal.IDApp = null;
		}

		[Test]
		public void ANewUserIsStoppedAtTheRegistrationCheck()
		{
			UI.TestSetup("o", new List<string> { "registration must include permission to use Publishing Assistant" });
			using (var form = new PublishingAssistantForm())
			{
				form.Show();
				Application.DoEvents();
			}
			Assert.That(UI.DisplayedMessage, Does.Contain("Paratext 8.0 or 9.X must be installed"));
			Assert.That(PAGlobal.IDApp, Is.Null);
		}

		[Test]
		public void ARegisteredUserGetsTheToolbarTheJobListAndTheHost()
		{
			UI.TestSetup("", new List<string>());
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			using (var form = new PublishingAssistantForm())
			{
				form.Show();
				Application.DoEvents();
				Assert.That(form.Visible, UI.DisplayedMessage);
				var reported = new List<Exception>();
				ErrorReporter.Default = new RecordingReporter(reported);
				var toolbar = Field<TableLayoutPanel>(form, "uiMainTableLayoutPanel").Controls.OfType<NoFocusCuesButton>()
					.Where(b => b.Name != "uiMenuButton" && b.Name != "uiMinimizeButton").ToList();
				Assert.That(toolbar, Has.Count.EqualTo(26));
				Assert.That(toolbar.Where(b => b.Image == null).Select(b => b.Name), Is.Empty);
				Assert.That(Field<ContextMenuStrip>(form, "uiMenuStrip").Items.Count, Is.GreaterThan(5));

				// The job list: the Open Job dialog lists the sample project and the jobs in its folder (the installed projects folder the program read).
				var jobFolder = Path.Combine(PathUtilities.GetJobsDirectory(ScrTextCollection.Find("SMP")), "TestJob");
				Directory.CreateDirectory(jobFolder);
				try
				{
					object project = null;
					string[] jobs = null;
					WhenShown<OpenJobForm>(dialog =>
					{
						project = Field<ComboBox>(dialog, "ProjectComboBox").Items.Cast<object>().FirstOrDefault(p => p.ToString().StartsWith("SMP", StringComparison.Ordinal));
						Field<ComboBox>(dialog, "ProjectComboBox").SelectedItem = project;
						jobs = Field<ComboBox>(dialog, "JobComboBox").Items.Cast<string>().ToArray();
						Field<Button>(dialog, "CloseButton").PerformClick();
					});
					Field<ToolStripMenuItem>(form, "OpenJobToolStripMenuItem").PerformClick();
					Assert.That(project, Is.Not.Null, UI.DisplayedMessage);
					Assert.That(jobs, Does.Contain("TestJob"));
				}
				finally
				{
					Directory.Delete(jobFolder, true);
				}

				// The host: Open InDesign starts the stand-in of the chosen release through IDUtilities.
				WhenShown<OpenIDForm>(dialog =>
				{
					Field<ComboBox>(dialog, "VersionComboBox").SelectedItem = new IDApplicationVersion(IDReleases.ID2024).ReleaseName;
					Field<ComboBox>(dialog, "RegionComboBox").SelectedItem = "Roman";
					Field<Button>(dialog, "OpenButton").PerformClick();
				});
				Field<ToolStripMenuItem>(form, "OpenInDesignToolStripMenuItem").PerformClick();
				Assert.That(PAGlobal.IDApp, Is.Not.Null, UI.DisplayedMessage);
				Assert.That(IDUtilities.IsIDAppRunning());
				Assert.That(PAGlobal.IDVersion.IDRelease, Is.EqualTo(IDReleases.ID2024));
				Assert.That(reported, Is.Empty);
			}
		}
	}
}
