namespace PublishingAssistant.Interfaces
{
	/// <summary>A study Bible document of the VB program (ClsSBDocument).</summary>
	public interface ISBDocument
	{
		StudyBible.SBPageDefinition SBPageDefs { get; }
	}
}
