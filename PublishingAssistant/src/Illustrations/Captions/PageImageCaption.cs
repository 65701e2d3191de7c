/*
 * Wraps an ImageCaption built from the same frame and satisfies ICaption by passing each call and
 * property read to it unchanged. Page image captions therefore position, fit, hide and show
 * exactly as image captions do. The class holds no state besides that wrapped instance.
 */
using InDesign;
using PublishingAssistant.Geometry;

namespace PublishingAssistant.Illustrations.Captions
{
	public class PageImageCaption : ICaption
	{
        public IDTextFrame CaptionFrame => ImageCaption.CaptionFrame;
        /// <summary>
        /// Created once in the constructor; CaptionFrame, Bounds and IsHidden all read through it.
        /// </summary>
        public ImageCaption ImageCaption { get; }
        public Bounds Bounds => ImageCaption.Bounds;
        public bool IsHidden => ImageCaption.IsHidden;

        public PageImageCaption(IDTextFrame captionFrame) {
            ImageCaption = new ImageCaption(captionFrame);
		}

		public void PositionUnderIllustrationAndFitText(object image, Rectangle rectangle, Group group, Page page,
			PADocPreferences preferences)
		{
			ImageCaption.PositionUnderIllustrationAndFitText(image, rectangle, group, page, preferences);
		}

		public void FitToText(Rectangle rectangle, Page page, PADocPreferences docPrefs)
		{
			ImageCaption.FitToText(rectangle, page, docPrefs);
		}

		public bool Hide(object image, Rectangle rectangle, Group group, Document document)
		{
			return ImageCaption.Hide(image, rectangle, group, document);
		}

		public bool Show(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences)
		{
			return ImageCaption.Show(image, rectangle, group, page, preferences);
		}
	}
}
