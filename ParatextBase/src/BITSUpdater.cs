using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.BITS;
using System.Security;
using System.Threading;
using System.Xml.Serialization;
using Paratext.Data;
using Paratext.Data.Feedback;
using Paratext.Data.ProblemReporter;
using SIL.IO;
using File = System.IO.File;

namespace Paratext.Base
{
	public static class BITSUpdater
	{
		public enum Status
		{
			None,
			Downloading,
			Restart,
			Error,
			QueryFailed,
			NoFiles
		}

		private static readonly object syncHandle = new object();

		private static Manager manager;
		private static string applicationName;
		private static string jobName;
		private static string downloadFolder;
		private static string updateInfoPath;
		private static bool restartNeeded;
		private static bool transferCompleted;
		private static Job job;
		private static bool downloadCanceledThisSession = false;

		public static event EventHandler DownloadStarted;
		public static event EventHandler DownloadCancelled;

		private static string prxyHost;
		private static int prxyPort;
		private static string prxyUsername;
		private static string prxyPassword;

		public static void Setup(string applicationName, string jobName, string downloadFolder,
			string proxyHost, int proxyPort, string proxyUsername, string proxyPassword)
		{
			// BITS doesn't exist on Linux
			if (PtxUtils.Platform.IsLinux)
				return;

			// BITS doesn't work with Tor.
			if (Data.RESTClient.ProxyMode == "Socks")
				if (InternetAccess.Status == InternetUse.unlimited)
					return;

			prxyHost = proxyHost;
			prxyPort = proxyPort;
			prxyUsername = proxyUsername;
			prxyPassword = proxyPassword;

			BITSUpdater.applicationName = applicationName;
			BITSUpdater.jobName = jobName;
			BITSUpdater.downloadFolder = downloadFolder;

			try
			{
				if (!Directory.Exists(downloadFolder))
					Directory.CreateDirectory(downloadFolder);

				updateInfoPath = Path.Combine(downloadFolder, "UpdateInfo.xml");
				manager = new Manager();
				manager.OnModification += Manager_OnModification;

				if (InternetAccess.Status == InternetUse.none)
					Cancel();
			}
			catch (Exception ex)
			{
				Trace.TraceError(ex.Message);
			}
		}

		private static void Manager_OnModification(object sender, JobModificationEventArgs e)
		{
			if (e.Job != null && e.Job.DisplayName == jobName)
			{
				Trace.TraceInformation("Job {0}: {1} {2}/{3} {4}", e.Job.DisplayName, e.Job.State,
					e.Job.Progress.BytesTransferred, e.Job.Progress.BytesTotal, e.Error);

				if (e.Job.State == JobState.Transferred && !transferCompleted)
				{
					transferCompleted = true;
					CheckForUpdateSync();
				}
			}
		}

		public static void CheckForUpdateAsync()
		{
			// BITS doesn't exist on Linux
			if (PtxUtils.Platform.IsLinux)
				return;

			var thread = new Thread(() =>
			{
				PtxUtils.ErrorUtils.IgnoreErrors("Updating is optional", Update);
			});
			thread.IsBackground = true;
			thread.Start();
		}

		/// <summary>
		/// Check for update synchronously
		/// </summary>
		public static bool CheckForUpdateSync()
		{
			if (manager == null)
				return false;

			try
			{
				switch (Update())
				{
					case Status.Downloading:
						PtxUtils.Alert.Show(
							string.Format(NetLoc.Localizer.Str("Software updates for {0} are downloading."),
								UpdateInfo.AppName), NetLoc.Localizer.Str("Software Updates"));
						Trace.TraceInformation(
							"~~~ {0}",
							"Software updates for " +
							UpdateInfo.AppName +
							" are downloading.");
						break;

					case Status.Error:
						PtxUtils.Alert.Show(
							NetLoc.Localizer.Str("Error downloading software updates. You could try restarting."),
							NetLoc.Localizer.Str ("Software Updates"),
							PtxUtils.AlertButtons.OK, PtxUtils.AlertLevel.Warning,
							PtxUtils.AlertDefaultButton.Button1, false);
						Trace.TraceInformation("~~~ {0}", "Error downloading software updates.");
						break;

					case Status.None:
						PtxUtils.Alert.Show(string.Format(NetLoc.Localizer.Str("{0} is up-to-date."), UpdateInfo.AppName),
							NetLoc.Localizer.Str("Software Updates"));
						Trace.TraceInformation("~~~ {0}", UpdateInfo.AppName + " is up-to-date.");
						break;

					case Status.Restart:
						PromptRestart();
						break;

					case Status.QueryFailed:
						return false;
				}

				return true;
			}
			catch (Exception ex)
			{
				Trace.TraceWarning("BITSUpdater.CheckForUpdatesSync exception = {0}",
					ex.Message);
				return false;
			}
		}

