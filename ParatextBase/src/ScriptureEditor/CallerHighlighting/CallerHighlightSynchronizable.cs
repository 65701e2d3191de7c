using System;

namespace Paratext.Base.ScriptureEditor.CallerHighlighting
{
	/// <summary>
	///  For interaction between ScriptureView and ScriptureEditorControl.
	///  ScriptureView will always return a type (NoteCallerSelection) that implements this.
	///  Will be null when the active pane is not a ScriptureView.
	/// </summary>
	internal interface CallerHighlightSynchronizable
	{
		/// <summary>
		/// Highlight any text that has a caller with Associateds.CallerId==callerId
		/// </summary>
		void HighlightCaller(string callerId);

		/// <summary>
		/// Return the CallerId of whatever node is currently selected
		/// </summary>
		string SelectionCallerId { get; }

		/// <summary>
		/// Raised when the selection changes, typically due to user actions in ScriptureView.
		/// </summary>
		event EventHandler SelectionChanged;

		/// <summary>
		/// Raised when the Editor wants to notify ScriptureEditor that it's focus has changed, 
		/// causing it to change SiblingDispatchers.
		/// </summary>
		event EventHandler<FocusNotifyEventArgs> FocusNotify;
	}
}
