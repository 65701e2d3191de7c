namespace PublishingAssistant.Interfaces
{
	/// <summary>
	/// A document of the VB program (ClsDocument) as the utilities that take it (IDUtilities.GetSelected...)
	/// and its pages see it.
	/// </summary>
	public interface IDocument
	{
		IDocPreferences DocPrefs { get; }
		InDesign.Document IdDoc { get; set; }
		bool DocIsStudyBible { get; }
		Paratext.Data.ScrText ScrText { get; }
		void ProgressFormSetMax(int max, string msg);
		void ProgressFormSetValue(int value, bool hideCancelButton);
	}
}
