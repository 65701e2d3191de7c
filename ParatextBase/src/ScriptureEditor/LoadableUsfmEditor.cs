using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;
using System;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Known methods for loading the USFM or XHtml in a controls that can load either or edit it.
	/// </summary>
	interface LoadableUsfmEditor
	{
		/// <summary>
		/// Set up the load request.
		/// </summary>
		/// <param name="baseVerseRef">The verse ref, typically with offset 0</param>
		/// <param name="usfm">string containing USFM, XDocument XHtml, or ScriptText</param>
		void LoadUsfm(VerseRef baseVerseRef, object usfm);

		/// <summary>
		/// Gets or sets value indicating if the user has permission to edit the control.
		/// </summary>
		bool UserCanEdit { set; }

		/// <summary>
		/// Gets or sets value indicating if the required lock is held.
		/// </summary>
		bool LockHeld { set; }

		/// <summary>
		/// Gets or sets the current USFM, XDocument XHtml, or ScrText.
		/// </summary>
		object Usfm { get; set; }

		/// <summary>
		/// Raised when the Editor wants to notify ScriptureEditor that it's focus has changed, 
		/// causing it to change SiblingDispatchers.
		/// </summary>
		event EventHandler<FocusNotifyEventArgs> FocusNotify;
	}
}
