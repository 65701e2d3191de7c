// Stand-in for the wrapper of Windows' Background Intelligent Transfer Service (System.Net.BITS),
// which exists only on Windows and is not served. A plain in-memory job queue: jobs, their files,
// states and events behave as the callers expect, but no transfer ever runs (there is no network
// here): a resumed job waits in the Transferring state, as on a machine without a connection.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Security;

namespace System.Net.BITS
{
	public enum JobState { Queued, Connecting, Transferring, Suspended, Error, TransientError, Transferred, Acknowledged, Cancelled, Canceled = Cancelled, Inactive }
	public enum JobType { Download, Upload, UploadReply }
	public enum JobPriority { Foreground, High, Normal, Low }
	public enum ProxyUsage { Preconfig, NoProxy, Override, AutoDetect }
	public enum AuthScheme { Basic, Digest, Ntlm, Negotiate, Passport }
	public enum AuthTarget { Server, Proxy }

	/// <summary>A failure of the transfer service (the VB program's problem report catches it).</summary>
	public class BITSException : Exception
	{
		public BITSException(string message) : base(message) { }
	}

	public class Credentials
	{
		public SecureString UserName { get; set; } = new SecureString();
		public SecureString Password { get; set; } = new SecureString();
		public AuthScheme Scheme { get; set; }
		public AuthTarget Target { get; set; }
	}

	public class JobProxySettings
	{
		public ProxyUsage ProxyUsage { get; set; }
		public string ProxyList { get; set; }
		public string ProxyBypassList { get; set; }
	}

	public class JobProgress
	{
		public ulong BytesTotal { get; internal set; }
		public ulong BytesTransferred { get; internal set; }
	}

	public class FileProgress
	{
		public ulong BytesTotal { get; internal set; }
		public ulong BytesTransferred { get; internal set; }
	}

	public class JobError
	{
		public JobError(string description) => Description = description;
		public string Description { get; }
		public override string ToString() => Description;
	}

	public class File
	{
		internal File(string remoteFileName, string localFileName, JobType type)
		{
			RemoteFileName = remoteFileName;
			LocalFileName = localFileName;
			if (type != JobType.Download && System.IO.File.Exists(localFileName))
				FileProgress.BytesTotal = (ulong)new System.IO.FileInfo(localFileName).Length;
		}

		public string RemoteFileName { get; }
		public string LocalFileName { get; }
		public FileProgress FileProgress { get; } = new FileProgress();
	}

	public class FileCollection : IEnumerable
	{
		private readonly Job job;
		private readonly List<File> files = new List<File>();

		internal FileCollection(Job job) => this.job = job;

		public int Count => files.Count;
		public File this[int index] => files[index];

		/// <summary>Adds a transfer between a remote URL and a local file.</summary>
		public void Add(string remoteFileName, string localFileName)
		{
			files.Add(new File(remoteFileName, localFileName, job.Type));
			job.Progress.BytesTotal += files[files.Count - 1].FileProgress.BytesTotal;
		}

		public IEnumerator GetEnumerator() => files.GetEnumerator();
	}

	public class Job : IDisposable
	{
		public Job(string displayName) : this(displayName, JobType.Download, JobPriority.Normal)
		{
		}

		public Job(string displayName, JobType type, JobPriority priority)
		{
			DisplayName = displayName;
			Type = type;
			Priority = priority;
			Files = new FileCollection(this);
		}

		internal Manager Manager { get; set; }

		public string DisplayName { get; }
		public JobType Type { get; }
		public JobPriority Priority { get; }
		public FileCollection Files { get; }
		public JobState State { get; private set; } = JobState.Suspended;
		public JobProgress Progress { get; } = new JobProgress();
		public JobError Error { get; private set; }
		public JobProxySettings ProxySettings { get; set; }
		public bool AutoComplete { get; set; }
		public bool AutoCancelOnError { get; set; }
		public bool AutoCancelOnTransientError { get; set; }
		public uint NoProgressTimeout { get; set; }
		public uint MinimumRetryDelay { get; set; }
		public Credentials Credentials { get; private set; }

