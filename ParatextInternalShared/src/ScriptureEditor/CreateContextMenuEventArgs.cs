using System;
using System.Windows.Forms;
using quavitra;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>Asks the listeners to fill the context menu an editor is about to show.</summary>
	public class CreateContextMenuEventArgs : EventArgs
	{
		public CreateContextMenuEventArgs(ContextMenuStrip contextMenuStrip, IHTMLEventObj htmlEvent)
		{
			ContextMenuStrip = contextMenuStrip;
			HtmlEvent = htmlEvent;
		}

		public ContextMenuStrip ContextMenuStrip { get; }

		/// <summary>The mouse event that opens the menu.</summary>
		public IHTMLEventObj HtmlEvent { get; }

		/// <summary>What the listeners found while filling the menu, kept for the items' actions.</summary>
		public object CachedData { get; set; }
	}
}
