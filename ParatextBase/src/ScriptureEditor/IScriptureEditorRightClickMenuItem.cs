using System;
using System.Drawing;
using System.Windows.Forms;
using quavitra;
using Paratext.Data;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// An item of the right-click menu of the scripture editor.
	/// </summary>
	public interface IScriptureEditorRightClickMenuItem
	{
		/// <summary>
		/// Called with the editor's current state before Text, Enabled and Visible are read.
		/// </summary>
		void Setup(RightClickMenuItemContext context);
		/// <summary>
		/// Keys.None means the item has no shortcut.
		/// </summary>
		Keys Shortcut { get; }
		string Text { get; }
		bool Enabled { get; }
		bool Visible { get; }
		string Name { get; }
		Image Icon { get; }
		void Execute(object o, EventArgs ev);
	}

	public interface IScriptureEditorRightClickMenuItemWithSubItems : IScriptureEditorRightClickMenuItem
	{
		/// <summary>
		/// Names of the entries shown in the item's submenu.
		/// </summary>
		string[] SubMenuItemNames { get; }
	}

	/// <summary>
	/// The state of the scripture editor at the time a right-click menu item is set up.
	/// </summary>
	public interface RightClickMenuItemContext : UsfmSelectable
	{
		ScrText ScriptureText { get; }
		VerseRef Reference { get; }
		ScriptureSelection Selection { get; }
		/// <summary>
		/// The selection as an HTML text range, alongside the scripture selection.
		/// </summary>
		IHTMLTxtRange HtmlSelection { get; }
		ScriptureEditorControl ScriptureEditorControl { get; }
	}
}
