/*
 * Standard is zero, so it is the default job type.
 */
namespace PublishingAssistant
{
	public enum JobTypes
	{
		Standard,
		CJKGrid,
		CustomLayoutStandard,
		CustomLayoutExtended,
	}
}
