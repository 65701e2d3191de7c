/*
 * Two opposite actions; Thread is zero, so it is the default.
 */
namespace PublishingAssistant
{
	public enum ThreadingActionType
	{
		Thread,
		Unthread,
	}
}
