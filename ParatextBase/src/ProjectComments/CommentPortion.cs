using PtxUtils;
using PtxUtils.Extensions;
using PtxUtils.Progress;
using SIL.Scripture;
using System.Windows.Forms;
using Paratext.Base.ProjectComments;
using Paratext.Data;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.RegistryServerAccess;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Collapsed is the value 0 and therefore the default state.
	/// </summary>
	public enum ExpandedState
	{
		/// <summary>
		/// Responses to this comment. collapsed.
		/// </summary>
		Collapsed,

		/// <summary>
		/// Not supported right now. Maybe in the future, users might be able to expand respond to visible comments
		/// </summary>
		Expanded,

		/// <summary>
		/// Forced to be expanded by the UI. Could be because the user clicked on a expand-all button, or they are navigated
		/// to a particular comment, or because the user is currently composing a reply to this one. Doesn't update the IXmlCommentListProvider.
		/// </summary>
		ForceExpanded,
	}

	/// <summary>
	/// Hide is the value 0, so by default nothing is interactive.
	/// </summary>
	public enum InteractiveMode
	{
		// Do not allow interaction with the control or show the responder.
		Hide,
		// Allow interaction with the control, showing the responder or any associated buttons.
		ShowAll,
		// Allow interaction only with the text portion of comments.
		ShowOnlyTextPortion,
		// Show the comments to be read only.
		Read
	}
}
