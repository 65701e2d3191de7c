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
		Backup
	}
}
