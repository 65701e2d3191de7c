/*
 * Values start at zero in declaration order, so the default value is None.
 */
namespace PublishingAssistant
{
	public enum IDRegions
	{
		None,
		Roman,
		ME,
		CJK,
	}
}