		private static void PromptRestart()
		{
			PtxUtils.Alert.Show(string.Format(NetLoc.Localizer.Str("Software updates for {0} are ready to install. Please restart the application at your convenience."), UpdateInfo.AppName),
									NetLoc.Localizer.Str("Software Updates"));
		}

		private static Status Update()
		{
			var startingNewDownload = false;

			lock (syncHandle)
			{
				if (manager == null)
					return Status.Error;

				if (restartNeeded)
					return Status.Restart;

				var updates = UpdateInfo.GetUpdates(
					UpdateInfo.Priorities.Normal);

				// If the query had a problem, we don't want to delete our job.
				// Once we get a list of files that need update, if it is different
				// from what we are downloading, we will create a new job.
				if (!UpdateInfo.LastQuerySuccessful)
					return Status.QueryFailed;

				var files = updates.SelectMany(u => u.UpdateFile).ToList();

				if (job == null)
				{
					manager.Jobs.Update();
					// Not sure why, but there's a fainting possibility, in the middle
					// of the night, that we won't find our job.  This will cause PT
					// to download more than one update, which will cause problems.
					// Just don't restart until the next time PT is restarted.
					// This is kind of cheesy, but the whole updater is cheesey and may
					// need to be replaced in the future.
					job = manager.Jobs.Cast<Job>()
						.FirstOrDefault(j => j.DisplayName == jobName);
				}

				// Cancel a current job if its list of files is different from what we are trying
				// to download.  Don't do this if we are downloading 0 files.
				if (job != null)
				{
					var jobFiles = job.Files.Cast<System.Net.BITS.File>().Select(f => f.RemoteFileName).ToArray();
					var updateFiles = files.Select(f => f.Url).ToArray();
					if (!jobFiles.SequenceEqual(updateFiles))
					{
						Trace.TraceInformation("Job files changed. \r\nWere:\r\n" + string.Join("\r\n", jobFiles) +
						"\r\nAre:\r\n" + string.Join("\r\n", updateFiles));
						// We don't want to do this every time through, but BITS
						// might now be out of date, and that's fixed when a new job has been created.
						Cancel();
					}
				}

				// Don't allow new jobs to start before zero-file jobs complete.
				if (files.Count == 0)
					return Status.None;

				if (downloadCanceledThisSession)
					return Status.Error;

				if (job == null)
				{
					job = new Job(jobName);
					if (!string.IsNullOrEmpty(prxyHost))
					{
						var ps = new JobProxySettings();
						ps.ProxyUsage = ProxyUsage.Override;
						var prxyServPort = prxyHost + ":" + prxyPort.ToString();
						ps.ProxyList = "http=http://" + prxyServPort;
						ps.ProxyBypassList = null;
						job.ProxySettings = ps;
						if (!string.IsNullOrEmpty(prxyUsername))
						{
							var cred = new Credentials();
							SecureString sUN = new SecureString();
							foreach (var c in prxyUsername)
								sUN.AppendChar(c);
							cred.UserName = sUN;
							if (!string.IsNullOrEmpty(prxyPassword))
							{
								SecureString sPW = new SecureString();
								foreach (var c in prxyPassword)
									sPW.AppendChar(c);
								cred.Password = sPW;
							}
							cred.Scheme = AuthScheme.Basic;
							cred.Target = AuthTarget.Proxy;
							job.SetCredentials(cred);
						}
					}
					job.AutoComplete = false;
					job.AutoCancelOnTransientError = false;
					job.AutoCancelOnError = true;
					job.NoProgressTimeout = 300;
					job.MinimumRetryDelay = 5;

					foreach (var file in files)
					{
						string localFile = Path.Combine(downloadFolder, file.FileName);
						// There is an override of AddFile that takes a Copy parameter.  When this is specified
						// as false, BITS will reuse a partial download, provided that the local file
						// starts with the same bits.  That means that a change to the beginning of a
						// download is disastrous.
						job.Files.Add(file.Url, localFile);
						Trace.TraceInformation("Added update file {0} <= {1}", localFile, file.Url);
					}

					restartNeeded = false;
					transferCompleted = false;
					manager.Jobs.Add(job);
					job.Resume();

					// Check for errors
					if (job.State == JobState.Inactive)
					{
						Trace.TraceError("Update job state is Inactive: {0}",
							job.Error.Description);
						return Status.Error;
					}

					startingNewDownload = true;
				}

				// If we just added a job, we don't want to falsely tell the app that
				// the job is done.  This waits until another thread is created, at least.
				if (job == null)
					return Status.None;

				if (job.State == JobState.Transferred)
				{
					try
					{
						job.Complete();
					}
					catch (Exception e)
					{
						Trace.TraceError(e.Message);
						job.Cancel(); // this shouldn't be necessary, but ...
						                           // I've seen cases where we got a file not found exception
						                           // in a zero-length file!!!
						manager.Jobs.Remove(job); // We didn't really make it, right?
						job = null; // get this baby out of our life
						return Status.Error;
					}

					try
					{
						var info = new UpdateInfo { Updates = new List<UpdateInfo.Update>() };
						info.Updates.AddRange(updates);

						using (var stream = new StreamWriter(updateInfoPath))
						{
							UpdateInfo.Serializer.Serialize(stream, info);
							stream.Flush();
							stream.Close();
						}
					}
					catch (Exception ex)
					{
						Trace.TraceError("Error occured writing {0} update {1} to {2}", job.State, jobName,
							updateInfoPath);
						Trace.TraceError(ex.Message);
						job.Cancel(); // this shouldn't be necessary, but ...
						                           // I've seen cases where we got a file not found exception
						                           // in a zero-length file!!!
						manager.Jobs.Remove(job); // We didn't really make it, right?
						job = null; // get this baby out of our life
						return Status.Error;
					}

					restartNeeded = true;
					job = null;
					return Status.Restart;
				}
				else if (job.State == JobState.Cancelled)
				{
					manager.Jobs.Remove(job);
					job = null;

					// raise cancelled event
					DownloadCancelled?.Invoke(null, EventArgs.Empty);

					downloadCanceledThisSession = true;
					return Status.Error;
				}
				else if (job.State == JobState.Error || job.State == JobState.Inactive)
				{
					// There was an unspecified error.  It'll be replaced next time.
					Trace.TraceError("Job is in state {0} and is being removed from the queue.", job.State);
					manager.Jobs.Remove(job);
					job = null;
					return Status.Error;
				}
			}

			if (DownloadStarted != null && startingNewDownload)
				DownloadStarted(null, EventArgs.Empty);

			return Status.Downloading;
		}

