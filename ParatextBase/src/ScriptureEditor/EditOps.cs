/*
 * Declares undo, redo, cut, copy and paste, each with a Can query, plus ToggleHexValue.
 */
namespace Paratext.Base.ScriptureEditor
{
	public interface EditOps
	{
		bool CanUndo { get; }
		bool CanRedo { get; }
		bool CanCut { get; }
		bool CanCopy { get; }
		bool CanPaste { get; }

		void Undo();
		void Redo();
		void Cut();
		void Copy();
		void Paste();
		void ToggleHexValue();
	}
}
