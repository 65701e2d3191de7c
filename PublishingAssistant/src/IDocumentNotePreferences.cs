/*
 * Adds note layout settings to the document preferences: the note rule, the frame style, merging
 * of notes, and whether notes go on separate lines.
 */
using PublishingAssistant.Interfaces;

namespace PublishingAssistant
{
	public interface IDocumentNotePreferences : IDocPreferences
	{
		bool NoteRule { get; set; }

		NoteFrameStylesEnum NoteFrameStyle { get; set; }

		bool MergeFNotesAndXRefs { get; set; }

		bool FootnotesOnSeparateLines { get; set; }

		bool XRefsOnSeparateLines { get; set; }

		bool SpaceBetweenFNoteAndXRef { get; set; }
	}
}
