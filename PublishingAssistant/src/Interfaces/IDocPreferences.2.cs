namespace PublishingAssistant.Interfaces
{
	/// <summary>
	/// Base interface for the document preference interfaces, which all add BreakingChangeValue.
	/// </summary>
	public interface IDocPreferences
	{
		/// <summary>
		/// For each breaking change that could affect the indesign file, we're going to store a true or false state.
		/// This is a kind of future proofing in case we break PA library when we saved data.
		/// </summary>
		bool BreakingChangeValue(BreakingChangesEnum breakingChange);
	}
}
