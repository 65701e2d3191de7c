using System;

namespace Paratext.Base.ScriptureEditor.EditHandlers
{
	/// <summary>A change to an addition waiting to be applied to the source the pane shows.</summary>
	class AdditionUpdate
	{
		/// <param name="value">the id of the element that shows the addition (an update from the page), or the
		/// addition's new content (a replacement)</param>
		public AdditionUpdate(AdditionUpdateAction action, Guid guid, string value = null)
		{
			Action = action;
			Guid = guid;
			ElementId = value;
			NewContent = value;
		}

		public AdditionUpdateAction Action { get; }

		public Guid Guid { get; }

		public string ElementId { get; }

		public string NewContent { get; }
	}
}
