using System;
using SIL.Scripture;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using Adaptor;
using Paratext.FormattedEditor;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// Side-by-side comparison of two texts; left and right are chosen with PaneSide.
	/// </summary>
	public interface IDiffControl
	{
		event EventHandler<CreateContextMenuEventArgs> CreateContextMenu;
		event EventHandler EditBlocked;

		bool AutoSaveChanges { set; }
		/// <summary>
		/// Display options that decide what is shown in both panes.
		/// </summary>
		bool DoubleSpaced { get; set; }
		/// <summary>determines whether differences are highlighted or obscured</summary>
		bool HideRemovedText {  set; }
		bool HideUnchangedPara { get; set; }
		IHtmlEditorAdaptor HtmlEditor { get; }
		bool IsReady {  get; }
		VerseRef Reference { get; set; }
		ScriptureSelection Selection { get; }
		bool ShowOnlyVerseText { get; set; }
		/// <summary>
		/// Fraction of the width given to the left pane.
		/// </summary>
		double SplitterProportion {  set; }
		ScriptureView View { get; }
		double Zoom { get; set; }

		string GetSelectedText(PaneSide side);
		void GotoFirstDiff();
		/// <summary>
		/// With currentBookOnly true the search stops at the end of the current book.
		/// </summary>
		bool NextDiff(bool currentBookOnly);

		/// <summary>
		/// returns true if we goto the next diff.
		/// Otherwise, user cancelled (probably), and Result will will be a valid reference beyond the diffs,
		/// but you should probably use the coordinates on the control you are displaying it with to determine what to display.
		/// </summary>
		bool PrevDiff();

		/// <summary>Returns true if was saved (or if none needed saving).</summary>
		bool PromptAndSave();

		/// <summary>
		/// Saves without prompting, unlike PromptAndSave.
		/// </summary>
		void Save();
		void SetRevealCharacters(bool value);
		void SetSelection(ScriptureSelection newSelection, PaneSide lastFindPane);
	}

	/// <summary>
	/// Explicit values 0 and 1 let a side be used as an index.
	/// </summary>
	public enum PaneSide
	{
		Left = 0,
		Right = 1
	}
}
