/*
 * Backs the menu commands: update checks, help pages, problem reports, send/receive of shared jobs
 * through git-backed cloud repositories, supporter-only maintenance of the send/receive server,
 * and commands that act on the active InDesign document or job folder. Most document commands
 * first check that InDesign is running and has something open, then resolve the active document or
 * job through ActiveCacheUtilities before acting. The supporter tools share one pattern: return
 * early unless PADeveloper.IsSupporter, log the call, then drive PAGlobal.ProgressForm through
 * Reinitialize, Show, ProgressSetMax, per-item ProgressSetValue and Close. BackupSRServerData
 * returns the folder it fills, which AddMissingCatalogLinks then reads. Errors reach the user as
 * InvalidPADataException carrying English and localized text, and QuietPACancel is thrown when the
 * user backs out.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Paratext.Base;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.PAForms;
using InDesign;
using LibGit2Sharp;
using NetLoc;
using ProgressForm = PublishingAssistant.PAForms.ProgressForm;
using static PublishingAssistant.PAGlobal;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// All members are static and keep no fields, so every call works only through global settings,
	/// PAGlobal members and the shared progress form.
	/// </summary>
	public static class MenuUtilities
	{
		#region PA Menu Handlers

		/// <summary>
		/// Runs synchronously and chooses the updater from AppSettings.AutomaticUpdates. A false
		/// result means the update server could not be reached, and that is reported in a message
		/// box rather than thrown.
		/// </summary>
		public static void CheckForUpdatesSync()
		{
			// Tests and debug sessions skip the check entirely, so no network access or message
			// box happens there.
			if (DebugUtilities.TestingOrDebugging())
				return;

			bool result;

			// The throw stops the check before either updater is touched.
			if (InternetAccess.Status != InternetUse.Enabled)
			{
				string msg = string.Format(
					"You cannot check for Publishing Assistant updates while your Internet access is disabled in Paratext. " +
					"If you wish, you could enable it in Paratext {0}.", "9.4");
				string local_msg = string.Format(Localizer.Str(
					"You cannot check for Publishing Assistant updates while your Internet access is disabled in Paratext. " +
					"If you wish, you could enable it in Paratext {0}."), "9.4");
				throw new InvalidPADataException(msg, local_msg);
			}

			if (AppSettings.AutomaticUpdates)
				result = BITSUpdater.CheckForUpdateSync();
			else
			{
				// With automatic updates off, any background transfer is cancelled before the
				// interactive check. The time of the check is then written in the invariant
				// culture, so the stored text does not depend on the user's regional format.
				BITSUpdater.Cancel();
				result = UpdaterForm.CheckForUpdateSync(UpdateInfo.Priorities.Any);
				File.WriteAllText(UPDATE_TIMER_PATH, DateTime.Now.ToString(CultureInfo.InvariantCulture));
			}

			if (!result)
			{
				string msg = string.Format("Unable to connect to Update Server. Please try later or visit: {0}", "https://updates.example/download/") +
						" Does your system use a proxy server? Click on the Tools > Options menu for proxy configuration options.";
				// The localized text puts the proxy hint in its own paragraph after a blank line,
				// while the English text keeps it on the same line.
				string local_msg = string.Format(Localizer.Str("Unable to connect to Update Server. Please try later or visit: {0}"), "https://updates.example/download/") + "\r\n\r\n" +
						Localizer.Str("Does your system use a proxy server? Click on the Tools > Options menu for proxy configuration options.");
				UI.TestableMessageBox(msg, local_msg, Localizer.Str("Publishing Assistant"),
						MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}


		public static void ClickHelp()
		{
			Process.Start("https://docs.example/articles/pa-7-0-user-manual/start");
		}

		public static void ClickWhatsNew()
		{
			Process.Start("https://docs.example/articles/pa-7-0-user-manual/release-notes-pa-7-0");
		}

		/// <summary>
		/// Unapproved users get an error, and the local function throws QuietPACancel, so
		/// everything after the approval check runs only for approved users.
		/// </summary>
		public static void ClickReportAProblem()
		{
			// Never returns normally: it throws after showing the message.
			void PAWarning()
			{
				UI.TestableMessageBox("Only approved users may report problems.",
						Localizer.Str("Only approved users may report problems."),
						null, MessageBoxButtons.OK, MessageBoxIcon.Error);
				throw new QuietPACancel("Unapproved users cannot report problems.");
			}

			if (!IsPAApproved)
			{
				PAWarning();
			}

			PADocument paDoc = null;
			PABook book = null;
			Job job = null;
			DebugUtilities.LogKeys("ClickReportAProblem");
			// The active document, book and job are looked up only when InDesign is running with
			// at least one document open. Otherwise the form is built with all three set to null.
			if (IDUtilities.IsIDAppRunning() && IDApp.Documents.Count > 0)
				ActiveCacheUtilities.GetActiveDocument(out paDoc, out book, out job);
			using (var form = new ReportProblemForm(book, paDoc, job))
			{
				form.PAShowDialog();
			}
			Cursor.Current = Cursors.Default;
		}


		/// <summary>
		/// Checks run in this order: the job is set up for send/receive, this user may send/receive
		/// it (supporters are exempt), the job is not archived, and the cloud repository exists.
		/// Without a cloud repository, the local repository state decides what to do. With one, the
		/// combined repository state decides between opening the sharing dialog and downloading a
		/// fresh copy.
		/// </summary>
		public static void ClickSendReceiveThisJob(Job job)
		{
			var sharedJob = new SharedJob(job);
			if (!sharedJob.JobPermissions.IsSendReceivable)
			{
				if (DialogResult.Yes == UI.TestableMessageBox("This job is not setup for Send/Receive. You need to setup the permissions first. Would you like to do that now?",
						  Localizer.Str("This job is not setup for Send/Receive. You need to setup the permissions first. Would you like to do that now?"),
						  Localizer.Str("Send/Receive"), MessageBoxButtons.YesNo, MessageBoxIcon.Error))
					ClickUserPermissions(job);

				return;
			}

			// PADeveloper.IsSupporter overrides the per-user permission, so supporters can
			// send/receive jobs they are not listed on.
			if (!sharedJob.JobPermissions.IsSendReceivableByUser && !PADeveloper.IsSupporter)
				throw new InvalidPADataException("You do not have permissions to send/receive this job.",
					Localizer.Str("You do not have permissions to send/receive this job."));

			if (sharedJob.IsArchived())
			{
				UI.TestableMessageBox("This job has been archived. The job administrator must activate it before doing a send/receive.",
					Localizer.Str("This job has been archived. The job administrator must activate it before doing a send/receive."),
					Localizer.Str("Send/Receive"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// Every path through this block ends in a return or an exception, so the switch below
			// runs only when the cloud repository exists.
			if (!SharingUtilities.CloudRepositoryExists(sharedJob.RepositoryName))
			{
				var localProblem = sharedJob.DetectRepositoryProblems();
				// With no cloud repository, the combined check is expected to report
				// RemoteMissing, and any other value throws NotSupportedException. After that,
				// only the local repository is examined.
				if (localProblem != RepositoryErrorEnum.RemoteMissing)
					throw new NotSupportedException();
				localProblem = sharedJob.DetectLocalRepositoryProblems();
				if (localProblem == RepositoryErrorEnum.None)
				{
					// A healthy local repository means the job was sent before, so only a new
					// cloud repository is needed. Answering No does nothing.
					if (DialogResult.Yes == UI.TestableMessageBox("It looks like this job has been previously sent, but no cloud repository currently exists. Would you like to create a cloud repository for this job?",
						  Localizer.Str("It looks like this job has been previously sent, but no cloud repository currently exists. Would you like to create a cloud repository for this job?"),
						  Localizer.Str("Send/Receive"), MessageBoxButtons.YesNo, MessageBoxIcon.Information))
						SharingUtilities.MakeCloudRepository(sharedJob);
				}
				else if (localProblem == RepositoryErrorEnum.LocalCorrupted)
				{
					if (DialogResult.Yes == UI.TestableMessageBox("This job has local repository errors. Would you like to create it from your existing job?",
						  Localizer.Str("This job has local repository errors. Would you like to create it from your existing job?"),
						  Localizer.Str("Send/Receive"), MessageBoxButtons.YesNo, MessageBoxIcon.Information))
					{
						// Deletes the local repository folder, so the following send/receive
						// rebuilds it from the job's current files instead of the damaged git
						// data.
						FileUtils.DeleteDirectory_ErrorMasked(sharedJob.RemoteDirectory);
						sharedJob.SendReceiveWithProgressBar();
					}
				}
				else if (localProblem == RepositoryErrorEnum.LocalMissing)
				{
					// A missing local repository needs no question; the send/receive creates it.
					sharedJob.SendReceiveWithProgressBar();
				}
				else
					throw new NotSupportedException();
				return;
			}

			// RemoteMissing at this point would contradict the CloudRepositoryExists result above,
			// so that case only records a trace failure and does nothing else.
			var repositoryError = sharedJob.DetectRepositoryProblems();
			switch (repositoryError)
			{
				case RepositoryErrorEnum.None:
					using (var sf = new SharingJobForm(sharedJob))
					{
						sf.PAShowDialog();
					}
					break;
				case RepositoryErrorEnum.RemoteCorrupted:
					UI.TestableMessageBox("This job has a cloud repository error. You should contact Publishing Assistant support.",
						Localizer.Str("This job has a cloud repository error. You should contact Publishing Assistant support."),
						Localizer.Str("Repository Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
					// The error message has already been shown, so the command ends quietly.
					throw new QuietPACancel("There's a problem with the cloud repository.");
				case RepositoryErrorEnum.LocalMissing:
					// The answer variable declared in this case is reused by the LocalCorrupted
					// case, because all switch sections share one scope.
					var answer = UI.TestableMessageBox("This job has a missing local repository. Would you like to download a new copy of the cloud repository?",
						  Localizer.Str("This job has a missing local repository. Would you like to download a new copy of the cloud repository?"),
						  Localizer.Str("Repository Error"), MessageBoxButtons.YesNo, MessageBoxIcon.Error);
					if (answer != DialogResult.Yes)
						throw new QuietPACancel("The user decided not to download a new local repository.");
					// Replaces the local repository with a fresh copy of the cloud one. The
					// sharing dialog is not opened afterwards in this call.
					SharingUtilities.ResetRepositoryWithProgressBar(sharedJob);
					break;
				case RepositoryErrorEnum.LocalCorrupted:
					answer = UI.TestableMessageBox("This job has a local repository error. Would you like to download a new copy of the cloud repository?",
						  Localizer.Str("This job has a local repository error. Would you like to download a new copy of the cloud repository?"),
						  Localizer.Str("Repository Error"), MessageBoxButtons.YesNo, MessageBoxIcon.Error);
					if (answer != DialogResult.Yes)
						throw new QuietPACancel("The user decided not to download a new local repository.");
					SharingUtilities.ResetRepositoryWithProgressBar(sharedJob);
					break;
				case RepositoryErrorEnum.RemoteMissing:
					ErrorUtils.FirstTimeTraceFail("The above logic says that a repository should exist.");
					break;
				default:
					throw new NotSupportedException();
			}
		}

		/// <summary>
		/// Makes the local job match the cloud repository, whatever local changes exist. Archived
		/// jobs, and jobs with no cloud repository, are refused before the progress form appears.
		/// The repository is cloned when RemoteDirectory has no .git folder, and reset otherwise.
		/// The downloaded JobPermissions.xml then overwrites the job's local permissions file
		/// before the user's rights are checked.
		/// </summary>
		public static void ForceOverwriteFromCloud(Job job)
		{
			var sharedJob = new SharedJob(job);
			if (sharedJob.IsArchived())
				throw new InvalidPADataException("This job has been archived. The job administrator must activate it before doing a send/receive.",
					Localizer.Str("This job has been archived. The job administrator must activate it before doing a send/receive."));
			if (!SharingUtilities.CloudRepositoryExists(sharedJob.RepositoryName))
				throw new InvalidPADataException("No cloud repository exists for this job.",
					Localizer.Str("No cloud repository exists for this job."));

			using (var progressForm = ProgressForm.Reinitialize())
			{
				progressForm.Show();
				progressForm.ProgressSetMax(-1, $"Receiving: {sharedJob.FriendlyName} (allow 20 minutes)",
					string.Format(Localizer.Str("Receiving: {0} (allow 20 minutes)"), sharedJob.FriendlyName));
				progressForm.ProgressSetValue(0);
				if (!Directory.Exists(Path.Combine(sharedJob.RemoteDirectory, ".git")))
					SharingUtilities.CloneRepository(sharedJob);
				else
					SharingUtilities.ResetRepository(sharedJob);
				FileUtils.CopyFile(Path.Combine(sharedJob.RemoteDirectory, "Specs", "JobPermissions.xml"),
					PathUtilities.GetJobPermissionsPath(job.ScrText, job.JobName), true);
				// Recreated after the copy, so that the permission check reads the downloaded
				// permissions rather than those the first instance was built from.
				sharedJob = new SharedJob(job);
				// If this throws, the permissions file has already been replaced, and the using
				// block disposes the progress form without Close.
				if (!sharedJob.JobPermissions.IsSendReceivableByUser && !PADeveloper.IsSupporter)
					throw new InvalidPADataException("You do not have permissions to send/receive this job.",
						Localizer.Str("You do not have permissions to send/receive this job."));
				// A new SharedJob again performs the final forced update, after the permission
				// check has passed.
				new SharedJob(job).ForceUpdateToRemote();
				progressForm.Close();
			}
		}


		/// <summary>
		/// Archived jobs cannot have their permissions changed. Otherwise the permissions form gets
		/// the job's ScrText along with the shared job.
		/// </summary>
		public static void ClickUserPermissions(Job job)
		{
			SharedJob sharedJob = new SharedJob(job);
			if (sharedJob.IsArchived())
			{
				UI.TestableMessageBox("This job has been archived. The job administrator must activate it before changing the permissions.",
					Localizer.Str("This job has been archived. The job administrator must activate it before changing the permissions."),
					Localizer.Str("Send/Receive"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			using (var pf = new JobPermissionsForm(job.ScrText, sharedJob))
			{
				pf.PAShowDialog();
			}
		}


		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Creates a report about what users are doing send/receive with Publishing Assistant.
		/// The result is a file containing UTF8 encoded CSV format (comma-separated-values).
		/// </summary>
		/// ------------------------------------------------------------------------------------
		internal static void CreateSRServerReport()
		{
			// For example, "2024" becomes "'2024" and "A12" stays unchanged. The pattern also
			// matches an empty string, so an empty field becomes a lone apostrophe.
			string Escape(string s)
			{
				// An apostrophe prefix causes Excel to treat the field as a text field instead of a number.
				if (Regex.IsMatch(s, "^[0-9]*$"))
					return "'" + s;
				return s;
			}

			// A GUID whose text contains any hex letter is written unchanged; only an all-digit
			// GUID gets the prefix.
			string EscapeGuid(HexId guid)
			{
				return Escape(guid.ToString());
			}

			// Non-supporters get no report and no message.
			if (!PADeveloper.IsSupporter)
				return;

			DebugUtilities.LogKeys("CreateSRServerReport");

			var srServerReportPath = PtxUtils.PathUtils.GetCyclicFileName(
					Path.Combine(PathUtilities.WritableDataDirectory, "SRServerReport"), "csv");
			// The header has fifteen columns, with two Guid columns: the first for the project and
			// the second for the job. Job rows fill fourteen fields and leave Errors empty.
			var data = "\"Error\",\"User\",\"Administrator\",\"Project\",\"" +
						"Guid\",\"Job\",\"Guid\"," +
						"\"Repository\",\"ID Release\",\"ID Region\",\"PA Data Version\"," +
						"\"PA Prog Version\",\"Archived\",\"Users\",\"Errors\"\r\n";
			var catalogs = new List<string>();
			var orphaned = new List<string>();
			// Remote repositories are sorted by prefix. SRC_ names are catalog repositories and
			// are converted to user names. SRJ_ names are job repositories, and all of them start
			// out as orphaned. Other names are ignored.
			var repos = SharingUtilities.ListRemoteRepositories();
			foreach (var repo in repos)
			{
				if (repo.StartsWith("SRC_", StringComparison.Ordinal))
				{
					catalogs.Add(SharingUtilities.SharingCatalogUserName(repo));
				}
				else if (repo.StartsWith("SRJ_", StringComparison.Ordinal))
				{
					orphaned.Add(repo);
				}
			}

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(catalogs.Count, "Collecting send/receive information",
				Localizer.Str("Collecting send/receive information"));
			for (var i = 0; i < catalogs.Count; i++)
			{
				// The value is set before the catalog is processed, so the bar shows how many
				// catalogs are finished.
				PAGlobal.ProgressForm.ProgressSetValue(i);
				var catalog = SharingCatalog.Load(catalogs[i]);
				var userName = catalog.UserName;
				// One row is written per job per catalog, so a job listed in three users' catalogs
				// produces three rows.
				foreach (var job in catalog.ListRemoteJobs())
				{
					// Only the two GUIDs go through Escape. The user list is joined with ", "
					// inside one quoted field.
					data += "\"\"" +
							",\"" + userName +
							"\",\"" + job.Administrator +
							"\",\"" + job.ProjectName +
							"\",\"" + EscapeGuid(job.ProjectGuid) +
							"\",\"" + job.JobName +
							"\",\"" + EscapeGuid(job.JobGuid) +
							"\",\"" + job.RepositoryName +
							"\",\"" + job.IDRelease +
							"\",\"" + job.IDRegion +
							"\",\"" + job.PADataVersion +
							"\"," + $"\"{job.PAProgramVersion}\",\"{job.Archived}\",\"{String.Join(", ", job.Users)}\"\r\n";
					// A job repository stops counting as orphaned only when it appears in its own
					// administrator's catalog. Being listed by other users alone leaves it
					// orphaned.
					if (userName == job.Administrator && orphaned.Contains(job.RepositoryName))
						orphaned.Remove(job.RepositoryName);
				}
			}
			foreach (var repo in orphaned)
			{
				// Assumes at least two underscores in the name. For SRJ_P_J_x, parts[1] is "P" and
				// goes in the Project column, and parts[2] is "J" and goes in the Job column.
				var parts = repo.Split('_');
				data += "\"Yes\",\"Orphaned\",\"\",\"" + parts[1] +
						"\",\"\",\"" + parts[2] +
						"\",\"\",\"" + repo + "\",\"\",\"\",\"\",\"\",\"\"," +
						"\"Orphaned\"\r\n";
			}

			// UTF8Encoding(true) writes a byte order mark, which marks the file as UTF-8 for
			// programs that open it.
			File.WriteAllText(srServerReportPath, data, new UTF8Encoding(true));
			// In test mode the report is written but not opened.
			if (!UI.TestMode && File.Exists(srServerReportPath))
				ShellUtilities.OpenFileInApplication(srServerReportPath, PathUtilities.WritableDataDirectory);
			PAGlobal.ProgressForm.Close();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Deletes files from both the local catalog and the catalog on the server.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		internal static void DeleteSRJob()
		{
			// Supporter-only. Logging happens here, and all deletion work is left to the form.
			if (!PADeveloper.IsSupporter)
				return;

			DebugUtilities.LogKeys("DeleteSRJob");
			using (Form fm = new DeleteSRJobForm())
				fm.PAShowDialog();
		}


		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Deletes files from both the local catalog and the catalog on the server.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		internal static void DeleteSRCatalog()
		{
			// Supporter-only. Logging happens here, and all deletion work is left to the form.
			if (!PADeveloper.IsSupporter)
				return;

			DebugUtilities.LogKeys("DeleteSRCatalog");
			using (Form fm = new DeleteSRCatalogForm())
				fm.PAShowDialog();
		}


		/// <summary>
		/// Needs a full local copy of the server: either a fresh one from BackupSRServerData (Yes)
		/// or a folder the user picks (No). The first pass creates catalogs that are missing. The
		/// second adds each job repository to the catalog of every permitted user who lacks it. The
		/// third removes catalog entries whose repository is not in the copy. Errors in the first
		/// two passes are collected per directory, so one bad repository does not stop the rest.
		/// </summary>
		internal static void AddMissingCatalogLinks()
		{
			if (!PADeveloper.IsSupporter)
				return;

			DebugUtilities.LogKeys("AddMissingCatalogLinks");

			var ansR = UI.TestableMessageBox("This operation requires a complete copy of the send/receive server. " +
					"Would you like to download a current copy?", Localizer.Str("This operation requires a complete copy of the send/receive server. " +
					"Would you like to download a current copy?"), Localizer.Str("Update catalog links"),
					MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
			if (ansR == DialogResult.Cancel)
				throw new QuietPACancel("The user decided not to update the links.");

			var backupPath = (string)null;
			// BackupSRServerData returns null for non-supporters or an abandoned folder dialog,
			// and that ends this command too.
			if (ansR == DialogResult.Yes)
			{
				backupPath = BackupSRServerData();
				if (backupPath == null)
					throw new QuietPACancel("The user decided not to update the links.");
			}
			else
			{
				var aans = UI.TestableMessageBox("In the next dialog box you need to select the folder which contains a complete copy of the send/receive server.",
						  Localizer.Str("In the next dialog box you need to select the folder which contains a complete copy of the send/receive server."),
						  Localizer.Str("Update catalog links"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information);
				if (aans == DialogResult.Cancel)
					throw new QuietPACancel("The user decided not to update the links.");

				using (FolderBrowserDialog dlg = new FolderBrowserDialog { })
				{
					if (dlg.ShowDialog() != DialogResult.OK)
						throw new QuietPACancel("The user decided not to update the links.");

					backupPath = dlg.SelectedPath;
					if (string.IsNullOrEmpty(backupPath))
						throw new QuietPACancel("The user did not select a backup directory.");
				}
			}

			// Only top-level folder names are used. Finding both SRJ_ and SRC_ folders is the
			// check that the right folder was chosen.
			var allDirInfos = FileUtils.GetFolders(backupPath, "*.*").ToList();
			var jobRepos = allDirInfos.Select(r => r.Name).Where(s => s.StartsWith("SRJ_", StringComparison.Ordinal)).ToList();
			if (!jobRepos.Any())
			{
				throw new InvalidPADataException($"There are no job repositories in \"{backupPath}\". Maybe you did not select the correct folder.",
					string.Format(Localizer.Str("There are no job repositories in \"{0}\". Maybe you did not select the correct folder."), backupPath));
			}
			var catRepos = allDirInfos.Select(r => r.Name).Where(s => s.StartsWith("SRC_", StringComparison.Ordinal)).ToList();
			if (!catRepos.Any())
			{
				throw new InvalidPADataException($"There are no catalog repositories in \"{backupPath}\". Maybe you did not select the correct folder.",
					string.Format(Localizer.Str("There are no catalog repositories in \"{0}\". Maybe you did not select the correct folder."), backupPath));
			}
			// Tracks catalog repositories created during this run, so a user listed in several
			// jobs gets an empty repository only once.
			var umappedCatRepos = new List<string>();

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(catRepos.Count, "Adding catalogs",
				Localizer.Str("Adding catalogs"));
			var errorMsgs = "";
			var result = new List<string>();
			for (var i = 0; i < catRepos.Count; i++)
			{
				PAGlobal.ProgressForm.ProgressSetValue(i);
				var repoName = catRepos[i];
				try
				{
					var userName = SharingUtilities.SharingCatalogUserName(repoName);
					// A catalog is created and pushed only when no file exists at that user's
					// shared catalog path. Existing catalogs are left untouched.
					if (!File.Exists(PathUtilities.GetSharedCatalogFilePath(userName)))
					{
						SharingCatalog.CreateCatalogAndPush(userName);
						result.Add("   " + userName);
					}
				}
				catch (Exception e)
				{
					errorMsgs += "========================================================\r\n";
					errorMsgs += "Directory: " + repoName + "\r\n";
					errorMsgs += e.ToString() + "\r\n\r\n\r\n";
				}
			}
			PAGlobal.ProgressForm.Close();

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(jobRepos.Count, "Adding missing catalog links",
				Localizer.Str("Adding missing catalog links"));
			for (var i = 0; i < jobRepos.Count; i++)
			{
				PAGlobal.ProgressForm.ProgressSetValue(i);
				var repoName = jobRepos[i];
				try
				{
					// Each job folder is opened as a git repository, and its working directory is
					// where the Specs files are read. The repository is disposed after each
					// folder.
					using (var repo = new Repository(Path.Combine(backupPath, repoName)))
					{
						var repoDir = repo.Info.WorkingDirectory;
						var jobPerms = JobPermissions.Load(Path.Combine(repoDir, "Specs", "JobPermissions.xml"));
						// The users are the keys of the permissions map, so every listed user,
						// whatever their role, gets the job in their catalog.
						var users = jobPerms.Permissions.Select(p => p.Key).ToList();
						var specFile = new IniFile(Path.Combine(repoDir, "Specs", "JobSpecs.ini"));
						specFile.Load();
						// The project GUID starts out as the JobSpecs.ini value and may be
						// replaced from the job settings below.
						var projectGuid = HexId.FromStr(specFile.Read("TypesettingSpecs", "ppProjectGuid"));
						HexId jobGuid;
						var jobSettingsPath = Path.Combine(repoDir, "Specs", "JobSettings.xml");
						var jobSettings = File.ReadAllText(jobSettingsPath);
						// The version is read with a regex before any full load, because the
						// settings format depends on it.
						var versionMatches = Regex.Match(jobSettings, "<FileVersion>([^<]+)</FileVersion>");
						// The "0" prefix turns a missing version into 0, which takes the older
						// path, while "5" becomes "05", which is 5. A non-numeric version throws
						// and is recorded as an error for this directory.
						if (int.Parse("0" + versionMatches.Groups[1].Value) > 3)
						{
							var settings = JobSettings.Load(jobSettingsPath, false);
							jobGuid = settings.JobGuid;
							// OriginalProjectGuid replaces the ini value only when its text is
							// longer than 15 characters.
							if (settings.OriginalProjectGuid.ToString().Length > 15)
								projectGuid = settings.OriginalProjectGuid;
						}
						else
						{
							// Settings files of version 3 or lower are not loaded through
							// JobSettings; only the JobGuid element is pulled out with a regex.
							jobGuid = HexId.FromStr(Regex.Match(jobSettings, "<JobGuid>([^<]+)</JobGuid>").Groups[1].Value);
						}
						foreach (var user in users)
						{
							var mappedCatName = PathUtilities.SharingCatalogRepositoryName(user);
							// A user whose catalog repository is neither in the copy nor already
							// created in this run gets an empty repository before the catalog is
							// loaded.
							if (!catRepos.Contains(mappedCatName) && !umappedCatRepos.Contains(mappedCatName))
							{
								SharingCatalog.MakeEmptyRepository(user);
								umappedCatRepos.Add(mappedCatName);
							}
							var catalog = SharingCatalog.Load(user);
							var add = false;
							// The catalog maps project GUID to a map keyed by job GUID. The job is
							// added when either level is missing.
							if (!catalog.catalog.TryGetValue(projectGuid, out var jobDict))
							{
								add = true;
							}
							else
							{
								if (!jobDict.TryGetValue(jobGuid, out _))
									add = true;
							}
							if (add)
							{
								var sharedJobCatalog = new SharedJobCatalog();
								sharedJobCatalog.ProjectName = specFile.Read("TypesettingSpecs", "ppProjectName");
								sharedJobCatalog.ProjectGuid = projectGuid;
								sharedJobCatalog.JobName = specFile.Read("TypesettingSpecs", "ppJobName");
								// JobUniqueMD5 is the text after the last underscore of the
								// repository name; for SRJ_P_J_abc that is abc.
								var firstrUnderscore = repoName.LastIndexOf("_", StringComparison.Ordinal);
								sharedJobCatalog.JobUniqueMD5 = repoName.Substring(firstrUnderscore + 1);
								sharedJobCatalog.JobGuid = jobGuid;
								sharedJobCatalog.IDRelease = specFile.Read("TypesettingSpecs", "ppIDVersion");
								sharedJobCatalog.IDRegion = specFile.Read("TypesettingSpecs", "ppIDVersionRegion");
								sharedJobCatalog.PADataVersion = specFile.Read("TypesettingSpecs", "ppPADataVersion");
								sharedJobCatalog.PAProgramVersion = specFile.Read("TypesettingSpecs", "ppPAProgramVersion");
								sharedJobCatalog.Administrator = jobPerms.GetAdministrator();
								sharedJobCatalog.Users = users;
								sharedJobCatalog.RepositoryName = repoName;
								// Each addition is pushed at once, so a job with four users causes
								// four pushes.
								catalog.AddJobAndPush(sharedJobCatalog);
								result.Add($"   {user}: {sharedJobCatalog.FriendlyName}");
							}
						}
					}
				}
				catch (Exception e)
				{
					errorMsgs += "========================================================\r\n";
					errorMsgs += "Directory: " + repoName + "\r\n";
					errorMsgs += e.ToString() + "\r\n\r\n\r\n";
				}
			}
			PAGlobal.ProgressForm.Close();

			// Errors from both passes are shown together before the removal pass, which runs even
			// when errors occurred. The English and localized texts are the same here.
			if (errorMsgs.Length > 0)
				UI.TestableMessageBox(errorMsgs, errorMsgs,
					Localizer.Str("Repositories with errors"), MessageBoxButtons.OK, MessageBoxIcon.Error);

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(catRepos.Count, "Removing extraneous catalog links",
				Localizer.Str("Removing extraneous catalog links"));
			var result2 = new List<string>();
			for (var i = 0; i < catRepos.Count; i++)
			{
				PAGlobal.ProgressForm.ProgressSetValue(i);
				// Holds the user name derived from the catalog repository, which is what
				// SharingCatalog.Load takes.
				var repoName = SharingUtilities.SharingCatalogUserName(catRepos[i]);
				var catalog = SharingCatalog.Load(repoName);
				foreach (var pj in catalog.catalog.Values)
				{
					foreach (var sharedJobCatalog in pj.Values)
					{
						// Any entry whose repository is not among the SRJ_ folders of the copy is
						// removed and pushed. An incomplete copy would therefore remove valid
						// links.
						if (!jobRepos.Contains(sharedJobCatalog.RepositoryName))
						{
							result2.Add($"   {repoName}: {sharedJobCatalog.FriendlyName}");
							catalog.RemoveJobAndPush(sharedJobCatalog.RepositoryName);
						}
					}
				}
			}
			PAGlobal.ProgressForm.Close();

			// The added count covers both newly created catalogs and newly added job links.
			var msg = result.Count + " catalog items were added.\r\n";
			msg += result2.Count + " catalog items were removed.\r\n\r\n";
			if (result.Any())
				msg += "Added items:\r\n" + string.Join("\r\n", result) + "\r\n\r\n";
			if (result2.Any())
				msg += "Removed items:\r\n" + string.Join("\r\n", result2) + "\r\n\r\n";

			UI.TestableMessageBox(msg, msg, Localizer.Str("Catalog Adjustments"), MessageBoxButtons.OK, MessageBoxIcon.Information);
		}


		/// <summary>
		/// Returns the chosen folder, or null when the caller is not a supporter or the folder
		/// dialog is abandoned. Cancelling the first message throws QuietPACancel instead. Each
		/// remote repository is brought into the folder and pulled. Folders that no longer match
		/// any remote repository are moved into .Deleted rather than deleted.
		/// </summary>
		internal static string BackupSRServerData()
		{
			if (!PADeveloper.IsSupporter)
				return null;

			DebugUtilities.LogKeys("BackupSRServerData");

			var ans = UI.TestableMessageBox("Backing up the send/receive server requires about 50 GB on your computer or an external drive. " +
					"In the next dialog select a destination folder.", Localizer.Str("Backing up the send/receive server requires about 50 GB on your computer or an external drive. " +
					"In the next dialog select a destination folder."),
					Localizer.Str("Backup S/R server"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information);
			if (ans == DialogResult.Cancel)
				throw new QuietPACancel("The user decided not to do a backup.");

			var backupPath = (string)null;
			using (FolderBrowserDialog dlg = new FolderBrowserDialog { })
			{
				if (dlg.ShowDialog() != DialogResult.OK)
					return null;

				backupPath = dlg.SelectedPath;
				if (string.IsNullOrEmpty(backupPath))
					return null;
			}

			var repos = SharingUtilities.ListRemoteRepositories();
			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(repos.Count, "Downloading S/R Data",
				Localizer.Str("Downloading S/R Data"));
			var msg = "Updated Repositories:\r\n\r\n";
			var updatedTotal = 0;
			for (var i = 0; i < repos.Count; i++)
			{
				PAGlobal.ProgressForm.ProgressSetValue(i);
				var repo = SharingUtilities.CloneRepositoryForBackup(repos[i], backupPath);
				// The tip is read before and after the pull, so a repository counts as updated
				// only when its tip changed.
				var oldGuid = SharingUtilities.LocalGuidOfRemoteTip(repo);
				SharingUtilities.PullChanges(repo);
				if (oldGuid != SharingUtilities.LocalGuidOfRemoteTip(repo))
				{
					updatedTotal++;
					msg += "   " + repos[i] + "\r\n";
				}
			}
			// Listed after all downloads, so newly cloned repositories are among the kept folders.
			var repoDirs = FileUtils.GetFolders(backupPath, "*.*").Select(f => f.Name).ToList();
			PAGlobal.ProgressForm.Close();

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			var deletedRepos = 0;
			PAGlobal.ProgressForm.ProgressSetMax(repoDirs.Count, "Cleaning up S/R Data",
				Localizer.Str("Cleaning up S/R Data"));
			var deletePath = Path.Combine(backupPath, ".Deleted");
			msg += $"\r\nDeletedRepositories:\r\n\r\n";
			if (!Directory.Exists(deletePath))
				Directory.CreateDirectory(deletePath);
			for (var i = 0; i < repoDirs.Count; i++)
			{
				PAGlobal.ProgressForm.ProgressSetValue(i);
				var repoDir = repoDirs[i];
				// .Deleted itself, and any folder named like a current remote repository, stay in
				// place.
				if (repoDir == ".Deleted" || repos.Contains(repoDir))
					continue;
				var destPath = Path.Combine(deletePath, repoDir);
				// An older folder of the same name in .Deleted is removed first, because
				// Directory.Move fails when the destination exists.
				if (Directory.Exists(destPath))
					FileUtils.DeleteFolder(destPath);
				Directory.Move(Path.Combine(backupPath, repoDir), destPath);
				deletedRepos++;
				msg += "   " + repoDir + "\r\n";
			}
			PAGlobal.ProgressForm.Close();
			// The counts go in front of the detail lists collected during both passes.
			msg = updatedTotal + " repositories were updated.\r\n" + deletedRepos +
					" repositories were deleted.\r\n\r\n" + msg;
			UI.TestableMessageBox(msg, msg, Localizer.Str("Backup send/receive server"), MessageBoxButtons.OK, MessageBoxIcon.Information);

			return backupPath;
		}

		/// <summary>
		/// Returns the InDesign document only when the form closes with something other than
		/// Cancel. If there is no document or no insertion point, the result stays Cancel and null
		/// is returned. Test mode runs the form without showing it.
		/// </summary>
		public static object ClickInsertTableOfContents()
		{
			PADocument paDoc = null;
			DebugUtilities.LogKeys("InsertTableOfContents");
			if (!IDUtilities.IsIDAppRunning())
				return null;
			var result = DialogResult.Cancel;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out paDoc, out var book))
			{
				UsageUtilities.TrackProjectUsage(paDoc.Preferences, "InsertTableOfContents");
				var inDesignPoint = IDUtilities.GetSelectedInsertionPoint(paDoc.IDDoc);
				if (inDesignPoint != null)
				{
					using (var form = new TableOfContentsForm(inDesignPoint, paDoc, book))
					{
						if (UI.TestMode)
							result = form.RunTest();
						else
							result = form.PAShowDialog();
					}
				}
			}
			if (result == DialogResult.Cancel)
				return null;
			return paDoc?.IDDoc;
		}



		/// <summary>
		/// Works without a dialog. The document is returned once it has been resolved, whether or
		/// not an insertion point was selected and updated.
		/// </summary>
		public static object ClickUpdateTableOfContents()
		{
			PADocument paDoc = null;
			DebugUtilities.LogKeys("UpdateTableOfContents");
			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out paDoc, out var book))
			{
				UsageUtilities.TrackProjectUsage(paDoc.Preferences, "UpdateTableOfContents");
				var inDesignPoint = IDUtilities.GetSelectedInsertionPoint(paDoc.IDDoc);
				if (inDesignPoint != null)
					TableOfContents.UpdateTableOfContents(inDesignPoint, paDoc, book);
			}
			return paDoc?.IDDoc;
		}



		/// <summary>
		/// Always returns null. The message appears only when no active PA document could be
		/// resolved.
		/// </summary>
		public static object ClickExportStyles()
		{
			DebugUtilities.LogKeys("ExportStyles");
			if (!IDUtilities.IsIDAppRunning())
				return null;
			bool show_msg = true;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out var paDoc, out var book, out var job))
			{
				paDoc.DoExportCurrent(job, true);
				show_msg = false;
			}

			// if we get here, we do not have a document and a PA book in InDesign
			if (show_msg)
			{
				UI.TestableMessageBox("You must have a document open before using this command",
						Localizer.Str("You must have a document open before using this command"),
						Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			return null;
		}


		/// <summary>
		/// Each call flips the stored setting, so two calls restore the original state. The
		/// keymander is updated only after the flip.
		/// </summary>
		public static void EnableDisableToolbarShortcuts()
		{
			AppSettings.EnableToolbarShortcuts = !AppSettings.EnableToolbarShortcuts;
			PAKeymander.EnableDisablePAKey();
		}





		/// <summary>
		/// Rebuilds the active document by round-tripping it through IDML. It exports a temporary
		/// IDML file, closes the document without InDesign saving it, deletes the original file,
		/// opens the IDML and saves it under the original path. The original must be closed before
		/// it is deleted, and it is replaced only after the export has succeeded.
		/// </summary>
		public static void SalvageCorruptedDocument()
		{
			DebugUtilities.LogKeys("SalvageCorruptedDocument");
			if (!IDUtilities.IsIDAppRunning())
				return;
			bool show_msg = true;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out var paDoc, out _, out _))
			{
				show_msg = false;
				var filepath = paDoc.FilePath;
				var tmpFile = PathUtilities.GetTempIdmlPath(Path.GetFileName(filepath));
				// Clears any leftover IDML file of the same name before exporting. File.Delete
				// does not throw when the file is absent.
				File.Delete(tmpFile);
				IDO.Export(paDoc.IDDoc, InDesign.idExportFormat.idInDesignMarkup, tmpFile);
				// The PA-side save runs while the document is still open; InDesign then closes the
				// document without saving.
				paDoc.Save();
				paDoc.IDDoc.Close(InDesign.idSaveOptions.idNo);
				FileUtilities.DeleteWithDelays(filepath);
				// Opening the IDML gives a new document, and saving it to filepath writes it back
				// under the original name.
				var iddoc = (InDesign.Document)IDApp.Open(tmpFile);
				iddoc.Save(filepath);
				File.Delete(tmpFile);
			}
			if (show_msg)
			{
				UI.TestableMessageBox("You must have a document open before using this command",
						Localizer.Str("You must have a document open before using this command"),
						Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}


		/// <summary>
		/// Clears the object cache, deletes FontCatalog7.xml and reinitializes the catalog before
		/// InDesign is checked. Without InDesign, the old catalog file is already gone when the
		/// exception is thrown.
		/// </summary>
		public static void ThoroughRebuildFontCatalog()
		{
			DebugUtilities.LogKeys("ThoroughRebuildFontCatalog");

			IDObjectCache.ClearCache();
			File.Delete(Path.Combine(PathUtilities.WritableDataDirectory, "FontCatalog7.xml"));
			FontCatalog.Init(PathUtilities.WritableDataDirectory);
			if (IDUtilities.IsIDAppRunning())
			{
				FontUtilities.ForceFontCatalogUpdate(IDVersion);
				return;
			}
			throw new InvalidPADataException("InDesign must be open to rebuild the font catalog.",
				Localizer.Str("InDesign must be open to rebuild the font catalog."));
		}


		/// <summary>
		/// Unlike the thorough rebuild, it keeps the existing catalog file and asks only for a
		/// quick update.
		/// </summary>
		public static void QuickRebuildFontCatalog()
		{
			DebugUtilities.LogKeys("QuickRebuildFontCatalog");

			IDObjectCache.ClearCache();
			if (IDUtilities.IsIDAppRunning())
			{
				FontUtilities.QuickForceFontCatalogUpdate(IDVersion);
				return;
			}
			throw new InvalidPADataException("InDesign must be open to rebuild the font catalog.",
				Localizer.Str("InDesign must be open to rebuild the font catalog."));
		}

		#region Update Book and Page References
		/// <summary>
		/// Usage is tracked before the pages are reflected. The return is null when InDesign is not
		/// running or no document is open.
		/// </summary>
		public static object ReflectPagesInDocument()
		{
			PADocument paDoc = null;
			DebugUtilities.LogKeys("ReflectPagesInDocument");
			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out paDoc, out _))
			{
				UsageUtilities.TrackProjectUsage(paDoc.Preferences, "ReflectPagesInDocument");
				paDoc.ReflectPages();
			}
			return paDoc?.IDDoc;
		}

		/// <summary>
		/// The dialog offers only Yes and No, and No returns null without renumbering.
		/// </summary>
		public static object RenumberConditionalText()
		{
			PADocument paDoc = null;
			DebugUtilities.LogKeys("RenumberConditionalText");
			if (!IDUtilities.IsIDAppRunning())
				return null;
			if (IDApp.Documents.Count > 0 && ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out paDoc, out _))
			{
				UsageUtilities.TrackProjectUsage(paDoc.Preferences, "RenumberConditionalText");
				var result = UI.TestableMessageBox("Renumbering the conditional text in a document is serious. " +
						"You should only do it if you understand why you are doing it or if your support " +
						"person told you to do it. Do you wish to renumber the conditional text " +
						"in the open document?",
						Localizer.Str("Renumbering the conditional text in a document is serious. " +
						"You should only do it if you understand why you are doing it or if your support " +
						"person told you to do it. Do you wish to renumber the conditional text " +
						"in the open document?"),
						Localizer.Str("Renumber conditional text"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
				if (result == DialogResult.No)
					return null;
				paDoc.RenumberConditionalText();
			}
			return paDoc?.IDDoc;
		}
		#endregion

		#region Open Project/Job/Inbox Folder
		/// <summary>
		/// A job that is passed in is opened directly, even without InDesign. Otherwise, with no
		/// document or book open, the job stays null and nothing happens.
		/// </summary>
		public static void OpenJobFolder(Job job = null)
		{
			DebugUtilities.LogKeys("OpenJobFolder");
			if (job == null)
			{
				if (!IDUtilities.IsIDAppRunning())
					return;
				// Get Job from current document, our current book, last book, or Select and Open JOB dialog if necessary.
				if (IDApp.Documents.Count > 0 || IDApp.Books.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out job);
			}
			if (job != null)
				Process.Start("explorer.exe", job.JobDirectory);
		}

		/// <summary>
		/// Resolves the job the same way as OpenJobFolder, but opens the project's ScrText
		/// directory instead of the job directory.
		/// </summary>
		public static void OpenProjectFolder(Job job = null)
		{
			DebugUtilities.LogKeys("OpenProjectFolder");
			if (job == null)
			{
				if (!IDUtilities.IsIDAppRunning())
					return;
				// Get Job from current document, our current book, last book, or Select and Open JOB dialog if necessary.
				if (IDApp.Documents.Count > 0 || IDApp.Books.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out job);
			}
			if (job != null)
				Process.Start("explorer.exe", job.ScrText.Directory);
		}

		/// <summary>
		/// Needs neither InDesign nor a job.
		/// </summary>
		public static void OpenTemplateFolder()
		{
			DebugUtilities.LogKeys("OpenTemplateFolder");
			Process.Start("explorer.exe", PathUtilities.StylesAndTemplatesDirectory);
		}
		#endregion

		#region Edit Current.txt [children]
		/// <summary>
		/// Shared front end for the three public overloads. It resolves the job like OpenJobFolder,
		/// but throws when InDesign has neither a document nor a book open. The action runs only
		/// when current.txt exists in the job directory, and it receives that directory.
		/// </summary>
		private static void EditCurrentTxt(string methodName, Job job, Action<string> action)
		{
			DebugUtilities.LogKeys(methodName);
			if (job == null)
			{
				if (!IDUtilities.IsIDAppRunning())
					return;
				// Get Job from current document, our current book, last book, or Select and Open JOB dialog if necessary.
				if (IDApp.Documents.Count > 0 || IDApp.Books.Count > 0)
					ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out job);
				else
					throw new InvalidPADataException(string.Format("You must have an InDesign book open in order to edit \"{0}\".", "Current.txt"),
						string.Format(Localizer.Str("You must have an InDesign book open in order to edit \"{0}\"."), "Current.txt"));
			}
			if (job != null)
			{
				var jobFolder = job.JobDirectory;
				var currentTxt = Path.Combine(jobFolder, "current.txt");
				if (File.Exists(currentTxt))
				{
					action(jobFolder);
				}
				else
				{
					throw new InvalidPADataException($"\"{currentTxt}\" does not exist.",
						string.Format(Localizer.Str("\"{0}\" does not exist."), currentTxt));
				}
			}
		}

		public static void EditCurrentTxt(Job job = null)
		{
			// Opens only current.txt, the file whose existence the helper has just checked.
			EditCurrentTxt("EditCurrentTxt", job, 
				jobDirectory =>
				{
					var currentTxt = Path.Combine(jobDirectory, "current.txt");
					AppSettings.EditTextFile(currentTxt);
				});
		}

		public static void EditCurrentTxtChildren(Job job = null)
		{
			EditCurrentTxt("EditCurrentTxtChildren", job,
				jobDirectory =>
				{
					// The file pattern matches without regard to case on Windows, so Current.txt
					// is among the results and is skipped here. With current.txt and
					// current-GEN.txt present, only current-GEN.txt is opened.
					foreach (var file in Directory.EnumerateFiles(jobDirectory, "current*.txt"))
					{
						if (!file.EndsWith("Current.txt", StringComparison.InvariantCultureIgnoreCase))
							AppSettings.EditTextFile(file);
					}
				});
		}

		public static void EditCurrentTxtAndChildren(Job job = null)
		{
			EditCurrentTxt("EditCurrentTxtAndChildren", job,
				jobDirectory =>
				{
					// Opens current.txt along with every other match, in the order the directory
					// enumeration returns them.
					foreach (var file in Directory.EnumerateFiles(jobDirectory, "current*.txt"))
					{
						AppSettings.EditTextFile(file);
					}
				});
		}
		#endregion
		#endregion

	}
}
