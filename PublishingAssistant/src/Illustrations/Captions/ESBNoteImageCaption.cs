/*
 * Wraps an ImageCaption for a caption inside an ESB note, passing positioning and fitting straight
 * through to it and adding its own hide and show steps. Hiding is recorded only as the
 * "ImageHiddenCaption" object style on the caption frame. IsHidden reads that style back, and Show
 * replaces it with "ImageCaption". Both Hide and Show reshape the rectangle around the image and
 * put the caption frame's top at the image or rectangle bottom. They then move the group back to a
 * saved top-left corner.
 */
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Illustrations.Captions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations.Captions
{
	class ESBNoteImageCaption : ICaption
	{
		public IDTextFrame CaptionFrame => ImageCaption.CaptionFrame;

		public ImageCaption ImageCaption { get; }

		public PublishingAssistant.Geometry.Bounds Bounds => CaptionFrame.Bounds;

		public bool IsHidden => CaptionFrame.AppliedObjectStyle.Name == "ImageHiddenCaption";

		public ESBNoteImageCaption(IDTextFrame captionFrame)
		{
			this.ImageCaption = new ImageCaption(captionFrame);
		}

		public void PositionUnderIllustrationAndFitText(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences)
		{
			ImageCaption.PositionUnderIllustrationAndFitText(image, rectangle, group, page, preferences);
		}

		public void FitToText(Rectangle rectangle, Page page, PADocPreferences docPrefs)
		{
			ImageCaption.FitToText(rectangle, page, docPrefs);
		}

		public bool Hide(object image, Rectangle rectangle, Group group, Document document)
		{
			// Read before the style change so the image and rectangle can be put back to exactly
			// these bounds afterwards.
			var imageBounds = IDO.GetBounds(image);

			// Standard InDesign styles don't allow setting caption text to difference from what rectangle wraps most text around.
			CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
			IDUtilities.ApplyObjectStyleToObject(document, CaptionFrame, "ImageHiddenCaption");
			IDUtilities.SetFrameHeightToMinimumAllowedSize(CaptionFrame);

			// Giving the rectangle the image's bounds drops the room it held for the caption.
			imageBounds.SetOn(rectangle);
			imageBounds.SetOn(image);

			var captionBounds = this.Bounds.TranslateWithTopAt(imageBounds.Bottom);
			captionBounds.SetOn(CaptionFrame);

			group.Move(imageBounds.TopLeft.ToArray());

			return true;
		}

		public bool Show(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences)
		{
			var document = page.IDParent().Parent;

			var groupBounds = group.GetBounds();
			var rectangleBounds = rectangle.GetBounds();
			var origInlineImageBounds = IDO.GetBounds(image);

			// The rectangle grows downward by the image-to-caption gap, and the caption frame
			// keeps its height with its top at the new bottom; e.g. a rectangle bottom of 100 with
			// a gap of 3 puts the caption top at 103.
			var nonInlineImageBounds = rectangleBounds.MoveLowerEdgeDown(preferences.ImageToCaptionSpace);
			var newCaptionBounds = CaptionFrame.Bounds.TranslateWithTopAt(nonInlineImageBounds.Bottom);

			origInlineImageBounds.SetOn(image);
			nonInlineImageBounds.SetOn(rectangle);
			newCaptionBounds.SetOn(CaptionFrame);

			IllustrationGroup.CreateFrom(group);

			IDUtilities.ApplyObjectStyleToObject(document, CaptionFrame, "ImageCaption");
			IDUtilities.ApplyObjectStyleToObject(document, rectangle, "ImageRectangle");

			CaptionFrame.Fit(idFitOptions.idFrameToContent);
			PositionUnderIllustrationAndFitText(image, rectangle, group, page, preferences);

			// Measured before any change, so the illustration ends up where it started even after
			// refitting.
			group.Move(groupBounds.TopLeft.ToArray());
			return true;
		}
	}
}
