/*
 * Original is zero, so it is the default renumbering choice.
 */
namespace PublishingAssistant
{
	public enum NoteRenumberingOptions
	{
		Original,
		Book,
		Chapter,
		Page,
		HideCallers,
		SequencePerBook
	}
}
