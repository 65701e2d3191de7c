/*
 * Declares what an illustration caption must offer: its text frame, bounds and hidden flag;
 * placing it under the illustration; fitting it to its text; and hiding or showing it.
 */
using InDesign;
using PublishingAssistant.Geometry;

namespace PublishingAssistant.Illustrations.Captions
{
    public interface ICaption
    {
        IDTextFrame CaptionFrame { get; }
        Bounds Bounds { get; }
        bool IsHidden { get; }

        void PositionUnderIllustrationAndFitText(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences);
        void FitToText(Rectangle rectangle, Page page, PADocPreferences docPrefs);
        bool Hide(object image, Rectangle rectangle, Group group, Document document);
        bool Show(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences);
    }
}