		/// <summary>
		/// Cancel the current download.
		/// </summary>
		public static void Cancel()
		{
			lock (syncHandle)
			{
				try
				{
					if (manager == null)
						return;

					LoadJob();

					if (job == null)
						return;

					if (job.CanCancel)
					{
						// There is actually a problem that there can be a delay of a second or two in the progress
						// even after a Cancel.  Even removing the job fails to remove a file in the middle
						// of transfer until the connection times out.  I'm sure this is unfortunate, but it is
						// too bad to fix right now.
						job.Cancel();
					}

					manager.Jobs.Remove(job);
					manager.Jobs.Update();
					job = null;

					downloadCanceledThisSession = true;
				}
				catch (Exception ex)
				{
					Trace.TraceError("Error cancelling BITS: {0}", ex.Message);
				}
			}
		}

		/// <summary>
		/// Retrieve download progress as a value from 0 through 1.
		/// </summary>
		public static double GetProgress()
		{
			lock (syncHandle)
			{
				try
				{
					LoadJob();

					if (job == null || job.Progress.BytesTotal == 0)
						return 1;

					return job.Progress.BytesTransferred / (double)job.Progress.BytesTotal;
				}
				catch (Exception)
				{
					return 0;
				}
			}
		}

		/// <summary>
		/// Report the Job State to make it possible to notify the user of a retry.
		/// </summary>
		public static JobState GetJobStatus()
		{
			lock (syncHandle)
			{
				try
				{
					LoadJob();

					if (job != null)
						return job.State;

					return JobState.Error;
				}
				catch (Exception)
				{
					return JobState.Error;
				}
			}
		}

		/// <summary>
		/// Returns whether there are downloaded updates which haven't been applied yet.
		/// </summary>
		public static bool HasDownloadedUpdates
		{
			get
			{
				Trace.TraceInformation("BITSUpdater.HasDownloadedUpdates entry - returning {0}.", File.Exists(updateInfoPath));
				return File.Exists(updateInfoPath);
			}
		}

		/// <summary>
		/// Deletes the files saved by a BITS download
		/// </summary>
		private static void CancelDownloadedUpdates()
		{
			if (HasDownloadedUpdates)
				RobustFile.Delete(updateInfoPath);
		}

