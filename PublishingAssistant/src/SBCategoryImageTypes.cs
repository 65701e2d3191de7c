namespace PublishingAssistant
{
	/// <summary>
	/// Each type is treated a little differently (image placement, code, images, etc.
	/// </summary>
	public enum SBCategoryImageTypes
	{
		/// <summary>
		/// If the text markers don't exist, the note is not defined for this job or project
		/// </summary>
		None = 0,
		/// <summary>
		/// Image is directly above (anchored to baseline, not frame) the study note.
		/// Only use for EXTREMELY-short notes (couple of characters) that aren't part of a paragraph
		/// (e.g. notes in a column all by themselves).
		/// </summary>
		AboveNote,
		/// <summary>
		/// Image is located with the other footnotes, etc. in a panel over the page inline with the note
		/// </summary>
		Inline,
		/// <summary>
		/// Uses a note frame that has the illustrations and caption, etc. Overlaps the page content.
		/// </summary>
		Frame,
		/// <summary>
		/// Image is on the page, aligned vertically with the note call. Only uses the basic callout image with no caption.
		/// </summary>
		Page,
	}
}
