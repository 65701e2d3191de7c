namespace PublishingAssistant.Interfaces
{
	/// <summary>
	/// This object contains all the information about the preferences header.
	/// </summary>
	public interface IDocPreferences
	{
		/// <summary>
		/// Returns true if the indicated breaking change is enabled for this document, false if not.
		/// </summary>
		bool BreakingChangeValue(BreakingChangesEnum breakingChange);

	}
}
