/*
 * Holds a note identifier together with its InDesign text.
 */
using InDesign;

namespace PublishingAssistant.DocumentNotes
{
    public class NoteFrameNote
    {
        public string NoteID { get; set; }
        public Text NoteText { get; set; }
    }
}
