/*
 * Extends IDocPreferences, so every implementer also answers BreakingChangeValue, alongside the
 * note rule, frame style and footnote/cross-reference layout flags.
 */
namespace PublishingAssistant
{
	public interface IDocumentNotePreferences : Interfaces.IDocPreferences
	{
		bool NoteRule { get; set; }
		NoteFrameStylesEnum NoteFrameStyle { get; set; }

		bool MergeFNotesAndXRefs { get; set; }
		bool FootnotesOnSeparateLines { get; set; }
		bool XRefsOnSeparateLines { get; set; }
		bool SpaceBetweenFNoteAndXRef { get; set; }
	}
}
