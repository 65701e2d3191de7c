using System;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.ProjectFileAccess;
using Paratext.InternalShared;
using Timer = System.Windows.Forms.Timer;

namespace Paratext.Base.ProjectProgress
{
	/// <summary>
	/// Flags: Selected and Unselected are separate bits, so code must keep at most one set; 0 means
	/// neither.
	/// </summary>
	[Flags]
	public enum ChapterStatus
	{
		Selected = 0x0001, // When set, the mouse is over the control
		Unselected = 0x0002, // When set, the mouse is not over the control
		Flagged = 0x0004, // When set, the user has flagged this control
		Disabled = 0x0008, // When set, the checkbox (and button) are disabled.
	}
}
