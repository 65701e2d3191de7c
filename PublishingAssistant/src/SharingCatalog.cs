// A user's catalog of the shared jobs he may receive: the file SendReceiveCatalog.xml in the
// user's catalog repository (SRC_<user>, see SharingUtilities), kept in a local clone under the
// writable data folder and pushed after each change.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using LibGit2Sharp;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Holds one user's catalog in memory; every change goes through AddJobAndPush,
	/// RemoveJobAndPush or GlobalArchiveActivateJob, and each of them rewrites the whole XML file,
	/// commits it and pushes it.
	/// </summary>
	public class SharingCatalog
	{
		/// <summary>
		/// Chooses both the local folder and the repository name, and is written as the User
		/// attribute of the root element.
		/// </summary>
		public readonly string UserName;

		/// <summary>The jobs by project guid, then job guid.</summary>
		public readonly Dictionary<HexId, Dictionary<HexId, SharedJobCatalog>> catalog = new Dictionary<HexId, Dictionary<HexId, SharedJobCatalog>>();

		/// <summary>
		/// Instances come only from Load and MakeEmptyRepository, and each starts with an empty
		/// dictionary.
		/// </summary>
		private SharingCatalog(string userName)
		{
			UserName = userName;
		}

		/// <summary>
		/// Each user gets a separate folder under Catalogs, so several users' catalogs can sit side
		/// by side on one machine.
		/// </summary>
		private static string LocalDirectory(string userName) =>
			Path.Combine(PathUtilities.WritableDataDirectory, PathUtilities.SEND_RECEIVE_SUBDIRECTORY, "Catalogs", SharingUtilities.CatalogRepositoryName(userName));

		private string CatalogFile => Path.Combine(LocalDirectory(UserName), PathUtilities.SEND_RECEIVE_CATALOG_FILE);

		/// <summary>The user's catalog as the cloud has it (empty when the user has none yet).</summary>
		public static SharingCatalog Load(string userName)
		{
			var result = new SharingCatalog(userName);
			string repositoryName = SharingUtilities.CatalogRepositoryName(userName);
			string local = LocalDirectory(userName);
			// When the cloud has no repository, nothing is cloned or pulled; a catalog file
			// already in the local folder is still read, and with no such file the catalog stays
			// empty.
			if (SharingUtilities.CloudRepositoryExists(repositoryName))
			{
				// A leftover folder that is not a valid repository is deleted first, because
				// LibGit2Sharp will not clone into a non-empty directory.
				if (!Repository.IsValid(local))
				{
					if (Directory.Exists(local))
						FileUtils.SHDeleteFolderNoFallback(local);
					Repository.Clone(SharingUtilities.CloudRepositoryPath(repositoryName), local);
				}
				else
				{
					// A repository with no commit yet has a null Tip, so the pull is skipped.
					using (var repo = new Repository(local))
						if (repo.Head.Tip != null)
							SharingUtilities.PullChanges(repo);
				}
			}
			if (File.Exists(result.CatalogFile))
				result.Read(XDocument.Load(result.CatalogFile));
			return result;
		}

		/// <summary>An empty catalog repository for the user in the cloud.</summary>
		public static void MakeEmptyRepository(string userName)
		{
			// Writes a file that holds only the root element with its User attribute, then creates
			// the repositories from that folder.
			var catalog = new SharingCatalog(userName);
			Directory.CreateDirectory(LocalDirectory(userName));
			catalog.Write();
			SharingUtilities.CreateRepositories(LocalDirectory(userName), SharingUtilities.CatalogRepositoryName(userName));
		}

		public static void CreateCatalogAndPush(string userName)
		{
			// A catalog that already exists in the cloud is left untouched.
			if (!SharingUtilities.CloudRepositoryExists(SharingUtilities.CatalogRepositoryName(userName)))
				MakeEmptyRepository(userName);
		}

		/// <summary>The job's entry (users, versions, ...) written into the catalog of each user who may use it.</summary>
		public static void UpdateCatalogAndPush(SharedJob job)
		{
			// Every key of the job's permissions counts as a user, whatever permission it carries.
			var permissions = job.JobPermissions;
			var users = permissions.Permissions.Keys.ToList();
			foreach (string user in users)
			{
				CreateCatalogAndPush(user);
				var catalog = Load(user);
				// The entry lists all of the job's users, and Archived is copied from this user's
				// existing entry, so re-sharing a job does not make it active again. With users A
				// and B, the code runs two loads and two pushes, and each entry gets Users = [A,
				// B].
				var item = new SharedJobCatalog(job, users) { Archived = catalog.IsArchived(job) };
				catalog.AddJobAndPush(item);
			}
		}

		public IEnumerable<SharedJobCatalog> ListRemoteJobs() => catalog.Values.SelectMany(jobs => jobs.Values);

		/// <summary>The catalog's jobs whose project is here (by guid), with that project.</summary>
		public IEnumerable<Tuple<ScrText, SharedJobCatalog>> ListAvailableRemoteJobs()
		{
			foreach (var item in ListRemoteJobs())
			{
				// Jobs whose project guid matches no project on this machine are skipped.
				ScrText project = ScrTextCollection.FindById(item.ProjectGuid);
				if (project != null)
					yield return Tuple.Create(project, item);
			}
		}

		/// <summary>
		/// Matches by repository name rather than by guids, and takes the first match.
		/// </summary>
		public SharedJobCatalog JobCatalogItem(SharedJob job) =>
			ListRemoteJobs().FirstOrDefault(j => j.RepositoryName == job.RepositoryName);

		public List<string> GetUsersWithAccess(SharedJob job) => JobCatalogItem(job)?.Users ?? new List<string>();

		public bool IsArchived(SharedJob job) => JobCatalogItem(job)?.Archived ?? false;

		public void AddJobAndPush(SharedJobCatalog item)
		{
			// An entry with the same project and job guid is replaced, so adding a job twice
			// leaves one entry.
			if (!catalog.TryGetValue(item.ProjectGuid, out var jobs))
				catalog[item.ProjectGuid] = jobs = new Dictionary<HexId, SharedJobCatalog>();
			jobs[item.JobGuid] = item;
			WriteAndPush();
		}

		public void RemoveJobAndPush(string repositoryName)
		{
			// Keys are copied with ToList before removal because a dictionary cannot change while
			// it is being enumerated. A project's dictionary stays in place even when it becomes
			// empty, and the file is rewritten and pushed even when nothing matched.
			foreach (var jobs in catalog.Values)
				foreach (var key in jobs.Where(j => j.Value.RepositoryName == repositoryName).Select(j => j.Key).ToList())
					jobs.Remove(key);
			WriteAndPush();
		}

		/// <summary>The job taken out of the catalogs of all its users.</summary>
		public void GlobalRemoveJob(SharedJob job)
		{
			// This user is added so that their own catalog is cleared too, and Distinct keeps each
			// user to one pass. Every catalog, this user's included, is reloaded; this instance's
			// dictionary is not changed.
			foreach (string user in GetUsersWithAccess(job).Concat(new[] { UserName }).Distinct())
				Load(user).RemoveJobAndPush(job.RepositoryName);
		}

		/// <summary>The job marked archived (or active) in the catalogs of all its users.</summary>
		public void GlobalArchiveActivateJob(HexId projectGuid, HexId jobGuid, string friendlyName, bool archive)
		{
			// The list of users comes from this catalog's entry, so the job must be in this user's
			// catalog.
			if (!catalog.TryGetValue(projectGuid, out var jobs) || !jobs.TryGetValue(jobGuid, out var item))
				throw new InvalidPADataException("The job " + friendlyName + " is not in the send/receive catalog.",
					string.Format(NetLoc.Localizer.Str("The job {0} is not in the send/receive catalog."), friendlyName));
			foreach (string user in (item.Users ?? new List<string>()).Concat(new[] { UserName }).Distinct())
			{
				// This instance is updated in place, while other users' catalogs are loaded. A
				// user whose catalog lacks the entry is skipped without a write.
				var userCatalog = user == UserName ? this : Load(user);
				if (userCatalog.catalog.TryGetValue(projectGuid, out var userJobs) && userJobs.TryGetValue(jobGuid, out var userItem))
				{
					userItem.Archived = archive;
					userCatalog.WriteAndPush();
				}
			}
		}

		public string ToDebugString() =>
			UserName + ": " + string.Join("; ", ListRemoteJobs().Select(j => j.FriendlyName + (j.Archived ? " (archived)" : "") + " " + j.RepositoryName));

		private void WriteAndPush()
		{
			// The folder must exist before Write saves into it.
			Directory.CreateDirectory(LocalDirectory(UserName));
			Write();
			using (var repo = SharingUtilities.InitializeOrGetLocalRepository(LocalDirectory(UserName)))
			{
				SharingUtilities.CommitChangesToLocalRepository(repo, "Catalog");
				// Push happens only when the repository has an origin remote; without one the
				// commit stays local.
				if (repo.Network.Remotes["origin"] != null)
					SharingUtilities.PushChanges(repo);
			}
		}

		private void Write()
		{
			// The element names must match those in Read. XElement writes the Archived bool as
			// "true" or "false", and Read compares against "true".
			var root = new XElement("SendReceiveCatalog", new XAttribute("User", UserName));
			foreach (var item in ListRemoteJobs())
				root.Add(new XElement("Job",
					new XElement("ProjectName", item.ProjectName), new XElement("ProjectGuid", item.ProjectGuid?.ToString()),
					new XElement("JobName", item.JobName), new XElement("JobUniqueMD5", item.JobUniqueMD5),
					new XElement("JobGuid", item.JobGuid?.ToString()), new XElement("IDRelease", item.IDRelease),
					new XElement("IDRegion", item.IDRegion), new XElement("PADataVersion", item.PADataVersion),
					new XElement("PAProgramVersion", item.PAProgramVersion), new XElement("Archived", item.Archived),
					new XElement("Administrator", item.Administrator), new XElement("RepositoryName", item.RepositoryName),
					new XElement("Users", (item.Users ?? new List<string>()).Select(u => new XElement("User", u)))));
			new XDocument(root).Save(CatalogFile);
		}

		private void Read(XDocument document)
		{
			foreach (var job in document.Root.Elements("Job"))
			{
				// A missing element reads as "".
				string Value(string name) => (string)job.Element(name) ?? "";
				var item = new SharedJobCatalog
				{
					ProjectName = Value("ProjectName"),
					ProjectGuid = HexId.FromStr(Value("ProjectGuid")),
					JobName = Value("JobName"),
					JobUniqueMD5 = Value("JobUniqueMD5"),
					JobGuid = HexId.FromStr(Value("JobGuid")),
					IDRelease = Value("IDRelease"),
					IDRegion = Value("IDRegion"),
					PADataVersion = Value("PADataVersion"),
					PAProgramVersion = Value("PAProgramVersion"),
					Archived = Value("Archived") == "true",
					Administrator = Value("Administrator"),
					RepositoryName = Value("RepositoryName"),
					Users = job.Element("Users")?.Elements("User").Select(u => u.Value).ToList() ?? new List<string>(),
				};
				// When two Job elements share a project and job guid, the later one wins.
				if (!catalog.TryGetValue(item.ProjectGuid, out var jobs))
					catalog[item.ProjectGuid] = jobs = new Dictionary<HexId, SharedJobCatalog>();
				jobs[item.JobGuid] = item;
			}
		}
	}
}
