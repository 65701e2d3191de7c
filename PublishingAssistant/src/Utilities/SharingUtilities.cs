// Send/receive of shared jobs through git repositories (LibGit2Sharp), as SharedJob, the sharing
// forms and the send/receive menu call it. Each shared job has a repository named
// SRJ_<project>_<job>_<hash> and each user a catalog repository SRC_<user>; the local clone of a
// job's repository is SharedJob.RemoteDirectory. The "cloud" holding the bare repositories is a
// folder: PA_SEND_RECEIVE_SERVER when set, else <writable data folder>/SendReceiveServer (a shared
// folder works as a server for several computers; no network service is reached).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LibGit2Sharp;
using NetLoc;
using Paratext.Data;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
	public static class SharingUtilities
	{
		public const string JOB_REPOSITORY_PREFIX = "SRJ_";
		public const string CATALOG_REPOSITORY_PREFIX = "SRC_";
		private const string BRANCH = "master";
		private static readonly Random random = new Random();

		/// <summary>The folder of the bare repositories.</summary>
		public static string CloudDirectory
		{
			get
			{
				string dir = Environment.GetEnvironmentVariable("PA_SEND_RECEIVE_SERVER");
				if (string.IsNullOrEmpty(dir))
					dir = Path.Combine(PathUtilities.WritableDataDirectory, "SendReceiveServer");
				return dir;
			}
		}

		public static string CloudRepositoryPath(string repositoryName) => Path.Combine(CloudDirectory, repositoryName);

		private static Signature Signature =>
			new Signature(Paratext.Data.Users.RegistrationInfo.DefaultUser?.Name ?? Environment.UserName, "pa@localhost", DateTimeOffset.Now);

		/// <summary>Throws when the send/receive server folder cannot be reached (or made).</summary>
		public static void CheckInternet()
		{
			try
			{
				Directory.CreateDirectory(CloudDirectory);
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				throw new InvalidPADataException("The send/receive server (" + CloudDirectory + ") cannot be reached: " + e.Message,
					string.Format(Localizer.Str("The send/receive server ({0}) cannot be reached: {1}"), CloudDirectory, e.Message));
			}
		}

		/// <summary>
		/// True when the cloud holds the repository; given a local clone's folder, the repository
		/// its origin names.
		/// </summary>
		public static bool CloudRepositoryExists(string repositoryNameOrDirectory)
		{
			string name = repositoryNameOrDirectory;
			if (Path.IsPathRooted(name))
			{
				if (!Repository.IsValid(name))
					return false;
				using (var repo = new Repository(name))
				{
					string url = repo.Network.Remotes["origin"]?.Url;
					return url != null && Repository.IsValid(url);
				}
			}
			return Repository.IsValid(CloudRepositoryPath(name));
		}

		public static List<string> ListRemoteRepositories() =>
			Directory.Exists(CloudDirectory)
				? Directory.GetDirectories(CloudDirectory).Where(Repository.IsValid).Select(Path.GetFileName).OrderBy(n => n).ToList()
				: new List<string>();

		/// <summary>The user of a catalog repository ("SRC_Joe" gives "Joe").</summary>
		public static string SharingCatalogUserName(string repositoryName) =>
			repositoryName.StartsWith(CATALOG_REPOSITORY_PREFIX, StringComparison.Ordinal)
				? repositoryName.Substring(CATALOG_REPOSITORY_PREFIX.Length)
				: repositoryName;

		public static string CatalogRepositoryName(string userName) => CATALOG_REPOSITORY_PREFIX + userName;

		/// <summary>The job's send/receive sets: the file names (or patterns) of each.</summary>
		public static Dictionary<SharedSetType, List<string>> ShareableFiles() => new Dictionary<SharedSetType, List<string>>
		{
			{ SharedSetType.JobSettings, new List<string> { PathUtilities.JOB_SPECS_INI_FILE, PathUtilities.JOB_SETTINGS_FILE, PathUtilities.JOB_ADJ_PROPS_INI_FILE, PathUtilities.STUDY_BIBLE_FILE, PathUtilities.POD_SPEC_FILE_NAME, PathUtilities.TABLE_OF_CONTENTS_DATA } },
			{ SharedSetType.Styles, new List<string> { ".Template", "*urrent.txt" } },
			{ SharedSetType.Changes, new List<string> { "*hanges.txt", "*_notes.txt" } },
			{ SharedSetType.Always, new List<string> { PathUtilities.SEND_RECEIVE_BOOK_ORDER_FILE, PathUtilities.JOB_PERMISSIONS_FILE } },
		};

		/// <summary>The files of a template and its children (same base name: x.isty, x.isty.jpg, tb_x..., x_*.isty), by file name.</summary>
		public static Dictionary<string, string> GetTemplateFamilyFiles(string directory, string template)
		{
			var result = new Dictionary<string, string>();
			if (!Directory.Exists(directory) || string.IsNullOrEmpty(template))
				return result;
			string baseName = Path.GetFileNameWithoutExtension(template);
			foreach (string file in Directory.GetFiles(directory))
			{
				string name = Path.GetFileName(file);
				if (name.StartsWith(baseName + ".", StringComparison.OrdinalIgnoreCase) || name.StartsWith(baseName + "_", StringComparison.OrdinalIgnoreCase) ||
					name.StartsWith("tb_" + baseName, StringComparison.OrdinalIgnoreCase))
					result[name] = file;
			}
			return result;
		}

		public static Dictionary<string, string> GetTemplateFamilyHashes(string directory, string template) =>
			GetTemplateFamilyFiles(directory, template).ToDictionary(f => f.Key, f => FileUtilities.HashFile(f.Value));

		public static IEnumerable<SharedJob> FindAllLocalSendReceivableJobs(bool justUser)
		{
			foreach (ScrText project in ScrTextCollection.ScrTexts(IncludeProjects.None))
			{
				string jobsDirectory = PathUtilities.GetJobsDirectory(project);
				if (!Directory.Exists(jobsDirectory))
					continue;
				foreach (string jobDirectory in Directory.GetDirectories(jobsDirectory))
				{
					SharedJob sharedJob;
					try
					{
						sharedJob = new SharedJob(new Job(Path.GetFileName(jobDirectory), project));
					}
					catch (Exception e) when (e is IOException || e is InvalidPADataException)
					{
						continue;
					}
					if (justUser ? sharedJob.IsSendReceivableByUser : sharedJob.IsSendReceivable)
						yield return sharedJob;
				}
			}
		}

		// ---- repositories

		public static Repository InitializeOrGetLocalRepository(string directory)
		{
			if (!Repository.IsValid(directory))
			{
				Directory.CreateDirectory(directory);
				Repository.Init(directory);
			}
			return new Repository(directory);
		}

		/// <summary>Stages all the folder's files and commits them (nothing when nothing changed).</summary>
		public static void CommitChangesToLocalRepository(Repository repo, string message)
		{
			Commands.Stage(repo, "*");
			if (!repo.RetrieveStatus(new StatusOptions()).IsDirty && repo.Head.Tip != null)
				return;
			try
			{
				repo.Commit(message, Signature, Signature);
			}
			catch (EmptyCommitException)
			{
			}
		}

		public static void PushChanges(Repository repo)
		{
			Remote origin = repo.Network.Remotes["origin"];
			repo.Network.Push(origin, "refs/heads/" + BRANCH + ":refs/heads/" + BRANCH);
		}

		public static MergeResult PullChanges(Repository repo, CheckoutFileConflictStrategy strategy = CheckoutFileConflictStrategy.Theirs)
		{
			var options = new PullOptions { MergeOptions = new MergeOptions { FileConflictStrategy = strategy } };
			return Commands.Pull(repo, Signature, options);
		}

		/// <summary>The commit of the cloud's branch as last fetched (null before any fetch).</summary>
		public static Commit LocalGuidOfRemoteTip(Repository repo) => repo.Branches["origin/" + BRANCH]?.Tip;

		/// <summary>A pause of 1-3 s (administrators 0.5-1.5 s) before pushing again.</summary>
		public static void RandomPause(bool isAdministrator) =>
			Thread.Sleep(isAdministrator ? random.Next(500, 1500) : random.Next(1000, 3000));

		/// <summary>The local clone's files as a new repository, committed, and its cloud copy.</summary>
		public static void CreateRepositories(string localDirectory, string repositoryName)
		{
			CheckInternet();
			string cloudPath = CloudRepositoryPath(repositoryName);
			if (!Repository.IsValid(cloudPath))
				Repository.Init(cloudPath, true);
			using (var repo = InitializeOrGetLocalRepository(localDirectory))
			{
				if (repo.Network.Remotes["origin"] == null)
					repo.Network.Remotes.Add("origin", cloudPath);
				else
					repo.Network.Remotes.Update("origin", r => r.Url = cloudPath);
				CommitChangesToLocalRepository(repo, "Created");
				PushChanges(repo);
				Commands.Fetch(repo, "origin", new string[0], new FetchOptions(), null);
				var local = repo.Branches[BRANCH];
				if (local != null)
					repo.Branches.Update(local, b => b.Remote = "origin", b => b.UpstreamBranch = "refs/heads/" + BRANCH);
			}
		}

		/// <summary>The cloud repository made again from the job's local clone.</summary>
		public static void MakeCloudRepository(SharedJob job) => CreateRepositories(job.RemoteDirectory, job.RepositoryName);

		/// <summary>The job's local clone made again from the cloud.</summary>
		public static void CloneRepository(SharedJob job)
		{
			CheckInternet();
			if (Directory.Exists(job.RemoteDirectory))
				FileUtils.SHDeleteFolderNoFallback(job.RemoteDirectory);
			Repository.Clone(CloudRepositoryPath(job.RepositoryName), job.RemoteDirectory);
		}

		/// <summary>The local clone replaced by a new clone, and the job's files by the cloud's.</summary>
		public static void ResetRepository(SharedJob job)
		{
			CloneRepository(job);
			job.MakeManyDirectories();
			job.UnPackGitRepo();
		}

		public static void ResetRepositoryWithProgressBar(SharedJob job)
		{
			using (var progress = PAForms.ProgressForm.Reinitialize())
			{
				progress.Show();
				progress.ProgressSetMax(-1, "Receiving: " + job.FriendlyName, Localizer.Str("Receiving: ") + job.FriendlyName);
				ResetRepository(job);
			}
		}

		/// <summary>When the cloud lacks the job's repository and the local clone is sound, offers to make it again.</summary>
		public static void OptionallyFixCloudRepository(SharedJob job)
		{
			if (CloudRepositoryExists(job.RepositoryName) || job.DetectLocalRepositoryProblems() != RepositoryErrorEnum.None)
				return;
			if (UI.TestableMessageBox("The cloud repository of this job is missing. Would you like to create it from your copy of the job?",
					Localizer.Str("The cloud repository of this job is missing. Would you like to create it from your copy of the job?"),
					Localizer.Str("Send/Receive"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				MakeCloudRepository(job);
		}

		/// <summary>When the local clone is missing or damaged and the cloud has the job, offers to receive it again.</summary>
		public static void OptionallyFixLocalRepository(SharedJob job)
		{
			if (job.DetectLocalRepositoryProblems() == RepositoryErrorEnum.None || !CloudRepositoryExists(job.RepositoryName))
				return;
			if (UI.TestableMessageBox("Your copy of this shared job is damaged. Would you like to receive it again from the cloud?",
					Localizer.Str("Your copy of this shared job is damaged. Would you like to receive it again from the cloud?"),
					Localizer.Str("Send/Receive"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				ResetRepositoryWithProgressBar(job);
		}

		public static void DeleteCloudRepository(SharedJob job)
		{
			string path = CloudRepositoryPath(job.RepositoryName);
			if (Directory.Exists(path))
				FileUtils.SHDeleteFolderNoFallback(path);
		}

		/// <summary>True when the cloud's branch has commits the local clone lacks.</summary>
		public static bool CheckForRemoteChanges(SharedJob job)
		{
			if (!Repository.IsValid(job.RemoteDirectory) || !CloudRepositoryExists(job.RepositoryName))
				return false;
			using (var repo = new Repository(job.RemoteDirectory))
			{
				Commands.Fetch(repo, "origin", new string[0], new FetchOptions(), null);
				Commit remoteTip = LocalGuidOfRemoteTip(repo);
				return remoteTip != null && remoteTip != repo.Head.Tip;
			}
		}

		/// <summary>A clone of the cloud repository in the backup folder (the existing one when there).</summary>
		public static Repository CloneRepositoryForBackup(string repositoryName, string backupPath)
		{
			string path = Path.Combine(backupPath, repositoryName);
			if (!Repository.IsValid(path))
				Repository.Clone(CloudRepositoryPath(repositoryName), path);
			return new Repository(path);
		}

		/// <summary>A shared job of the catalog received into the project: its folder, clone and files.</summary>
		public static SharedJob CloneJobFromCloudRepository(ScrText project, SharedJobCatalog catalogItem)
		{
			Directory.CreateDirectory(PathUtilities.GetJobDirectory(project, catalogItem.JobName));
			var job = new SharedJob(new Job(catalogItem.JobName, project));
			Directory.CreateDirectory(Path.GetDirectoryName(job.RemoteDirectory));
			Repository.Clone(CloudRepositoryPath(catalogItem.RepositoryName), job.RemoteDirectory);
			// The job's specifications and settings first: its folders depend on them (a diglot job has more), its repository's name on its guid.
			foreach (string file in new[] { PathUtilities.JOB_SPECS_INI_FILE, PathUtilities.JOB_SETTINGS_FILE })
				File.Copy(Path.Combine(job.RemoteSpecificationsDirectory, file), Path.Combine(job.LocalSpecificationsDirectory, file));
			job.MakeManyDirectories();
			job.UnPackGitRepo();
			return job;
		}
	}
}
