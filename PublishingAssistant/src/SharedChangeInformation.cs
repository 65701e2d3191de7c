using NetLoc;
using PublishingAssistant.Extensions;

namespace PublishingAssistant
{
	/// <summary>
	/// What send/receive of a shared job deals with: a set of files, named after its document
	/// (document sets) or after its type (JobSettings, Styles, Changes, Always).
	/// </summary>
	public abstract class SharedChangeInformation
	{
		protected SharedChangeInformation(string setName, SharedSetType setType)
		{
			SetName = setName;
			SetType = setType;
		}

		public string SetName { get; }
		public SharedSetType SetType { get; }
	}

	/// <summary>The change of one file of a shared job, local or remote, against the last send/receive.</summary>
	public class SharedFileChangeInformation : SharedChangeInformation
	{
		private readonly SharedJob job;

		/// <param name="fileName">the file (a document's set is named after it without .indd, as its import files are)</param>
		/// <param name="setType">the set the file belongs to</param>
		/// <param name="setMember">the pattern of shareable files that named it ("" for a document)</param>
		public SharedFileChangeInformation(string fileName, SharedSetType setType, string setMember, SharedDocumentStatus status, SharedJob job)
			: base(setType == SharedSetType.Document ? fileName.EnsureNotEndsWith(".indd") : setType.ToString(), setType)
		{
			FileName = fileName;
			SetMember = setMember;
			Status = status;
			this.job = job;
		}

		public string FileName { get; }
		public string SetMember { get; }
		public SharedDocumentStatus Status { get; }

		/// <summary>A fresh, unchanged entry for the set this file belongs to.</summary>
		public SharedSetChangeInformation CreateSetChangeInformation => new SharedSetChangeInformation(SetName, SetType);
	}

	/// <summary>The changes of one set, summed over its files, as the sharing form lists them.</summary>
	public class SharedSetChangeInformation : SharedChangeInformation
	{
		public SharedSetChangeInformation(string setName, SharedSetType setType) : base(setName, setType)
		{
		}

		/// <summary>Local changes the user may send.</summary>
		public bool PermittedLocalChanges { get; set; }
		/// <summary>Local changes to a set the user may not edit: they are replaced by the remote ones.</summary>
		public bool UnpermittedLocalChanges { get; set; }
		public bool RemoteChanges { get; set; }

		public bool LocalChanges => PermittedLocalChanges || UnpermittedLocalChanges;
		public bool NoChanges => !LocalChanges && !RemoteChanges;
		public bool NeedsSending => PermittedLocalChanges;
		public bool NeedsReceiving => RemoteChanges || UnpermittedLocalChanges;

		public string TypeName => SetType == SharedSetType.Document ? Localizer.Str("Document") : Localizer.Str(SetType.ToString());
		public string DocumentName => SetType == SharedSetType.Document ? SetName : "";
	}
}
