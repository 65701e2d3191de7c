/*
 * Four states a shared document can be in: Added, Removed, Modified or Unchanged.
 */
namespace PublishingAssistant
{
	public enum SharedDocumentStatus
	{
		Added,
		Removed,
		Modified,
		Unchanged,
	}
}