		public bool CanActivate => State == JobState.Suspended;
		public bool CanResume => State == JobState.Suspended || State == JobState.Error || State == JobState.TransientError;
		public bool CanCancel => State != JobState.Acknowledged && State != JobState.Cancelled;

		public void SetCredentials(Credentials credentials) => Credentials = credentials;

		public void Activate()
		{
			if (Files.Count == 0)
				SetState(JobState.Error, new JobError("The job holds no files."));
		}

		/// <summary>Queues the transfer; with no network it waits in the Transferring state.</summary>
		public void Resume()
		{
			if (Files.Count == 0)
			{
				SetState(JobState.Error, new JobError("The job holds no files."));
				return;
			}
			SetState(JobState.Transferring, null);
		}

		public void Suspend() => SetState(JobState.Suspended, Error);

		/// <summary>Ends a transferred job (its files become available); any other job cannot complete.</summary>
		public void Complete()
		{
			if (State != JobState.Transferred)
				throw new InvalidOperationException("Only a transferred job can be completed; this one is " + State + ".");
			SetState(JobState.Acknowledged, null);
		}

		public void Cancel() => SetState(JobState.Cancelled, null);

		/// <summary>
		/// Disposing a job here takes it out of the shared queue, so it vanishes from every
		/// Manager's Jobs list. A Windows BITS job instead stays queued until it is completed or
		/// cancelled, whatever becomes of the object that refers to it.
		/// </summary>
		public void Dispose() => Manager?.Jobs.Remove(this);

		private void SetState(JobState state, JobError error)
		{
			State = state;
			Error = error;
			Manager?.RaiseModification(this);
		}
	}

	public class JobCollection : IEnumerable
	{
		private readonly Manager manager;

		internal JobCollection(Manager manager) => this.manager = manager;

		public int Count => Manager.Queue.Count;

		/// <summary>Reads the queue again (it lives in this process).</summary>
		public void Update()
		{
		}

		public void Add(Job job)
		{
			job.Manager = manager;
			if (!Manager.Queue.Contains(job))
				Manager.Queue.Add(job);
		}

		public void Remove(Job job)
		{
			Manager.Queue.Remove(job);
			job.Manager = null;
		}

		public IEnumerator GetEnumerator() => new List<Job>(Manager.Queue).GetEnumerator();
	}

	public class JobModificationEventArgs : EventArgs
	{
		public JobModificationEventArgs(Job job) => Job = job;
		public Job Job { get; }
		public JobError Error => Job.Error;
	}

	public class JobErrorEventArgs : EventArgs
	{
		public JobErrorEventArgs(Job job) => Job = job;
		public Job Job { get; }
		public JobError Error => Job.Error;
	}

	public class JobTransferredEventArgs : EventArgs
	{
		public JobTransferredEventArgs(Job job) => Job = job;
		public Job Job { get; }
	}

	public class FileTransferredEventArgs : EventArgs
	{
		public FileTransferredEventArgs(Job job, File file)
		{
			Job = job;
			File = file;
		}

		public Job Job { get; }
		public File File { get; }
	}

	/// <summary>The transfer queue (one per process here) and its events.</summary>
	public class Manager : IDisposable
	{
		/// <summary>
		/// The queue is kept in memory only, so its jobs are lost when the process ends. Windows
		/// BITS keeps its jobs across process exits and restarts.
		/// </summary>
		internal static readonly List<Job> Queue = new List<Job>();

		public Manager() => Jobs = new JobCollection(this);

		public JobCollection Jobs { get; }

		public event EventHandler<JobModificationEventArgs> OnModification;
		public event EventHandler<JobErrorEventArgs> OnError;
		/// <summary>Never raised here: no transfer runs.</summary>
		public event EventHandler<JobTransferredEventArgs> OnTransferred;
		/// <summary>Never raised here: no transfer runs.</summary>
		public event EventHandler<FileTransferredEventArgs> OnFileTransferred;

		internal void RaiseModification(Job job)
		{
			OnModification?.Invoke(this, new JobModificationEventArgs(job));
			if (job.State == JobState.Error)
				OnError?.Invoke(this, new JobErrorEventArgs(job));
		}

		public void Dispose()
		{
			OnModification = null;
			OnError = null;
			OnTransferred = null;
			OnFileTransferred = null;
		}
	}
}
