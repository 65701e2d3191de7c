namespace PublishingAssistant
{
	/// <summary>Client/server set types</summary>
	public enum SharedSetType
	{
		/// <summary>Settings found on the job specifications dialog</summary>
		JobSettings,
		/// <summary>Paragraph styles, etc.</summary>
		Styles,
		/// <summary>Sets automatically to be built from place notes, adjust, layout, and running headers</summary>
		Changes,
		/// <summary>Sets to be built automatically in every server job</summary>
        Always,
		/// <summary>
		/// Document has no summary. It takes the value 4, after Always.
		/// </summary>
		Document
	}
}
