namespace PublishingAssistant
{
	/// <summary>
	/// Size of the note
	/// </summary>
	public enum IllustrationSize
	{
		/// <summary>
		/// Col is zero and is therefore the default when nothing is assigned.
		/// </summary>
		Col,
		Span
	}
}