		/// <summary>
		/// Apply any downloaded updates, typically on application startup.
		/// </summary>
		public static void ApplyDownloadedUpdates()
		{
			if (!File.Exists(updateInfoPath))
				return;

			try
			{
				ApplyDownloadedUpdatesInternal();

				// Tell the world that the updates have been installed
				RobustFile.Delete(updateInfoPath);
			}
			catch (Exception ex)
			{
				CancelDownloadedUpdates();
				ErrorReporter.Default.ReportException(ex);
			}

			Environment.Exit(0);
		}

		private static void ApplyDownloadedUpdatesInternal()
		{
			UpdateInfo info;
			using (var reader = new StreamReader(updateInfoPath))
				info = (UpdateInfo)UpdateInfo.Serializer.Deserialize(reader);

			RobustFile.Delete(updateInfoPath);

			foreach (UpdateInfo.Product product in UpdateInfo.CurrentProducts)
			{
				UpdateInfo.Update update = info.Updates.FirstOrDefault(u => UpdateInfo.DoesUpdateApply(u, product));
				if (update == null)
					continue;
				foreach (UpdateInfo.UpdateFile file in update.UpdateFile)
				{
					var localPath = Path.Combine(downloadFolder, file.FileName);

					// If the package is not valid don't apply the update
					if (!ValidDownloadFile(localPath, file.Signature))
					{
						// Inform the user that something went wrong
						string caption =
							string.Format(NetLoc.Localizer.Str("{0} Update"), applicationName);
						PtxUtils.Alert.Show(string.Format(NetLoc.Localizer.Str(
							"The automatic download for a {0} update did not succeed.\r\n\r\nIf you want " +
							"to prevent {0} from retrying to download this update, turn off Automatically Update {0} " +
							"on the Help menu."), applicationName),
							caption, PtxUtils.AlertButtons.OK, PtxUtils.AlertLevel.Warning,
							PtxUtils.AlertDefaultButton.Button1, false);

						// problem with downloaded file!
						RobustFile.Delete(localPath);
						continue;
					}

					try
					{
						ApplyElevatedUpdate(localPath);
					}
					catch (ApplicationException ex)
					{
						if (ex.Message.Contains("Close all programs and retry patch"))
						{
							Trace.TraceError(ex.Message);
							string caption =
								string.Format(NetLoc.Localizer.Str("{0} Update"), applicationName);
							PtxUtils.Alert.Show(
								string.Format(NetLoc.Localizer.Str(
									"A file is in use so the {0} auto-update cannot complete. Close " +
									"other programs that may be accessing {0} files. You should try rebooting " +
									"if you see this warning a second time."),
									applicationName),
								caption,
								PtxUtils.AlertButtons.OK, PtxUtils.AlertLevel.Critical);
							continue;
						}

						if (ex.Message.StartsWith("Failed update", StringComparison.Ordinal))
							ApplyElevatedUpdate(localPath);
						else
							throw;
					}
				}
			}
		}

		/// <summary>
		/// Attempt to apply an update with increasingly elevated credentials.
		/// </summary>
		/// <param name="localPath"></param>
		private static void ApplyElevatedUpdate(string localPath)
		{
			var done = false;
			var caption = string.Format(NetLoc.Localizer.Str("{0} Update"), applicationName);
			while (!done)
			{
				try
				{
					UpdateAsShell(localPath);
					done = true;
				}
				catch (System.ComponentModel.Win32Exception caughtExcep)
				{
					// The user canceled
					if (caughtExcep.NativeErrorCode == 1223)
					{
						PtxUtils.AlertResult result = PtxUtils.Alert.Show(
							NetLoc.Localizer.Str("In order for the update to be successfully applied, you need to give permission." +
							"\r\nWould you like to try again?"),
							caption,
							PtxUtils.AlertButtons.YesNo,
							PtxUtils.AlertLevel.Information);
						if (result == PtxUtils.AlertResult.Button2)
						{
							// They have answered no. Tell them how to turn off the check so they don't get this message again.
							PtxUtils.Alert.Show(
										string.Format(NetLoc.Localizer.Str("If you want to prevent {0} from retrying to " +
							"download this update, turn off Automatically Update {0} on the Help menu."), applicationName));
							break;
						}
						// otherwise, just stay in the loop
						continue;
					}

					// Any other kind of Win32Exception
					if (caughtExcep.NativeErrorCode == 5)
					{
						PtxUtils.Alert.Show(string.Format(NetLoc.Localizer.Str("Update could not be applied. You will need " +
							"to have an administrator update {0} for you.  If you want to prevent {0} from retrying to " +
							"download this update, turn off Automatically Update {0} on the Help menu."), applicationName),
							caption,
							PtxUtils.AlertButtons.OK, PtxUtils.AlertLevel.Critical);
						break;
					}

					throw;
				}
			}
		}

