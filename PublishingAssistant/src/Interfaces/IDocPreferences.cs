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

		// What the callers of the interface read (008's CustomReferenceInterpreter, FigureAdjustmentsBase,
		// IDUtilities.FitFrame*ToText; the VB ClsDocPreferences implements the first three).
		double BodyLineSize { get; }
		DocBookNameData BookNameInfos { get; set; }
		double ImageToCaptionSpace { get; }
		Job Job { get; }

	}
}
