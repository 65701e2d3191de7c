using System;
using System.Windows.Forms;
using Paratext.Base;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Panes are addressed by a zero-based index.
	/// </summary>
	internal interface PaneExpander
	{
		// Indicates whether the panal with the specified index is expanded.
		bool IsPaneExpanded(int index);
		// Expands the panal with the specified index.
		void ExpandPane(int index);
		/// <summary>
		/// Raised after a pane is expanded.
		/// </summary>
		event EventHandler PaneExpanded;
	}
}
