/*
 * Uploads bundle files and metadata updates to the DBL uploader API, and reads entry metadata and
 * archivist organizations from it. An upload gathers whole-file and per-block MD5 checksums and
 * cross-checks them against the manifest. It then resumes a matching job from the server's job
 * list or creates a new one, waits until the job leaves "preparing", and claims any unclaimed
 * atoms. Next it posts the bytes of each owned atom, read from the local file that has the same
 * checksum, and finally marks the job completed and waits until it leaves "completing". A
 * metadata-only update runs the same create-and-complete cycle without posting atoms. The shared
 * client and the user's tokens are used by every uploader call.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using System.Xml.XPath;
using Newtonsoft.Json.Linq;
using NetLoc;
using Paratext.Data;
using Paratext.Base.DBLServices;
using Paratext.Data.DBLServices;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.RegistryServerAccess;
using PtxUtils;
using PtxUtils.Progress;
using static System.Diagnostics.ProcessExtensions;
using static System.Math;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Instances hold one user and one uploader client, while the checksum, URL and manifest
	/// helpers are static and need no instance.
	/// </summary>
	public class Archiver
	{
		/// <summary>
		/// Rooted at the API server, with every uploader path ("api/uploader/jobs/...") appended
		/// relative to it; GetMetadata and GetEntryArchivistOrgUids build their own clients with
		/// other base URLs.
		/// </summary>
		private readonly RESTClient client;
		/// <summary>
		/// Supplies the JWT token for bearer headers and the username and key for the archivist
		/// query; the login check may set tokens on this object.
		/// </summary>
		private DBLUser user;

		/// <summary>
		/// Block size passed to the per-block MD5 calculation; as 5 * 1024 * 1024 bytes, a 12 MiB
		/// file hashes as blocks of 5, 5 and 2 MiB.
		/// </summary>
		public const long atomBlockSize = 5242880L;

		/// ------------------------------------------------------------------------------------
		public Archiver(DBLUser user)
		{
			client = new RESTClient(InternetAccess.DBLApiServer,
				ApplicationProduct.DefaultVersion);
			this.user = user;

			// From http://guides.github.com/overviews/check-status.html
			// -----  Each resource's rate limit has it's own timeout. ----- 
			// This tells you to wait five minutes if you go over a resource limit.
			// Since the time period for our methods call will not exceed the rate limit, we don't need to implement
			// a wait and test time for retrying so setting the timeout here is fine.
			// Setting timeout to 5 minutes
			client.Timeout = 300000;
		}

		/// <summary>
		/// Chooses the path segment used by CreateDBLMetadataClient.
		/// </summary>
		public enum EntriesApiSelection
		{
			OwnedEntries,
			ArchivableEntries,
		}

		/// <summary>
		/// Returns metadata.xml for the given revision, or null for 403, 401 or 404 when
		/// catchCommonHttpExceptions is set; other HTTP errors are rethrown.
		/// </summary>
		public string GetMetadata(HexId id, string revision = "latest", bool catchCommonHttpExceptions = true,
			EntriesApiSelection entriesApiSelection = EntriesApiSelection.ArchivableEntries)
		{
			var client = CreateDBLMetadataClient(id, revision, entriesApiSelection);
			try
			{
				var cgiCallOptions = new RESTClient.CgiCallOptions();
				// Login is attempted only when no token exists yet; if there is still no token
				// afterwards, the request goes out without an Authorization header.
				if (user.JwtAuthToken == null)
					DBLLoginForm.CheckLoginAndSetAuthTokens(user);
				if (user.JwtAuthToken != null)
					cgiCallOptions.Headers = CreateAuthHeaders(user);
				var result = client.Get(cgiCallOptions, "metadata.xml");
				return result;
			}
			catch (HttpException e)
			{
				if (catchCommonHttpExceptions &&
					(e.Code == HttpStatusCode.Forbidden || e.Code == HttpStatusCode.Unauthorized || e.Code == HttpStatusCode.NotFound))
					return null;
				throw;
			}
		}

		/// <summary>
		/// Any enum value without a case here throws NotImplementedException, so a new
		/// EntriesApiSelection member needs a matching URL segment.
		/// </summary>
		private static string GetEntriesApiSelectionToUrlPartString(EntriesApiSelection entriesApiSelection)
		{
			switch (entriesApiSelection)
			{
				case EntriesApiSelection.OwnedEntries:
					return "owned_entries";
				case EntriesApiSelection.ArchivableEntries:
					return "archivable_entries";
				default:
					throw new NotImplementedException($"{entriesApiSelection}");
			}
		}

		public static RESTClient CreateDBLMetadataClient(HexId id, string revision = "latest",
			EntriesApiSelection entriesApiSelection = EntriesApiSelection.ArchivableEntries)
		{
			var entriesApiSelectionPart = GetEntriesApiSelectionToUrlPartString(entriesApiSelection);
			// For example, with the defaults the base becomes
			// "api/entries/archivable_entries/{id}/revisions/latest/", and GetMetadata appends
			// "metadata.xml" to it.
			var client = new RESTClient(InternetAccess.DBLApiServer + $"api/entries/{entriesApiSelectionPart}/{id}/revisions/{revision}/",
				ApplicationProduct.DefaultVersion);

			return client;
		}

		public List<string> GetEntryArchivistOrgUids(HexId entryId)
		{
			// Get all organizations an entry was (most recently) archived to
			// Openness of entries to archives is equal to openness of bundles to archives
			// Looking into historically archived entries is more complicated and currently
			// not supported.
			var client = new RESTClient(InternetAccess.ParatextDBLServer,
				ApplicationProduct.DefaultVersion);
			// Authenticates with email and key query arguments rather than the bearer header used
			// by the uploader calls.
			var json = client.Get(new RESTClient.CgiCallOptions() { UnsafeTraceField = "key" },
				$"api/entries/{entryId}/revisions/latest/",
				"email", user.Username,
				"key", user.DBLKey);
			var jo = JObject.Parse(json);
			var archivistOrgs = JsonServices.GetArray(jo, "archivist_organizations");
			var orgList = new List<string>();
			foreach (var archivistOrgUri in archivistOrgs)
			{
				// Each array entry is an organization URL; only the uid parsed out of it is kept,
				// in array order.
				var archivistOrgId = DBLOrgServices.GetOrgUidInUrl((string)archivistOrgUri);
				orgList.Add(archivistOrgId);
			}
			return orgList;
		}

		public static string GetUrlToDBLEntry(HexId dblId)
		{
			return $"{InternetAccess.DBLWebsiteUrl}entry?id={dblId}";
		}

		public static void LaunchBrowser(HexId id)
		{
			// A Win32Exception from opening the browser is only traced; other exceptions propagate
			// to the caller.
			var strURL = GetUrlToDBLEntry(id);
			try
			{
				OpenLinkInSystemBrowser(strURL);
			}
			catch (Win32Exception e)
			{
				Trace.TraceError("Error launching web page {0} : {1}", strURL,
					e.Message);
			}
		}

		/// <returns>response status</returns>
		public XDocument CallUpdateMetadata(string metadata)
		{
			// Returns null when the login check fails; otherwise a fresh client GUID is used,
			// because this path never resumes an existing job.
			if (!DBLLoginForm.CheckLoginAndSetAuthTokens(user))
				return null;
			var authHeaders = CreateAuthHeaders(user);
			var clientId = CreateClientId();

			var dblMetadataResultXml = JobUpdateMetadata(authHeaders, clientId, metadata);
			return dblMetadataResultXml;
		}

		/// <summary></summary>
		/// <param name="filePaths">The first file path is expected to be the metadata file, and the
		/// rest, the bundle resources</param>
		internal void UploadBundle(IList<string> filePaths, string metadata)
		{
			// When the login check fails, nothing is uploaded and no exception is raised.
			if (!DBLLoginForm.CheckLoginAndSetAuthTokens(user))
				return;
			// Checksums are lowercased; the manifest is checked twice, first against the metadata
			// being sent and then against the metadata the server returns for the job, so a
			// resumed job whose files differ fails before any bytes are posted.
			var calculatedChecksums = GatherFileChecksums(filePaths);
			CheckManifestFoundInFiles(DBLMetadata.Create(metadata), calculatedChecksums.ChecksumsToFilePaths,
				" (from Metadata to Upload)");
			var authHeaders = CreateAuthHeaders(user);

			var jobSpec = CreateOrResumeJob(metadata, authHeaders, out var resumedJob);
			GetJobAndClientIds(jobSpec.Root, out var jobId, out var clientIdFromJobResponse);
			var dblMetadataFromResponse = DBLMetadata.Create(jobSpec.XPathSelectElement("/job/DBLMetadata"));
			CheckManifestFoundInFiles(dblMetadataFromResponse, calculatedChecksums.ChecksumsToFilePaths,
				$" (from Metadata in Job {jobId} Client {clientIdFromJobResponse})");

			ClaimAndPostRemainingAtoms(authHeaders, clientIdFromJobResponse, jobId, jobSpec,
				(IReadOnlyDictionary<string, string>)calculatedChecksums.ChecksumsToFilePaths);

			// A resumed job still carries the metadata it was created with, so after its atoms are
			// done a separate metadata-update job sends the current metadata.
			if (resumedJob)
				JobUpdateMetadata(authHeaders, clientIdFromJobResponse, metadata);
		}

		public static IDictionary<string, string> CreateAuthHeaders(DBLUser user) => new Dictionary<string, string>
			{ { "Authorization", $"Bearer {user.JwtAuthToken}" } };

		/// <summary>
		/// Creates a job without the force flag, waits until it leaves "preparing", marks it
		/// completed and waits until it leaves "completing"; it returns the last job XML seen.
		/// </summary>
		private XDocument JobUpdateMetadata(IDictionary<string, string> authHeaders, string clientId, string metadata)
		{
			using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Requesting DBL to update metadata")))
			{
				var jobRequestSpec = ConvertMetadataToJobRequestSpec(metadata, clientId);
				var jobSpec = CreateUploadJobAndWaitUntilDonePreparing(authHeaders, jobRequestSpec);
				GetJobAndClientIds(jobSpec.Root, out var jobId, out var jobClientId);
				var dblMetadataResultXml = PostJobCompletedAndWaitUntilCompleted(authHeaders, jobId, jobClientId);
				return dblMetadataResultXml;
			}
		}

		/// <summary>
		/// Atoms keep the document order of the &lt;atom&gt; children, which
		/// ClaimAndPostRemainingAtoms relies on when it walks the local file sequentially.
		/// </summary>
		private static IList<IManifestResourceAtom> CreateAtoms(XElement xeResource)
		{
			var atoms =
				new List<IManifestResourceAtom>(
					xeResource.Elements("atom").Select(ManifestResourceAtom.Create));
			return atoms;
		}

		private IList<ManifestResourceWithAtoms> CreateManifestResourcesWithAtoms(XDocument jobSpec)
		{
			// Resources are collected at any depth below the manifest, including those nested
			// inside other elements.
			return
				new List<ManifestResourceWithAtoms>(
					jobSpec.XPathSelectElements("/job/DBLMetadata/manifest//resource").Select(ManifestResourceWithAtoms.Create));
		}

		/// <summary>
		/// Note that, if the 'origJobSpec' has a different status from the specified <paramref name="status"/>
		/// then polling will be skipped in favor of using the original job specification which was passed in.
		/// </summary>
		private XDocument PollUntilJobIsNoLongerStatus(string status,
			IDictionary<string, string> authHeaders, XDocument origJobSpec)
		{
			// The root must carry an id attribute; polling happens only while the job's current
			// status equals the given one.
			GetJobAndClientIds(origJobSpec.Root, out var jobId, out var clientId);

			if (origJobSpec?.Root?.Attribute("status")?.Value == status)
			{
				using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Waiting for job to be ready...")))
				{
					var tries = 0;
					const double seconds = 5;
					// Makes at most five polls one second apart, using the brief job view, and
					// returns the first spec whose status differs, including a missing status.
					for (; tries < seconds; tries++)
					{
						Thread.Sleep(TimeSpan.FromSeconds(1.0));
						var updatedJobSpec = GetJob(authHeaders, jobId, clientId, true);
						var newStatus = updatedJobSpec?.Root?.Attribute("status")?.Value;
						if (newStatus != status)
							return updatedJobSpec;
					}

					// The loop exits without returning only when tries has reached 5, so this
					// branch always throws and reports Floor(5) seconds.
					if (tries >= 3)
					{
						var secs = Floor(seconds);
						throw new Exception(
							String.Format(Localizer.Str("Upload Job is still {0} after {1} seconds. Click the Create button to try again."),
								status, secs));
					}
				}
			}

			// Reached when the incoming spec already had a different status, so no request is
			// made.
			return origJobSpec;
		}

		/// <summary>
		/// Claims atoms if needed, then posts every atom this client owns, and finally requests
		/// completion; checksums maps lowercased checksums to local file paths.
		/// </summary>
		private void ClaimAndPostRemainingAtoms(
			IDictionary<string, string> authHeaders, string clientId, string jobId,
			XDocument origJobSpec,
			IReadOnlyDictionary<string, string> checksums)
		{
			var manifestResourcesWithAtoms = CreateManifestResourcesWithAtoms(origJobSpec);

			// The XML returned from claiming has the same structure as that returned from the original request.
			// This makes it hard to work with in this instance. It also doesn't claim everything!
			// It just claims up to one atom's worth at a time?? And it's horrendously slow when claiming
			// dealing with many atoms. So, I've moved this operation here so it is immediately followed
			// by posting all the atoms.
			XDocument jobSpec;
			// Claiming is requested only when some atom is Unclaimed; otherwise the spec passed in
			// is reused as is.
			if (manifestResourcesWithAtoms.Any(mr => mr.Atoms.Any(a => a.Status == AtomStatus.Unclaimed)))
				using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Claiming files...")))
					jobSpec = JobClaimAllAtoms(authHeaders, jobId, clientId);
			else
				jobSpec = origJobSpec;

			var manifestResourcesWithAtomsClaimed = CreateManifestResourcesWithAtoms(jobSpec);

			// The atoms should all be claimed by us now...
			var allAtoms = manifestResourcesWithAtomsClaimed.SelectMany(mr => mr.Atoms).ToList();
			// Owned atoms are the ones this client must send; Complete atoms, for example from an
			// earlier attempt, are not re-sent.
			var ownedAtoms = allAtoms.Where(a => a.Status == AtomStatus.Owned).ToList();

			// If nothing is owned after claiming, there is nothing to send. The job is then
			// marked completed here only when every atom is already complete.
			if (ownedAtoms.Count <= 0)
			{
				// With no owned atoms, completion is requested only if every atom is Complete; if
				// any atom is in another state, the method returns without completing the job.
				if (allAtoms.All(a => a.Status == AtomStatus.Complete))
					using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Requesting to process files")))
						PostJobCompletedAndWaitUntilCompleted(authHeaders, jobId, clientId);
				return;
			}

			var manifestResourcesWithAtomsOwned = manifestResourcesWithAtomsClaimed
				.Where(mr => mr.Atoms.Any(a => a.Status == AtomStatus.Owned)).ToList();
			// Progress starts at the bytes already uploaded: a 12 MiB job with 7 MiB owned begins
			// at 5 MiB.
			var totalBytesInAtoms = SumBytes(allAtoms);
			var totalOwnedBytesInAtoms = SumBytes(ownedAtoms);
			var totalAlreadyUploadedBytesInAtoms = totalBytesInAtoms - totalOwnedBytesInAtoms;
			using (var progress = Progress.Mgr.StartTask(0, (int)totalBytesInAtoms, Localizer.Str("Uploading file")))
			{
				var bytesSoFar = totalAlreadyUploadedBytesInAtoms;
				
				foreach (var mr in manifestResourcesWithAtomsOwned)
				{
					// The manifest checksum is lowercased to match the gathered keys; if no
					// gathered file has this checksum, the indexer throws KeyNotFoundException.
					var checksum = mr.Checksum.ToLowerInvariant();
					var filePath = checksums[checksum];
					using (var fs = File.OpenRead(filePath))
					{
						// For each even unowned part, skip it
						foreach (var atom in mr.Atoms)
						{
							// The stream position tracks atom offsets, so non-owned atoms are
							// skipped by seeking past their size; this works only if atoms are
							// listed in file order and their sizes are exact.
							if (atom.Status != AtomStatus.Owned)
							{
								// advance fs by atom's size
								fs.Position += atom.Size;
								continue;
							}
							
							var sizeInKB = atom.Size / 1024;
							var fileName = Path.GetFileName(mr.Uri);
							var atomUri = string.Join("/", fileName, atom.Id);
							// break this file into atom-sized blocks and upload them
							var bytesLeftInAtom = totalBytesInAtoms - bytesSoFar;

							progress.Value = (int)bytesSoFar;

							// Each atom is buffered fully in memory, one byte read at a time,
							// before it is posted.
							var bytes = new byte[atom.Size];
							progress.Text = string.Format(Localizer.Str("Buffering '{0}' ({1} K)"), atomUri, sizeInKB);
							for (var i = 0; i < bytes.Length; i++)
							{
								var val = (byte)fs.ReadByte();
								bytes[i] = val;
							}
							progress.Text = String.Format(Localizer.Str("Uploading '{0}' ({1} K) {2} K left"), atomUri, sizeInKB,
								bytesLeftInAtom / 1024);
							// The XML response from the atom post is not used.
							PostAtomBytes(authHeaders, jobId, clientId, mr, atom,
								bytes);
							bytesSoFar += atom.Size;
						}
						progress.Value = (int)bytesSoFar;
					}
				}
			}

			using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Requesting to process files")))
				PostJobCompletedAndWaitUntilCompleted(authHeaders, jobId, clientId);
		}

		private static long SumBytes(IEnumerable<IManifestResourceAtom> atoms) => atoms.Sum(a => a.Size);

		/// <summary>
		/// Lists this entry's jobs, newest "created" value first, by string order, and fetches each
		/// one in full. The first job with the same metadata id is resumed if its manifest
		/// checksums match. If they do not match, that job is canceled and the search stops, so a
		/// new job is created.
		/// </summary>
		private XDocument CreateOrResumeJob(string metadata,
			IDictionary<string, string> authHeaders,
			out bool resumedJob)
		{
			// Use an unrecognized clientGuid at creation time so that we can recognize and re-use this job
			// on a subsequent attempt.
			var clientId = CreateClientId();
			var jobSpec = ConvertMetadataToJobRequestSpec(metadata, clientId);

			XDocument addedJobSpec;
			using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Querying for any incomplete upload")))
			{
				var requestedDblMetadata = DBLMetadata.Create(jobSpec.XPathSelectElement("/job-request/DBLMetadata"));
				var jobSpecStubs = GetJobStubs(authHeaders, requestedDblMetadata.Id);
				XDocument resumedJobSpec = null;
				resumedJob = false;
				foreach (var jobSpecStub in jobSpecStubs.XPathSelectElements("//job").OrderByDescending(e =>
					e.Attribute("created")?.Value))
				{
					GetJobAndClientIds(jobSpecStub, out var jobId, out var jobClientId);
					var oldJobSpec = GetJob(authHeaders, jobId, jobClientId);
					var oldDblMetadata = DBLMetadata.Create(oldJobSpec.XPathSelectElement("/job/DBLMetadata"));
					// Jobs for a different metadata id are skipped.
					if (oldDblMetadata.Id != requestedDblMetadata.Id)
						continue;

					if (!ArchiverServices.DoMatchManifestChecksums(oldDblMetadata.ManifestResources, requestedDblMetadata.ManifestResources))
					{
						// cancel estabilished but different upload from this client
						JobCancel(authHeaders, jobId);
						break;
					}

					resumedJob = true;
					resumedJobSpec = oldJobSpec;
					break;
				}
				if (resumedJobSpec != null)
					return resumedJobSpec;
			}

			// -----  Create the job. The URL to the job is in the response header Location.
			addedJobSpec = CreateUploadJobAndWaitUntilDonePreparing(authHeaders, jobSpec);
			// The spec returned after polling may be the brief view, so the full job is fetched
			// again to obtain the manifest and its atom statuses.
			GetJobAndClientIds(addedJobSpec.Root, out var jobId2, out var clientIdFromJobResponse);
			var resultXmlJobSpec = GetJob(authHeaders, jobId2, clientIdFromJobResponse);
			return resultXmlJobSpec;
		}

		/// <summary>
		/// A new random GUID is made on each call, so two calls never share a client id.
		/// </summary>
		private static string CreateClientId() => Guid.NewGuid().ToString();

		private XDocument PostAtomBytes(IDictionary<string, string> authHeaders,
			string jobId, string clientId,
			ManifestResourceWithAtoms resource, IManifestResourceAtom atom,
			byte[] atomBytes)
		{
			// The URL has the form jobs/{jobId}/{resource full uri}/{atom id}; the bytes are sent
			// as a form file part named "atom", with the resource URI as its file name and the
			// resource's MIME type.
			var atomFullUriPath = GetAtomFullUriPath(resource, atom);
			var resourceUri = resource.Uri;
			var mimeType = resource.MimeType;
			var uploadFileData = new[] { RESTClient.EncodeFile("atom",
				resourceUri,
				atomBytes,
				mimeType) };
			var xmlAtomResult = client.PostMultiPartFormData(
				new RESTClient.CgiCallOptions() { Headers = authHeaders },
				"api/uploader/jobs/" + jobId + "/" + atomFullUriPath,
				new Dictionary<string, string> { { "client", clientId } },
				uploadFileData);
			return XDocument.Parse(xmlAtomResult);
		}

		private void JobCancel(IDictionary<string, string> authHeaders, string oldJobEntryId)
		{
			// The cancel request sends only the status field, with no client argument.
			using (Progress.Mgr.StartIndefiniteTask(Localizer.Str("Canceling an obsolete upload")))
			{
				client.Post(new RESTClient.CgiCallOptions() { Headers = authHeaders },
					"api/uploader/jobs/" + oldJobEntryId,
					"status", "canceled");
			}
		}

		/// <summary>
		/// Adds a uid filter only when an entry id is given; otherwise the server's unfiltered job
		/// list is requested.
		/// </summary>
		private XDocument GetJobStubs(IDictionary<string, string> authHeaders, HexId entryId = null)
		{
			var restOptions = new List<string>();
			if (entryId != null)
				restOptions.AddRange(new[] {"uid", entryId.ToString() });
			var jobSpecStubsEtc = client.Get(new RESTClient.CgiCallOptions() { Headers = authHeaders },
				"api/uploader/jobs",
				restOptions.ToArray());
			var jobSpecStubsEtcXml = XDocument.Parse(jobSpecStubsEtc);
			return jobSpecStubsEtcXml;
		}

		private static void GetJobAndClientIds(XElement job, out string jobId, out string clientId)
		{
			// A missing id attribute throws here, while a missing client element yields a null
			// clientId.
			jobId = job.Attribute("id").Value;		// jobId always for an actual job
			clientId = job.Element("client")?.Value;	// grab client used to create the job
		}

		private XDocument JobClaimAllAtoms(IDictionary<string, string> authHeaders, string jobId,
			string clientId)
		{
			var result = client.Post(new RESTClient.CgiCallOptions() { Headers = authHeaders },
				"api/uploader/jobs/" + jobId + "/claim",
				"client", clientId);
			var jobSpec = XDocument.Parse(result);
			return jobSpec;
		}

		private XDocument PostJobCompleted(IDictionary<string, string> authHeaders, string jobId,
			string clientId)
		{
			var resultXmlJobCompleted = client.Post(new RESTClient.CgiCallOptions() { Headers = authHeaders },
				"api/uploader/jobs/" + jobId,
				"client", clientId,
				"status", "completed");
			var jobSpec = XDocument.Parse(resultXmlJobCompleted);
			return jobSpec;
		}

		private XDocument PostJobCompletedAndWaitUntilCompleted(IDictionary<string, string> authHeaders, string jobId, string clientId)
		{
			// Completion is posted first, and the job is then polled until it leaves "completing".
			var jobSpec = PostJobCompleted(authHeaders, jobId, clientId);
			return PollUntilJobIsNoLongerStatus("completing", authHeaders, jobSpec);
		}

		/// <summary>
		/// Within this class both calls go through CreateUploadJobAndWaitUntilDonePreparing with
		/// its false default, so the force pair is not sent on those paths.
		/// </summary>
		private XDocument CreateUploadJob(
			IDictionary<string, string> authHeaders,
			XDocument newJobRequest,
			bool forcePostResources = true)
		{
			// Resend the temporary jobs's DBLMetadata to the final job
			var request = new List<string>(new[] { "job", newJobRequest.ToString() });
			if (forcePostResources)
				request.AddRange(new[] { "force", "true" }); // Need to re-upload resources if exists but don't match

			var result = client.Post(new RESTClient.CgiCallOptions() { Headers = authHeaders },
				"api/uploader/jobs?",
				request.ToArray());
			var location = XDocument.Parse(result);
			return location;
		}

		private XDocument CreateUploadJobAndWaitUntilDonePreparing(
			IDictionary<string, string> authHeaders,
			XDocument newJobRequest,
			bool forcePostResources = false)
		{
			var jobSpec = CreateUploadJob(authHeaders, newJobRequest, forcePostResources);
			return PollUntilJobIsNoLongerStatus("preparing", authHeaders, jobSpec);
		}

		private XDocument GetJob(IDictionary<string, string> authHeaders,
			string jobId, string clientId, bool brief = false)
		{
			// The client id is always sent; "brief" is added only for the polling calls.
			var optionalArguments = new Dictionary<string, string> { { "client", clientId } };
			if (brief)
				optionalArguments["brief"] = "true";

			var jobSpecLocation = RESTClient.BuildCgiCall(
				"api/uploader/jobs/" + jobId,
				optionalArguments);

			var jobSpecResult = client.Get(new RESTClient.CgiCallOptions() { Headers = authHeaders }, jobSpecLocation);

			var jobSpec = XDocument.Parse(jobSpecResult);
			return jobSpec;
		}

		/// <summary>
		/// Walks up from the resource, prefixing each ancestor's uri, and stops at the first
		/// ancestor with no uri or an empty one. For example, a resource "a.usx" under a parent
		/// with uri "release" gives "release/a.usx/". The resource itself must have a uri
		/// attribute.
		/// </summary>
		public static string GetResourceFullUriPath(XElement resource)
		{
			var sb = new StringBuilder();
			var xeCur = resource;
			var uriValCur = xeCur.Attribute("uri").Value;
			do
			{
				sb.Insert(0, uriValCur + "/");
				xeCur = xeCur?.Parent;
				uriValCur = xeCur?.Attribute("uri")?.Value;
			} while (!String.IsNullOrEmpty(uriValCur));

			return sb.ToString();
		}

		private static string GetAtomFullUriPath(ManifestResourceWithAtoms parent, IManifestResourceAtom atom)
		{
			// Appends the atom id after a slash to the resource's FullUri.
			return parent.FullUri + "/" + atom.Id;
		}

		/// <summary>Returns a list of md5 strings. The first elements are the md5s of each atom-sized block,
		/// and the last element is the whole file's md5.</summary>
		public static IList<string> CalculateMd5ForAtomsThenFile(string filePath)
		{
			// The stream is disposed after hashing; the list has one entry per block followed by
			// the whole-file MD5.
			using (Stream hashStream = File.OpenRead(filePath))
			{
				var md5 = FileUtils.CalculateMd5PerBlockAndTotal(hashStream, atomBlockSize);
				var list = md5.Select(FileUtils.ConvertHashToString).ToList();
				return list;
			}
		}

		[Obsolete("Replace with Archiver.AtomPath.Create(filePath, iAtom)")]
		internal static string CreateFileOrAtomChecksumKey(string filePath, int iAtom = -1)
		{
			// A non-negative index gives "path/index" through AtomPath.ToString; a negative index
			// returns the path unchanged.
			if (iAtom >= 0)
				return Archiver.AtomPath.Create(filePath, iAtom).ToString();
			return filePath;
		}

		/// <summary>
		/// A single pass over a file fills both caches, so later file and atom lookups for that
		/// path read no data; GatherFileChecksums creates one instance per call.
		/// </summary>
		internal class Md5CacheForFileAndAtoms
		{
			internal string CalculateChecksum(
				string filePath)
			{
				// A cached file MD5 is returned directly; otherwise the file is hashed once and
				// the result read back from the cache.
				var md5 = fileMd5Cache.Get(filePath);
				if (md5 != null)
					return md5;
				// slow path
				LoadMd5Caches(filePath);
				return fileMd5Cache.Get(filePath);
			}

			private void LoadMd5Caches(string filePath)
			{
				var md5s = CalculateMd5ForAtomsThenFile(filePath);
				int iAtom = 0;
				var md5OfFile = md5s.Last();
				fileMd5Cache[filePath] = md5OfFile;
				// The last element is the whole-file MD5 and is excluded here; block MD5s are
				// stored under indices 0, 1, 2 and so on.
				foreach (var md5AtHere in md5s.Take(md5s.Count - 1))
					atomMd5Cache[AtomPath.Create(filePath, iAtom++)] = md5AtHere;
			}

			internal string CalculateChecksum(
				string filePath,
				int iAtom)
			{
				// A negative index asks for the whole-file checksum.
				if (iAtom < 0)
					return CalculateChecksum(filePath);

				var atomPath = AtomPath.Create(filePath, iAtom);
				var md5 = atomMd5Cache.Get(atomPath);
				if (md5 != null)
					return md5;

				// if we have file MD5 and iAtom falls within file then
				if (iAtom >= 0)
				{
					// Once the file is hashed, an uncached atom index is past the file's end:
					// index 0 falls back to the file MD5, and any other index returns null, which
					// ends GatherFileChecksums' atom loop.
					var fileMd5 = fileMd5Cache.Get(filePath);
					if (fileMd5 != null)
					{
						if (iAtom == 0) // handle file with only 1 atom
							return fileMd5; // as there's no need to look any further
						return null; // ... as iAtom doesn't exist in this file
					}
				}

				// slow path
				LoadMd5Caches(filePath);
				return atomMd5Cache.Get(atomPath);
			}

			private readonly IDictionary<string, string> fileMd5Cache = new Dictionary<string, string>();
			private readonly IDictionary<AtomPath, string> atomMd5Cache = new Dictionary<AtomPath, string>();
		}

		/// <summary>
		/// Tuple gives value equality and hashing, so two AtomPath objects with the same path and
		/// index find the same dictionary entry.
		/// </summary>
		public class AtomPath : Tuple<string, int>
		{
			public static AtomPath Create(string filePath, int iAtom) => new AtomPath(filePath, iAtom);
			private AtomPath(string filePath, int iAtom) : base(filePath, iAtom)
			{	}

			public string FilePath => Item1;
			public int AtomIndex => Item2;

			public override string ToString()
			{
				return $"{FilePath}/{AtomIndex}";
			}
		}

		/// <summary>
		/// Holds forward and reverse checksum maps as read-only views; when two files or atoms
		/// share a checksum, the reverse map keeps the later one.
		/// </summary>
		public class FileAndAtomChecksums
		{
			public FileAndAtomChecksums(
				IDictionary<string, string> filePathsToChecksums,
				IDictionary<AtomPath, string> atomPathsToChecksums,
				IDictionary<string, string> checksumsToFilePaths,
				IDictionary<string, AtomPath> checksumsToAtomPaths)
			{
				FilePathsToChecksums = new ReadOnlyDictionary<string, string>(filePathsToChecksums);
				AtomPathsToChecksums = new ReadOnlyDictionary<AtomPath, string>(atomPathsToChecksums);
				ChecksumsToFilePaths = new ReadOnlyDictionary<string, string>(checksumsToFilePaths);
				ChecksumsToAtomPaths = new ReadOnlyDictionary<string, AtomPath>(checksumsToAtomPaths);
			}

			public IReadOnlyDictionary<string, string> FilePathsToChecksums { get; }
			public IReadOnlyDictionary<string, string> ChecksumsToFilePaths { get; }
			public IReadOnlyDictionary<AtomPath, string> AtomPathsToChecksums { get; }
			public IReadOnlyDictionary<string, AtomPath> ChecksumsToAtomPaths { get; }
		}

		/// <param name="calculateMd5">
		///	if specified, this function should be faster than the default checksum calculation but
		///	the caller must ensure that filePaths is homogeneous regarding that it contains all
		///	bundle resources and not some other mix of files
		/// </param>
		public static FileAndAtomChecksums GatherFileChecksums(
			IList<string> filePaths,
			Func<string, int, string> calculateMd5 = null)
		{
			var filePathsToChecksums = new Dictionary<string, string>();
			var atomPathsToChecksums = new Dictionary<AtomPath, string>();
			var checksumsToFilePaths = new Dictionary<string, string>();
			var checksumsToAtomPaths = new Dictionary<string, AtomPath>();

			var cache = new Md5CacheForFileAndAtoms();
			// The default calculator shares one cache, so each file is read once for its file and
			// atom checksums together.
			if (calculateMd5 == null)
				calculateMd5 = (path, iAtom) => cache.CalculateChecksum(path, iAtom);

			using (var progress = Progress.Mgr.StartTask(0, filePaths.Count, null))
			{
				progress.Text = Localizer.Str("Gathering checksums");
				foreach (var filePath in filePaths)
				{
					// Index -1 requests the whole-file checksum.
					var fileMd5 = calculateMd5(filePath, -1);
					AddDictEntryAndReverseEntry(filePathsToChecksums, checksumsToFilePaths, filePath,
						fileMd5.ToLowerInvariant());
					var iAtom = 0;
					// Atom indices are tried from 0 upward until the calculator returns null.
					while(true)
					{
						var atomMd5 = calculateMd5(filePath, iAtom);
						if (atomMd5 == null)
							break;
						var atomPath = AtomPath.Create(filePath, iAtom);
						AddDictEntryAndReverseEntry(atomPathsToChecksums, checksumsToAtomPaths, atomPath,
							atomMd5.ToLowerInvariant());
						++iAtom;
					}

					progress.Incr(1);
				}

				return new FileAndAtomChecksums(filePathsToChecksums, atomPathsToChecksums, checksumsToFilePaths, checksumsToAtomPaths);
			}
		}

		private static void AddDictEntryAndReverseEntry<TKey, TValue>(IDictionary<TKey, TValue> dictionary,
			IDictionary<TValue, TKey> reverseDictionary, TKey key, TValue value)
		{
			// Both maps are written with the indexer, so duplicate keys or values overwrite
			// earlier ones instead of throwing.
			dictionary[key] = value;
			reverseDictionary[value] = key;
		}

		/// <summary>
		/// Cross checks that the metadata expected for a bundle has a URI for each file in the bundle
		/// </summary>
		public static void CheckManifestFoundInFiles(DBLMetadata dm, IReadOnlyDictionary<string, string> checksums,
			string context = "")
		{
			// Called with a checksum-to-path map: each key is compared with the lowercased
			// manifest checksums. The value, a file path, is held in `checksum`, and its file name
			// must equal the file name of the matching manifest URI. The first missing or
			// mismatched file throws.
			foreach (var checksumOfFile in checksums)
			{
				var checksum = checksumOfFile.Value;
				var found = dm.ManifestResources.Where(mr => mr.Checksum.ToLowerInvariant() == checksumOfFile.Key);
				var mr = found.FirstOrDefault();
				if (mr == null)
				{
					Trace.TraceError("Metadata manifest resources did not contain checksum for current bundle file {0} : {1}",
						checksum, context);
					throw new Exception(Localizer.Str("A resource file in the current bundle appears to be corrupt: ")+checksum);
				}
				var filename = Path.GetFileName(checksum);
				var mrUri = mr.Uri;
				var mrFilename = Path.GetFileName(mrUri);
				if (filename != Path.GetFileName(mrUri))
				{
					Trace.TraceError("Resource filename ({0}) does not match local filename ({1}) but has the same checksum: {2}  {3}",
						mrFilename, filename, mr, context);
					throw new Exception(
						string.Format(Localizer.Str("There seems to be a data file mismatch between {0} and {1}"), checksum,
							mrUri));
				}
			}
		}

		internal class ManifestResourceWithAtoms : ManifestResource, IManifestResourceWithAtoms
		{
			/// <summary>
			/// The uri, checksum and mimeType attributes are required; a missing size becomes -1.
			/// </summary>
			private ManifestResourceWithAtoms(XElement xeResource)
				: this(xeResource.Attribute("uri").Value,
					int.Parse(xeResource.Attribute("size")?.Value ?? "-1"),
					xeResource.Attribute("checksum").Value.ToLowerInvariant(),
					xeResource.Attribute("mimeType").Value,
					Archiver.CreateAtoms(xeResource),
					Archiver.GetResourceFullUriPath(xeResource))
			{}

			private ManifestResourceWithAtoms(string uri, long size, string checksum, string mimeType, IList<IManifestResourceAtom> atoms, string fullUri) : base(uri, size, checksum, mimeType)
			{
				Atoms = atoms;
				FullUri = fullUri;
			}

			public static ManifestResourceWithAtoms Create(XElement xeResource) => new ManifestResourceWithAtoms(xeResource);
			public static ManifestResourceWithAtoms Create(
				string uri,
				long size,
				string checksum,
				string mimeType,
				IList<IManifestResourceAtom> atoms,
				string fullUri) => new ManifestResourceWithAtoms(uri, size, checksum, mimeType, atoms, fullUri);

			public IList<IManifestResourceAtom> Atoms { get; }
			internal string FullUri { get; }
		}

		internal interface IManifestResourceWithAtoms : IManifestResource
		{
			IList<IManifestResourceAtom> Atoms { get; }
		}

		internal class ManifestResourceAtom : IManifestResourceAtom
		{
			private ManifestResourceAtom(XElement xeResourceAtom)
			{
				Id = xeResourceAtom.Attribute("id").Value;
				Size = int.Parse(xeResourceAtom.Attribute("size")?.Value ?? "-1");
				Checksum = (xeResourceAtom.Attribute("checksum")?.Value ?? "").ToLowerInvariant();
				// Status is parsed by name, case-insensitively, and an unknown or missing status
				// becomes None.
				Status = Enum.TryParse(xeResourceAtom.Attribute("status")?.Value ?? "", true, out AtomStatus status) ? status : AtomStatus.None;
			}

			private ManifestResourceAtom(string id, long size, string checksum, AtomStatus status)
			{
				Id = id;
				Size = size;
				Checksum = checksum;
				Status = status;
			}

			public static ManifestResourceAtom Create(XElement xeResourceAtom) => new ManifestResourceAtom(xeResourceAtom);
			public static ManifestResourceAtom Create(
				string id,
				long size,
				string checksum,
				AtomStatus status)
				=> new ManifestResourceAtom(id, size, checksum, status);

			public string Checksum { get; }
			public long Size { get; }
			public string Id { get; }
			public AtomStatus Status { get; }
		}

		internal interface IManifestResourceAtom : IChecksumSize
		{
			string Id { get; }
			AtomStatus Status { get; }

		}

		/// <summary>
		/// Values are matched by name against the atom's status attribute in ManifestResourceAtom.
		/// </summary>
		internal enum AtomStatus
		{
			None = 0,
			Claimed = 1,
			Complete = 2,
			Unclaimed = 3,
			Taken = 4,
			Owned = 5,
		}

		internal static XDocument ConvertMetadataToJobRequestSpec(string metadata, string clientGuid)
		{
			// The metadata is wrapped in a job-request element, with the client GUID as its first
			// child.
			var xeMetadata = XElement.Parse(metadata);
			var xJobSpec =
				new XDocument(
					new XElement("job-request",
						new XElement("client", clientGuid),
						xeMetadata));
			return xJobSpec;
		}
	}
}
