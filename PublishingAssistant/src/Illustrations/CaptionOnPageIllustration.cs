/*
 * Lays out an illustration caption held in its own text frame, which sits in a group with an image
 * rectangle. Positioning puts the frame directly under the rectangle at the rectangle's width,
 * fits its height to the text, then moves the group back to the image's original top-left corner.
 * Hiding fits the rectangle to the image, applies the "ImageHiddenCaption" object style to the
 * frame and shrinks the frame. IsHidden checks for that style by name. Showing grows the rectangle
 * downward by a gap, puts the caption below that gap and reapplies the normal styles. Hide and
 * Show always return true.
 */
namespace PublishingAssistant.Illustrations
{
    using InDesign;
    using Geometry;
    using Extensions;
    using Utilities;

    public class CaptionOnPageIllustration : ICaption
    {
        public IDTextFrame CaptionFrame { get; }
        public Bounds Bounds => CaptionFrame.Bounds;
        /// <summary>
        /// The style name is compared exactly, so it must match the name Hide applies.
        /// </summary>
        public bool IsHidden => CaptionFrame.AppliedObjectStyle.Name == "ImageHiddenCaption";

        public CaptionOnPageIllustration(IDTextFrame captionFrame)
        {
            CaptionFrame = captionFrame;
        }

        public void PositionUnderIllustrationAndFitText(
            object imageObject,
            Rectangle rectangle,
            Group illustrationGroup,
            Page page,
            PADocPreferences docPrefs)
        {
            var originalCaptionBounds = CaptionFrame.Bounds;
            var imageBounds = rectangle.GetBounds();
            // The caption keeps its old height and the image's left and right edges; for example,
            // an image bottom of 200 and a caption height of 30 give a frame running from 200 to
            // 230.
            var newCaptionBounds = Bounds.FromCoords(
                imageBounds.Bottom,
                imageBounds.Left,
                imageBounds.Bottom + originalCaptionBounds.Height,
                imageBounds.Right
                );
            CaptionFrame.Bounds = newCaptionBounds;
            FitToText(rectangle, page, docPrefs);
            // The image's top-left was read before any resizing, so this puts the group back where
            // the image started.
            illustrationGroup.Move(imageBounds.TopLeft.ToArray());
            // Move the group again in case it was converted to a group and did not respond correctly:
            illustrationGroup.Move(imageBounds.TopLeft.ToArray());
        }

        /// <summary>
        /// Set height of CaptionFrame to fit text and resize the width to match rectangle's
        /// </summary>
        /// <param name="imageRectangle">The rectangle whose width the caption takes</param>
        /// <param name="page">The page we are adding this illustration to</param>
        /// <param name="docPrefs">Document preferences</param>
        public void FitToText(Rectangle imageRectangle, Page page, PADocPreferences docPrefs)
        {
            if (string.IsNullOrWhiteSpace(CaptionFrame.IDContents()))
            {
                // Empty frames can't be fit to text:
                IDUtilities.SetFrameHeightToMinimumAllowedSize(CaptionFrame);
            }
            else if (PAGlobal.IDVersion.IDRelease == IDReleases.CS6)
            {
                // Only the CS6 branch uses page and docPrefs; other releases fit the frame to its
                // content directly.
                IDUtilities.FitFrameBottomToText(CaptionFrame, page, docPrefs);
            }
            else
            {
                CaptionFrame.Fit(idFitOptions.idFrameToContent);
            }

            var imageBounds = imageRectangle.GetBounds();
            // The width is set after the height fit, so only the x coordinates change and the
            // fitted height stays.
            CaptionFrame.Bounds = CaptionFrame.Bounds.WithXs(imageBounds.Left, imageBounds.Right);
        }

        public bool Hide(object imageObject, Rectangle imageRectangle, Group group, Document document)
        {
            // The rectangle's top is recorded here, before the rectangle is refitted, so the
            // rectangle can be moved back to that top afterwards.
            var groupBounds = imageRectangle.GetBounds();
            var illustrationBounds = IDO.GetBounds(imageObject);
            // Giving the rectangle the image's bounds drops the space it held for the caption.
            illustrationBounds.SetOn(imageRectangle);
            imageRectangle.Fit(idFitOptions.idFrameToContent);

            // The hidden style is set up before the next line applies it by name.
            CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
            IDUtilities.ApplyObjectStyleToObject(document, CaptionFrame, "ImageHiddenCaption");
            IDUtilities.SetFrameHeightToMinimumAllowedSize(CaptionFrame);

            var newGroupBounds = imageRectangle.GetBounds();
            newGroupBounds = newGroupBounds.TranslateTopTo(groupBounds.Top);
            newGroupBounds.SetOn(imageRectangle);
            return true;
        }

        public bool Show(object imageObject, Rectangle rectangle, Group group, Document document,
            double imageToCaptionSpace)
        {
            // The group's top-left is read before anything changes and is restored as the last
            // step.
            var groupBounds = group.GetBounds();

            var innerRectangleBounds = rectangle.GetBounds();
            var illustrationBounds = IDO.GetBounds(imageObject);

            // Frame holding empty space where the caption should go
            var captionSpaceFrameBounds = innerRectangleBounds.MoveLowerEdgeDown(imageToCaptionSpace);

            // The caption keeps its height and starts below the gap; for example, a rectangle
            // bottom of 200 with 12 of space puts the caption top at 212.
            var newCaptionBounds = CaptionFrame.Bounds.TranslateTopTo(captionSpaceFrameBounds.Bottom);

            illustrationBounds.SetOn(imageObject);
            captionSpaceFrameBounds.SetOn(rectangle);
            newCaptionBounds.SetOn(CaptionFrame);

            IDUtilities.ApplyObjectStyleToObject(document, CaptionFrame, "ImageCaption");
            IDUtilities.ApplyObjectStyleToObject(document, rectangle, "ImageRectangle");
            // The fit runs after the styles are applied.
            CaptionFrame.Fit(idFitOptions.idFrameToContent);
            group.Move(groupBounds.TopLeft.ToArray());
            return true;
        }
    }
}
