/*
 * Lists the places a frame can be glued to, on the page or on other frames.
 */
namespace PublishingAssistant
{
	public enum GluePositionTypes
	{
		GpGlueToFrameAbove,
		GpGlueToPageTop,
		GpGlueToFrameBelow,
		GpGlueToPageBottom,
		GpGlueToExistingFrameTop,
		GpGlueToExistingFrameBottom
	}
}
