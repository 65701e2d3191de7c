/*
 * Holds primary and secondary frame white-space records. The readonly fields are never replaced.
 */
using PublishingAssistant;
namespace PublishingAssistant
{
  public class WhiteSpaceData
  {
    public readonly FrameWhiteSpaceData PrimaryData = new FrameWhiteSpaceData();
    public readonly FrameWhiteSpaceData SecondaryData = new FrameWhiteSpaceData();
  }
}
