using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Base;
using Paratext.Data.Users;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// A debug backup of job NT with its Ruth document (laid out by Create Documents, not saved since), made from
	/// Help › Create Debug Backup: the job, lost, comes back through File › Restore Job, Ruth as it was laid out, and
	/// a file lost again through the supporters' Restore Debug Backup.
	/// </summary>
	[TestFixture]
	public class BackupRestoreTests : ProgramFixture
	{
		[OneTimeSetUp]
		public void CreateJobDocuments() => CreateJobWithDocuments();

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[Test]
		public void ADebugBackupRestoresTheJob()
		{
			string zip = null;
			string job = Path.Combine(projectsFolder, ProjectName, "PA7", "NT");
			WhenShown<BackupJobForm>(form =>
			{
				zip = Field<TextBox>(form, "uiZipFileTextBox").Text;
				Field<TableLayoutPanel>(form, "Rows").Controls.OfType<Button>().Single().PerformClick();
				Field<Button>(form, "OkButton").PerformClick();
			});
			// Choose documents: Ruth (the program's test mode takes it as the answer), not all the illustrations.
			UI.InputBoxResponse = Path.Combine(job, "08RUT.indd");
			Expect("no", "backup illustrations", "The backup");
			Click(mainForm, "BackupJobToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(PAGlobal.IDApp.Documents.Cast<InDesign.Document>().Select(document => document.Name), Has.Member("08RUT.indd"));

			// The user closes InDesign, loses the job and chooses the zip in File › Restore Job's file dialog
			// (which opens in the folder of the last restore).
			PAGlobal.IDApp = null;
			var projectGuid = Regex.Match(File.ReadAllText(Path.Combine(job, "JobSpecs.ini")), @"ppProjectGuid=\w+").Value;
			Directory.Delete(job, true);
			PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", Path.GetDirectoryName(zip));
			var timer = new Timer { Interval = 50 };
			timer.Tick += (sender, e) =>
			{
				var dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(form => form.Visible && form.GetType().Name == "DialogForm");
				if (dialog == null)
					return;
				timer.Dispose();
				var fileDialog = Field<FileDialog>(dialog, "owner");
				T Part<T>(string name) => (T)typeof(FileDialog).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(fileDialog);
				Part<ComboBox>("fileNameComboBox").Text = zip;
				Part<Button>("openSaveButton").PerformClick();
			};
			timer.Start();
			Click(mainForm, "RestoreJobToolStripMenuItem");
			ThrowIfFailed();
			string[] files = { "JobSpecs.ini", "NT.indb", "08RUT.indd", Path.Combine("Import", "08RUT.txt") };
			Assert.That(files.Where(file => !File.Exists(Path.Combine(job, file))), Is.Empty);
			// The restored job still names its project.
			Assert.That(File.ReadAllText(Path.Combine(job, files[0])), Does.Match(@"ppProjectGuid=\w+").And.Contain(projectGuid));
			Assert.That(PAGlobal.IDApp.ActiveBook.FullName, Is.EqualTo(Path.Combine(job, "NT.indb")));
			var ruth = (InDesign.Document)PAGlobal.IDApp.Open(Path.Combine(job, files[2]));
			Assert.That(ruth.TextFrames.Cast<InDesign.TextFrame>().Select(f => (string)f.ParentStory.Contents), Has.Some.Contains("Elimelech"));

			File.Delete(Path.Combine(job, files[3]));
			UI.InputBoxResponse = zip;
			Click(mainForm, "uiRestoreBackupToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(File.Exists(Path.Combine(job, files[3])));
		}
	}

	/// <summary>
	/// Job NT sent to the cloud (a folder of bare git repositories) from the Send/Receive menu, sent again
	/// with its unsaved documents saved first, sent once more with them opened again (only the changed one saved), brought back from it, and received by a second user into a
	/// second projects folder; then its specifications changed and sent by the first and received by the
	/// second, round after round.
	/// </summary>
	[TestFixture]
	public class SendReceiveTests : ProgramFixture
	{
		private string firstProjectsFolder;
		private string sendReceiveFolder;

		[OneTimeSetUp]
		public void CreateJobDocuments()
		{
			CreateJobWithDocuments();
			firstProjectsFolder = projectsFolder;
			sendReceiveFolder = projectsFolder + "-SendReceive";
			Environment.SetEnvironmentVariable("PA_SEND_RECEIVE_SERVER", Path.Combine(sendReceiveFolder, "Cloud"));
			UseDataFolder("Test User");
		}

		[OneTimeTearDown]
		public void RemoveJob()
		{
			Environment.SetEnvironmentVariable("PA_SEND_RECEIVE_SERVER", null);
			typeof(PathUtilities).GetField("writableDataDirectory", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
			RemoveProjectsFolder();
			Directory.Delete(firstProjectsFolder, true);
			Directory.Delete(sendReceiveFolder, true);
		}

		/// <summary>The user's own program files (his local copies of the cloud's catalogs among them) in a folder of the test's.</summary>
		private void UseDataFolder(string user) =>
			typeof(PathUtilities).GetField("writableDataDirectory", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(sendReceiveFolder, user));

		[Test]
		public void ASentJobIsReceivedByASecondUser()
		{
			string job = Path.Combine(projectsFolder, ProjectName, "PA7", "NT");
			// User permissions: the user who shares the job first is its administrator; he edits the books and adds a second user.
			WhenShown<JobPermissionsForm>(form =>
			{
				Field<TextBox>(form, "uiNewUserTextBox").Text = "Second User";
				var buttons = Field<TableLayoutPanel>(form, "Rows").Controls.Cast<Control>().SelectMany(c => c.Controls.Cast<Control>().Append(c)).OfType<Button>().ToList();
				buttons.Single(b => b.Text == "Add").PerformClick();
				WhenShown<JobBookPermissionsForm>(books =>
				{
					foreach (var box in Field<FlowLayoutPanel>(books, "uiCheckBoxesFlowLayoutPanel").Controls.OfType<PAForms.Controls.ScrTextSelectorBox>())
						box.CheckedIndex = 0;
					Field<Button>(books, "uiSaveButton").PerformClick();
				});
				buttons.Single(b => b.Text == "Book permissions...").PerformClick();
				Field<Button>(form, "OkButton").PerformClick();
			});
			Click(mainForm, "userPermissionsToolStripMenuItem");
			// A document of the book that is not in the job's folder is refused before anything is sent.
			var stray = PAGlobal.IDApp.ActiveBook.BookContents.Add(Path.Combine(projectsFolder, "08RUT.indd"));
			Expect("o", "not in the correct folder. You must resolve");
			Click(mainForm, "sendReceiveThisJobToolStripMenuItem");
			ThrowIfFailed();
			stray.Delete();
			Click(mainForm, "sendReceiveThisJobToolStripMenuItem");
			ThrowIfFailed();

			// The job now in the cloud, Send/Receive Job first asks to save Ruth and Jonah (laid out by Create Documents, not saved
			// since; the first send took Ruth's empty first save) and sends them as saved.
			WhenShown<SharingJobForm>(form => Field<Button>(form, "buttonSendReceiveBooks").PerformClick());
			Expect("y", "You have 2 unsaved documents");
			Click(mainForm, "sendReceiveThisJobToolStripMenuItem");
			ThrowIfFailed();
			var sentRuth = (InDesign.Document)PAGlobal.IDApp.Open(Path.Combine(job, ".SendReceive", "Remote", "Documents", "08RUT.indd"));
			Assert.That(sentRuth.TextFrames.Cast<InDesign.TextFrame>().Select(f => (string)f.ParentStory.Contents), Has.Some.Contains("Elimelech"));
			sentRuth.Close();

			// Open Job (the book closed), then its documents: Send/Receive Job asks to save only Ruth, changed since (a label on a frame).
			PAGlobal.IDApp.ActiveBook.Close();
			OpenJob();
			var opened = new[] { "32JON.indd", "08RUT.indd" }.Select(name => (InDesign.Document)PAGlobal.IDApp.Open(Path.Combine(job, name))).ToList();
			Assert.That(opened.Select(document => document.Modified), Has.All.False);
			((InDesign.TextFrame)opened[1].TextFrames.FirstItem()).Label = "looked at";
			WhenShown<SharingJobForm>(form => Field<Button>(form, "buttonSendReceiveBooks").PerformClick());
			Expect("y", "You have 1 unsaved documents, listed below. Would you like Publishing Assistant to save them?\r\n\r\n08RUT.indd");
			Click(mainForm, "sendReceiveThisJobToolStripMenuItem");
			ThrowIfFailed();

			// Overwrite from cloud brings back a changed file.
			string text = Path.Combine(job, "Import", "08RUT.txt");
			string sent = File.ReadAllText(text);
			File.AppendAllText(text, "changed");
			Expect("o", "successfully overwritten");
			Click(mainForm, "uiOverwriteThisJobToolStripMenuItem");
			ThrowIfFailed();
			Assert.That(File.ReadAllText(text), Is.EqualTo(sent));

			// The second user, on a computer of his own (InDesign not started), finds the job under New in Send/Receive Jobs and receives it.
			PAGlobal.IDApp = null;
			UseNewProjectsFolder();
			UseDataFolder("Second User");
			RegistrationInfo.SetRegistration(new ParatextUser("Second User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			WhenShown<SharingForm>(form =>
			{
				var filter = Field<ComboBox>(form, "uiFilterComboBox");
				filter.SelectedItem = filter.Items.Cast<object>().Single(item => item.ToString() == "New");
				var list = Field<HtmlVirtualListControl>(form, "htmlVirtualListControlSendReceive");
				Assert.That(list.ItemCount, Is.EqualTo(1));
				list.SelectedIndex = 0;
				// Continue reads WPF's keyboard first (PresentationCore, which Mono lacks); then it receives the selected new job.
				var row = Field<IList>(form, "filteredData")[0];
				object Value(string name) => row.GetType().GetField(name).GetValue(row);
				typeof(SharingForm).GetMethod("FetchNewJob", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new[] { Value("Project"), Value("jobCatalogItem") });
			});
			Click(mainForm, "sendReceiveJobsToolStripMenuItem");
			ThrowIfFailed();
			string received = Path.Combine(projectsFolder, ProjectName, "PA7", "NT");
			Assert.That(new[] { "JobSpecs.ini", "08RUT.indd", "32JON.indd", "Import/08RUT.txt" }.Where(file => !File.Exists(Path.Combine(received, file))), Is.Empty);
			Assert.That(File.ReadAllText(Path.Combine(received, "Import", "08RUT.txt")), Is.EqualTo(sent));

			// Received, and its specifications saved by the second user (they differ from the cloud's only in his job folder), the job has no changes of its own.
			WithJobSpecificationsForm(form => Field<ToolStripMenuItem>(form, "saveToolStripMenuItem").PerformClick());
			int changed = -1;
			WhenShown<SharingForm>(form =>
			{
				var filter = Field<ComboBox>(form, "uiFilterComboBox");
				filter.SelectedItem = filter.Items.Cast<object>().Single(item => item.ToString() == "Changed");
				changed = Field<HtmlVirtualListControl>(form, "htmlVirtualListControlSendReceive").ItemCount;
				form.Close();
			});
			Click(mainForm, "sendReceiveJobsToolStripMenuItem");
			Assert.That(changed, Is.Zero);

			// Four rounds in a row the administrator changes the job's top margin and sends it, and the second user receives it
			// (both choose Select All in Send/Receive Job); each Send/Receive first backs up the job's files under the next number.
			var users = new[] { ("Test User", firstProjectsFolder), ("Second User", projectsFolder) };
			for (int round = 1; round <= 4; round++)
			{
				var margin = (10 + round) + " mm";
				foreach (var (user, folder) in users)
				{
					PAGlobal.IDApp = null;
					UseProjectsFolder(folder);
					UseDataFolder(user);
					RegistrationInfo.SetRegistration(new ParatextUser(user, "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
					WithJobSpecificationsForm(form =>
					{
						if (user == "Test User")
						{
							Field<PAForms.Controls.MeasurementTextBox>(form, "ppMarginTop").SetValue(margin);
							Click(form, "saveToolStripMenuItem");
						}
						WhenShown<SharingJobForm>(sharing =>
						{
							Field<Button>(sharing, "buttonSelectAll").PerformClick();
							Field<Button>(sharing, "buttonSendReceiveBooks").PerformClick();
						});
						Click(form, "uiSendReceiveThisJobToolStripMenuItem");
					});
				}
				Assert.That(new JobSpecs("NT", Project).GetValue("ppMarginTop"), Is.EqualTo(margin), "round " + round);
			}
		}
	}
}
