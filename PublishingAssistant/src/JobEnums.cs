using System;

namespace PublishingAssistant
{
	/// <summary>
	/// Unknown is zero, so a job with no recorded creator reads as Unknown.
	/// </summary>
	public enum JobCreatedTypes
	{
		Unknown = 0,
		PA2,
		PA3,
		PA4,
		PA5,
		PA6,
		PA7
	}

	/// <summary>
	/// Flags: each member is a distinct bit and results combine, e.g. NoProblem | CreateFinished is
	/// 66.
	/// </summary>
	[Flags]
	public enum JobResultTypes
	{
		/// <summary>
		/// Nothing is zero, so a HasFlag(Nothing) test is always true.
		/// </summary>
		Nothing = 0,
		UserCancelled = 1,
		NoProblem = 2,
		TaggedTextFailed = 4,
		IdCreateFailed = 8,
		AdjustFailed = 16,
		OverwritesRefused = 32,
		CreateFinished = 64
	}

	/// <summary>
	/// Roles indicate the work to be done, and some people might have more than one role.
	/// </summary>
	[NetLoc.Localize]
	public enum JobRoles
	{
		/// <summary>This person has access to all settings, all tools, all groups.</summary>
		Administrator,

		/// <summary>This person can do things like create, merge, set specifications, update styles, unlink hyphenation, etc.</summary>
		Typesetter,

		/// <summary>This person can only update the spacing and can't add anything, no images, no hyphenation, no markers, etc.</summary>
		Observer
	}

	/// <summary>
	/// Normal is last, so the zero default is DiglotPrimary and not Normal.
	/// </summary>
	public enum JobSpecificationsState
	{
		DiglotPrimary,
		DiglotSecondary,
		Normal
	}
}