		/// <summary>
		/// Check if a downloaded update file is valid.
		/// </summary>
		private static bool ValidDownloadFile(string localPath, string signature)
		{
			// If we don't have a signature we'll just have to trust the file and install it
			if (string.IsNullOrEmpty(signature))
				return true;

			var localMD5 = FileUtils.CalculateFileMD5(localPath);

			return localMD5.Equals(signature, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Launch the ProcRunner executable asynchronously, which will update our app.
		/// </summary>
		private static void UpdateAsShell(string localFile)
		{
			var psi = new ProcessStartInfo();

			// Warn the user how long this may take
			if (localFile.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
			{
				string caption = string.Format(NetLoc.Localizer.Str("{0} Update"), applicationName);
				PtxUtils.AlertResult result =
					PtxUtils.Alert.Show(
						string.Format(NetLoc.Localizer.Str(
							"{0} is about to apply a major upgrade.\r\nThis upgrade may take several minutes." +
										  "\r\n\r\nWould you like to continue with this upgrade?"), applicationName),
						caption, PtxUtils.AlertButtons.YesNo, PtxUtils.AlertLevel.Warning);
				if (result.Equals(PtxUtils.AlertResult.Button2) || result.Equals(PtxUtils.AlertResult.No))
				{
					return;
				}
			}

			var proc_runner_filename = "Paratext 9\\ProcRunner4.exe";
			var targetSpecialFolder = PtxUtils.Platform.ApplicationArchitecture < 64 ?
				Environment.SpecialFolder.ProgramFilesX86 :
				Environment.SpecialFolder.ProgramFiles;
			var proc_runner_path = Path.Combine(Environment.GetFolderPath(targetSpecialFolder), proc_runner_filename);
			if (!File.Exists(proc_runner_path))
			{
				proc_runner_filename = "Paratext 8\\ProcRunner2.exe";
				proc_runner_path = Path.Combine(Environment.GetFolderPath(targetSpecialFolder), proc_runner_filename);
			}

			if (!File.Exists(proc_runner_path))
			{
				PtxUtils.Alert.Show(string.Format(NetLoc.Localizer.Str("The update manager could not be found: {0}"), proc_runner_path));
			}

			Trace.TraceInformation("Updater path: {0}", proc_runner_path);
			proc_runner_path = proc_runner_path.Replace("\\", "\\\\");

			Trace.TraceInformation("Updating with {0}", localFile);
			Trace.Flush();

			psi.FileName = proc_runner_path;

			// Do not display a window, and capture output streams and writes to the input stream
			// (in case some processes are stupid and will die if anything goes to stdout)
			psi.UseShellExecute = false;
			psi.CreateNoWindow = true;
			psi.RedirectStandardError = true;
			psi.RedirectStandardInput = true;
			psi.RedirectStandardOutput = true;
			if (applicationName == "Publishing Assistant")
			{
				psi.Arguments = "\"" + localFile + "\" PA6";
			}
			else
			{
				psi.Arguments = "\"" + localFile + "\"";
			}

			try
			{
				Process.Start(psi);
			}
			catch (Exception ex)
			{
				PtxUtils.ErrorUtils.LogException(ex);
				Trace.Flush();
				throw;
			}
		}

		private static void LoadJob()
		{
			// Don't force updates if job is saved between method calls - but
			// do so if job object once was non-null, but was nulled out later.
			if (job == null)
			{
				manager.Jobs.Update();
				job = manager.Jobs.Cast<Job>()
					.FirstOrDefault(j => j.DisplayName == jobName);
			}
		}

		public static string JobName
		{
			get
			{
				if (job != null && job.Files.Count > 0)
					return job.Files[0].LocalFileName;
				return "error";
			}
		}

		public static ulong JobSize
		{
			get
			{
				if (job != null && job.Files.Count > 0)
					return job.Files[0].FileProgress.BytesTotal;
				return 0;
			}
		}

		/// <summary>
		/// Returns the latest file in the updater's download folder (typically an MSP for the most recently available update)
		/// </summary>
		public static string GetLatestUpdate()
		{
			var folder = Path.GetDirectoryName(updateInfoPath);
			var files = Directory.GetFiles(folder, "*.ms?");

			var newestTime = new DateTime();
			string newestFile = null;
			foreach (var f in files)
			{
				var lastWrite = File.GetLastWriteTime(f);
				if (newestFile == null || lastWrite.CompareTo(newestTime) > 0)
				{
					newestTime = lastWrite;
					newestFile = f;
				}
			}

			return Path.GetFileName(newestFile);
		}
	}
}
