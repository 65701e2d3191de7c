using System;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Raised by an editor pane when its focus changes, so the Scripture editor can switch the
	/// pane it dispatches to.
	/// </summary>
	public class FocusNotifyEventArgs : EventArgs
	{
	}
}
