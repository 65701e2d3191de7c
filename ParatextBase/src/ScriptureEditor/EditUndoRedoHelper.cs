using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Adaptor;
using quavitra;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>Something whose selection can be saved and put back.</summary>
	public interface ISelectionRestorable
	{
		SelectionRestorer CreateSelectionRestorer();
	}

	/// <summary>A state of an edited text: its source and the selection in it.</summary>
	public class UndoState
	{
		public UndoState(object source, SelectionRestorer selection)
		{
			Source = source;
			Selection = selection;
		}

		public object Source { get; }

		public SelectionRestorer Selection { get; }
	}

	/// <summary>
	/// The undo and redo of an editor that keeps the states of its text itself: the owner records a state
	/// after each change, and undo and redo give the state to show.
	/// </summary>
	public class EditUndoRedoHelper
	{
		private readonly ISelectionRestorable owner;
		private readonly Stack<UndoState> undoStates = new Stack<UndoState>();
		private readonly Stack<UndoState> redoStates = new Stack<UndoState>();
		private UndoState current;
		private SelectionRestorer lockedSelection;

		public EditUndoRedoHelper(Control editor, ISelectionRestorable owner)
		{
			this.owner = owner;
		}

		public bool CanUndo => undoStates.Count > 0;

		public bool CanRedo => redoStates.Count > 0;

		/// <summary>Keeps the selection as it is now for the next state recorded (the caret where the change was made).</summary>
		public void LockSelection()
		{
			if (lockedSelection == null)
				lockedSelection = owner.CreateSelectionRestorer();
		}

		/// <summary>Records the text as changed; an unchanged text records nothing.</summary>
		public void RecordUndoState(object source)
		{
			var state = new UndoState(source, lockedSelection ?? owner.CreateSelectionRestorer());
			lockedSelection = null;
			if (current != null && Equals(current.Source, source))
				return;
			if (current != null)
				undoStates.Push(current);
			current = state;
			redoStates.Clear();
			UndoStackChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>Forgets the states: the text as given is the first.</summary>
		public void Reset(object source)
		{
			undoStates.Clear();
			redoStates.Clear();
			lockedSelection = null;
			current = new UndoState(source, null);
			UndoStackChanged?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>The state before the current one; null when there is none.</summary>
		public UndoState Undo() => Move(undoStates, redoStates);

		public UndoState Redo() => Move(redoStates, undoStates);

		private UndoState Move(Stack<UndoState> from, Stack<UndoState> to)
		{
			if (from.Count == 0)
				return null;
			if (current != null)
				to.Push(current);
			current = from.Pop();
			UndoStackChanged?.Invoke(this, EventArgs.Empty);
			return current;
		}

		public event EventHandler UndoStackChanged;
	}

	/// <summary>Saves the selection of an editor's page as character offsets in its text.</summary>
	public class TextSelectionRestorer : SelectionRestorer
	{
		private readonly int offset = -1;
		private readonly int length;

		public TextSelectionRestorer(IHtmlEditorAdaptor editor)
		{
			if (!editor.IsDocumentLoaded || !(HtmlUtilities.GetSelection(editor.HtmlDocument2) is HtmlRangeObjectAdaptor range))
				return;
			offset = range.Offset;
			length = range.Length;
		}

		public void Restore(IHtmlEditorAdaptor editor)
		{
			if (offset < 0 || !editor.IsDocumentLoaded || !(editor.HtmlDocument2.GetBody() is IHTMLBodyElement body) ||
				!(body.createTextRange() is HtmlRangeObjectAdaptor range))
			{
				return;
			}
			range.SetOffsetAndLength(offset, length);
			if (range.RangeExistsInDocument)
				range.select();
		}
	}

	/// <summary>A heading among the items of a menu: shown, not chosen.</summary>
	public class HeadingMenuItem : ToolStripMenuItem
	{
		public HeadingMenuItem(string text) : base(text)
		{
			Enabled = false;
			Font = new System.Drawing.Font(Font, System.Drawing.FontStyle.Bold);
		}
	}
}
