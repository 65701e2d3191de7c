namespace PublishingAssistant
{
    /// <summary>
    /// This class holds information about a note frame note
    /// </summary>
	public class NoteFrameNote
	{
		/// <summary>
		/// A unique Id of the note
		/// </summary>
		public string NoteId;
		/// <summary>
		/// The \note text data
		/// </summary>
		public InDesign.Text NoteText;
	}
}
