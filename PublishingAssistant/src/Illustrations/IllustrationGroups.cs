/*
 * Declares two internal classes, both without members.
 */
namespace PublishingAssistant.Illustrations
{
	internal class IllustrationGroupInESBNote
	{
	}

	internal class IllustrationGroupOnPage
	{
	}
}
