namespace PublishingAssistant
{
	/// <summary>
	/// Type of page layout
	/// </summary>
	public enum PageTypeClass
	{
		/// <summary>
		/// Scripture rendered normally on paper
		/// </summary>
		BasicBible = 1,
		/// <summary>
		/// Continues from BasicBible = 1, so Diglot is 2 and Cover is 6. Zero is not a valid value.
		/// </summary>
		Diglot,
		VerticalBible,
		StudyBible,
		Concordance,
		Cover
	}
}
