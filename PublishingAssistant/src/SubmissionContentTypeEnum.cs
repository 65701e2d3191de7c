namespace PublishingAssistant
{
	/// <summary>
	/// Inside is zero, so an unset content type reads as Inside.
	/// </summary>
	public enum SubmissionContentTypeEnum
	{
		Inside,
		Cover,
		InsidePDF,
		CoverPDF,
		CoverJPG,
		Backup,
		/// <summary>A PDF that failed the printer's checks; a submission can hold several.</summary>
		InvalidPDF
	}
}
