namespace PublishingAssistant
{
	/// <summary>
	/// specifies which of the libraries we searching for
	/// </summary>
	public enum LibraryType
	{
		/// <summary>Stores art that has been placed somewhere in the document (on pages or in notes).</summary>
		Used,

		/// <summary>Stores art that can be used.</summary>
		Available,

		/// <summary> None </summary>
		None
	}
}
