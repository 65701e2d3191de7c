using Paratext.Data;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Outcome of deleting a comment; LastCommentDeleted means the whole thread is gone and the
	/// window closed.
	/// </summary>
	public enum DeleteCommentStatus
	{
		/// <summary>
		/// User cancelled the delete operation
		/// </summary>
		UserCancelled,
		/// <summary>
		/// Last comment deleted, thread deleted, comments window closed.
		/// </summary>
		LastCommentDeleted,
		/// <summary>
		/// Success, just a comment from the list has been deleted
		/// </summary>
		Success
	}
}
