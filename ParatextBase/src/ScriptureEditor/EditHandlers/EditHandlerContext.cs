/*
 * Declares what an edit handler can reach in its editor: the stylesheet, the project, the settable
 * USFM content, the base and current references, the selection's styles and the selectable pane.
 * It also offers navigation to a scripture selection and an immediate reformat.
 */
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils.Extensions;
using SIL.Scripture;
using Annotation = Paratext.InternalShared.ScriptureEditor.Annotation;


namespace Paratext.Base.ScriptureEditor.EditHandlers
{
	public interface EditHandlerContext
	{
		ScrStylesheet ScrStylesheet { get; }
		ScrText ScriptureText { get; }
		object Usfm { get; set; }
		VerseRef BaseReference { get; }
		VerseRef Reference { get; }
		void GotoScriptureSelection(ScriptureSelection scriptureSelection);
		void ReformatNow();
		SelectionStyleTags SelectionStyleTags { get; }

		/// <summary>
		/// Return the active editor/pane if it implements UsfmSelectable, otherwise return null.
		/// </summary>
		UsfmSelectable UsfmSelectable { get; }
	}
}
