using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using NUnit.Framework.Constraints;
using NetLoc;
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
			using (var form = ARegisteredUsersMainForm())
			{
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

		[Test]
		public void EachMenuItemAndToolbarButtonReachesItsHandlerAndEachDialogOpens()
		{
			using (var form = ARegisteredUsersMainForm())
			{
				// The program makes one main form a run, which sets up the localizer: a later form of the test run takes that one.
				typeof(PublishingAssistantForm).GetProperty("m_Localizer", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, ParatextLocalizer.DefaultInternal);
				var reported = new List<Exception>();
				ErrorReporter.Default = new RecordingReporter(reported);
				IEnumerable<ToolStripMenuItem> Leaves(ToolStripItemCollection items) => items.OfType<ToolStripMenuItem>()
					.SelectMany(i => i.DropDownItems.Count > 0 ? Leaves(i.DropDownItems) : new[] { i });
				var clickables = Leaves(Field<ContextMenuStrip>(form, "uiMenuStrip").Items).Cast<Component>()
					.Concat(Field<TableLayoutPanel>(form, "uiMainTableLayoutPanel").Controls.OfType<NoFocusCuesButton>()).ToList();
				Assert.That(clickables, Has.Count.GreaterThan(26 + 80));
				Assert.That(clickables.Where(c => !HasClickHandler(c)).Select(c => (c as Control)?.Name ?? ((ToolStripItem)c).Name), Is.Empty);

				// The items that open a dialog without a job open, and the form each opens (null: the system's file dialog).
				// Left out: Open Job and Open InDesign (the test above); Create Documents (JobSpecificationsForm, its own tests);
				// the page tools (the 26 buttons), Job Settings, Create Template, Library Manager, table of contents, metadata, white space
				// report, POD bundle, Go To, exports: they need a job's document open in InDesign, else they say so;
				// Send/Receive, permissions, overwrite from cloud, the supporters' server tools, updates: they reach the network;
				// What's New, User Manual, the logs, the changes/settings files and folders: they start outside programs;
				// Throw Exception fails on purpose; Exit closes the form; Measurement Units, release stage: a message only;
				// Restore Backup: in test mode it restores the file the test names; the view toggles and font catalogs open no dialog.
				var dialogs = new Dictionary<string, Type>
				{
					["MigrateJobToolStripMenuItem"] = typeof(MigrateJobForm), ["CopyJobToolStripMenuItem"] = typeof(CopyJobForm),
					["DeleteJobsToolStripMenuItem"] = typeof(DeleteJobForm), ["RestoreJobToolStripMenuItem"] = null,
					["ChangeUserInterfaceToolStripMenuItem"] = typeof(ChangeUserInterfaceLanguageForm),
					["AdjustIllustrationsToolStripMenuItem"] = typeof(IllustrationAdjustmentsForm), ["OptionsToolStripMenuItem"] = typeof(OptionsForm),
					["DetermineInDesignFileVersionToolStripMenuItem"] = null, ["ScriptsToolStripMenuItem"] = null,
					["InteractiveToolStripMenuItem"] = typeof(ConsoleWindow), ["ReportAProblemToolStripMenuItem"] = typeof(ReportProblemForm),
					["BackupJobToolStripMenuItem"] = typeof(BackupJobForm), ["updateEmailAddressToolStripMenuItem"] = typeof(UpdateEmailForm),
					["AboutToolStripMenuItem"] = typeof(PASplashScreen),
				};
				var shown = new List<Form>();
				void CloseDialogs()
				{
					foreach (var dialog in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToList())
					{
						shown.Add(dialog);
						dialog.Close();
					}
				}
				using (var timer = new System.Windows.Forms.Timer { Interval = 50 })
				{
					timer.Tick += (sender, e) => CloseDialogs();
					timer.Start();
					foreach (var item in dialogs)
					{
						shown.Clear();
						Field<ToolStripMenuItem>(form, item.Key).PerformClick();
						Application.DoEvents();
						CloseDialogs();		// a form that is not modal (Adjust Illustrations)
						Assert.That(shown.Select(f => f.GetType()), item.Value == null ? Is.Not.Empty : (IResolveConstraint)Does.Contain(item.Value), item.Key);
					}
				}
				Assert.That(reported, Is.Empty);
				Assert.That(UI.DisplayedMessage, Is.Empty);
			}
		}

		[Test]
		public void TheChosenInterfaceLanguageReachesTheMainMenu()
		{
			using (var form = ARegisteredUsersMainForm())
			{
				typeof(PublishingAssistantForm).GetProperty("m_Localizer", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, ParatextLocalizer.DefaultInternal);
				// A French language file in the localization folder, chosen in View › Change User Interface Language.
				string prefix = typeof(PublishingAssistantForm).FullName + ".";
				var french = Path.Combine(ParatextLocalizer.DefaultInternal.LocDataPath, "fr.xml");
				File.WriteAllText(french, $"<LocLanguage Id=\"fr\" Name=\"français\"><Entry Path=\"{prefix}FileToolStripMenuItem\">Fichier</Entry>" +
					$"<Entry Path=\"{prefix}ChangeUserInterfaceToolStripMenuItem\">Changer la langue de l'interface...</Entry></LocLanguage>");
				try
				{
					WhenShown<ChangeUserInterfaceLanguageForm>(dialog =>
					{
						var languages = Field<ListBox>(dialog, "uiLanguagesListBox");
						languages.SelectedItem = languages.Items.Cast<LocLanguage>().Single(language => language.Id == "fr");
						Field<Button>(dialog, "OkButton").PerformClick();
					});
					Field<ToolStripMenuItem>(form, "ChangeUserInterfaceToolStripMenuItem").PerformClick();
					Assert.That(new[] { "FileToolStripMenuItem", "ChangeUserInterfaceToolStripMenuItem" }.Select(item => Field<ToolStripMenuItem>(form, item).Text),
						Is.EqualTo(new[] { "Fichier", "Changer la langue de l'interface..." }));
				}
				finally
				{
					Localizer.Default.LanguageId = "en";
					File.Delete(french);
				}
			}
		}

		/// <summary>The main form opened behind the registration check, the registration set by the test (the program's test mode).</summary>
		private static PublishingAssistantForm ARegisteredUsersMainForm()
		{
			UI.TestSetup("", new List<string>());
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			var form = new PublishingAssistantForm();
			form.Show();
			Application.DoEvents();
			return form;
		}

		/// <summary>Whether the menu item's or button's Click has a subscriber (the key under which Mono or .NET keeps it).</summary>
		private static bool HasClickHandler(Component component)
		{
			var key = new[] { "ClickEvent", "EventClick" }.SelectMany(name => new[] { typeof(ToolStripItem), typeof(Control) }
				.Select(type => type.GetField(name, BindingFlags.NonPublic | BindingFlags.Static))).First(field => field != null && field.DeclaringType.IsInstanceOfType(component));
			var events = (EventHandlerList)typeof(Component).GetProperty("Events", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(component);
			return events[key.GetValue(null)] != null;
		}
	}
}
