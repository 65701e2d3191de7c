/*
 * GdUp is 1 and GdDown is 2, so the default value 0 names neither member.
 */
namespace PublishingAssistant
{
	public enum GrowDirectionTypes
	{
		GdUp = 1,
		GdDown
	}
}
