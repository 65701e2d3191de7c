using System;

namespace Paratext.Base.ParatextWindows
{
	#region ParatextWindow Flag Enums

	/// <summary>
	/// Flags: a window may belong to several categories; Default (0) means none.
	/// </summary>
	[Flags]
	public enum WindowCategory
	{
		Default = 0,
		Tool = 0x001,
		Resource = 0x002,
		ProjectIndependent = 0x004,
		ReducedProjectMenu = 0x008,
		ProjectProgress = 0x010,
		ConsultantNotes = 0x020,
	}

	/// <summary>
	/// QuickReference is the value 0, so it is the default behavior.
	/// </summary>
	public enum OpenWindowBehavior
	{
		/// <summary>use quick ref behavior; this is for backward compatibility; ideally we should encode this explicitly in each subsystem</summary>
		QuickReference,
		UseExisting,
		ForceNew,
	}

	/// <summary>Where to open a new window, when it is opened</summary>
	public enum OpenAsType
	{
		/// <summary>
		/// Default is -1 so that Floating is 0; it means use the usual placement.
		/// </summary>
		Default = -1,
		Floating,
		Tab,
		Panel,
		/// <summary>This will show a tab to the right that is pinned in place.</summary>
		TextCollection,
		AutoHide,
	}

	/// <summary>
	/// Kind of change made to the docked window layout; None means no change.
	/// </summary>
	public enum LayoutChangeType
	{
		None,
		MovedTab,
		ClosedTab,
		OpenedTab
	}   

	#endregion
}
