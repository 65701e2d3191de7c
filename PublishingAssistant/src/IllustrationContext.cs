namespace PublishingAssistant
{
	/// <summary>
	/// Context of the note. 
	/// Note that with helper methods, a NoteGroup may also be used to hold a PageImage
	/// </summary>
	public enum IllustrationContext
	{
		/// <summary>
		/// Page image, i.e. group of images not linked to a note
		/// </summary>
		Page,

		/// <summary>
		/// Study note reference
		/// </summary>
		ESBNote,

		/// <summary>
		/// Study footnote or crossreference
		/// </summary>
		EFNote,

		/// <summary>
		/// Context unknown
		/// </summary>
		None
	}
}
