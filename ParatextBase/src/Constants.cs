using System;

namespace Paratext.Base
{
	public interface INotifySendReceive
	{
		/// <summary>
		/// Called before a send/receive; the returned value reports whether preparation succeeded.
		/// </summary>
		bool PrepareForSendReceive();
	}

	public interface ISaveRequested
	{
		/// <summary>
		/// These two flags let the prompt be skipped by always saving or always discarding.
		/// </summary>
		bool AutoSaveChanges { get; }
		bool AutoDoNotSaveChanges { get; }
		string SaveRequestedMessageSubject { get; }
	}

	public interface ISimpleGridColumn
	{
		void LateSetup();
	}

	/// <summary>
	/// Flags: values can be combined, and None (0) means no highlighting.
	/// </summary>
	[Flags]
	public enum ProjectTermHighlight
	{
		None = 0,
		Missing = 1,
		Found = 2,
		Researchable = 4,
	}

	/// <summary>
	/// Warning is first, so it has the value 0 and is the default.
	/// </summary>
	public enum RibbonIconType
	{
		Warning,
		Error,
		None,
		Confirmation,
	}

	public enum RibbonMessageType
	{
		Plain,
		DialogBlend,
		Information,
		Warning,
		Error,
	}

	/// <summary>
	/// Kinds of per-view settings that can be stored.
	/// </summary>
	public enum ViewSettingType
	{
		TermRenderingHighlight,
		SidebarState,
	}

	/// <summary>
	/// A segment of the version of the software
	/// </summary>
	public enum VersionSegment
	{
		/// <summary>
		/// Members follow the order of segments in a version number, with None last.
		/// </summary>
		Major,
		Minor,
		Stage,
		Revision,
		None
	};

	/// <summary>
	/// The release type for the software.
	/// Use 'Alpha' if this version is targeted to a closed group with lots of quirky features and probably many bugs.
	/// Use 'Beta' if this version is targeted to a wider group.
	/// Features may still be changed or removed and there may be many issues to resolve.
	/// Use 'Release' if most issues with plugins would have been discovered already and the next version is less likely to
	/// break compatibility with plugins.
	/// </summary>
	public enum ReleaseType
	{
		Alpha,
		Beta,
		Release,
	}
}
