using System.Linq;
using PublishingAssistant.Geometry;
using System.Windows.Forms;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Illustrations
{
    /// <summary>
    /// Caption frame under an illustration in a note; it is hidden by swapping object styles, never
    /// deleted.
    /// </summary>
    class CaptionOnESBNoteIllustration : ICaption
    {
        public IDTextFrame CaptionFrame { get; }

        public Bounds Bounds
        {
            get
            {
                return this.CaptionFrame.Bounds;
            }
        }

        public bool IsHidden
        {
            get
            {
                // Hidden is read only from the applied object style name.
                return CaptionFrame.AppliedObjectStyle.Name == "ImageHiddenCaption";
            }
        }

        public CaptionOnESBNoteIllustration(IDTextFrame captionFrame)
        {
            CaptionFrame = captionFrame;
        }

        public void PositionUnderIllustrationAndFitText(object imageObject, InDesign.Rectangle rectangle, InDesign.Group illustrationGroup, InDesign.Page page, PADocPreferences docPrefs)
        {
            Bounds c = this.CaptionFrame.Bounds;

            Bounds u = rectangle.GetBounds();

            Bounds imageBounds = imageObject.GetBounds();

            // The caption starts directly under the rectangle, as wide as it, keeping its current
            // height.
            Bounds captionBounds = Bounds.FromCoords(
                u.Bottom,
                u.Left,
                u.Bottom + c.Height,
                u.Right);

            this.CaptionFrame.Bounds = captionBounds;

            // Puts back the rectangle and image bounds saved before any changes.
            u.SetOn(rectangle);
            imageBounds.SetOn(imageObject);

            // This can change the bounds though
            FitToText(rectangle, page, docPrefs);

            // Fitting can shift the group, so it is moved back to the rectangle's saved top left.
            illustrationGroup.Move(u.TopLeft.ToArray());

            // Get bounds again as they've changed
            u.SetOn(rectangle);
            c = CaptionFrame.Bounds;

            // The caption is placed again under the rectangle's bounds after the move.
            c.TranslateTopTo(u.Bottom).SetOn(CaptionFrame);
        }

        public void FitToText(InDesign.Rectangle imageRectangle, InDesign.Page page, PADocPreferences docPrefs)
        {
            if (string.IsNullOrWhiteSpace(CaptionFrame.IDContents()))
            {
                // Hack to collapse empty caption as much as possible without deleting.
                CaptionFrame.SetFrameHeightToMinimumAllowedSize();
            }
            else if (PAGlobal.IDVersion.IDRelease == IDReleases.CS6)
            {
                CaptionFrame.FitFrameBottomToText(page, docPrefs);
            }
            else
            {
                this.CaptionFrame.Fit(InDesign.idFitOptions.idFrameToContent);
            }

            Bounds i = imageRectangle.GetBounds();

            // Whatever the fit does, the caption width is set back to match the image rectangle.
            this.CaptionFrame.Bounds = this.CaptionFrame.Bounds.WithXs(i.Left, i.Right);
        }

        public bool Hide(object imageObject, InDesign.Rectangle imageRectangle, InDesign.Group group, InDesign.Document document)
        {
            Bounds u = imageRectangle.GetBounds();

            Bounds imageBounds = imageObject.GetBounds();

            // Applies the image's bounds to the rectangle before fitting, so it is sized by the
            // image and not by the settings.
            imageBounds.SetOn(imageRectangle);

            imageRectangle.Fit(InDesign.idFitOptions.idFrameToContent);

            // set the size of the image rectangle to fit the size of the image rather than how it is defined in
            // the settings

            // Hide the caption
            CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
            IDUtilities.ApplyObjectStyleToObject(document, this.CaptionFrame, "ImageHiddenCaption");
            CaptionFrame.SetFrameHeightToMinimumAllowedSize();

            // Fit the image top back to where it should be
            Bounds t = imageRectangle.GetBounds();
            // The fit may move the top edge; it is moved back to its old top.
            t.TranslateTopTo(u.Top).SetOn(imageRectangle);
            IllustrationUtilities.AlignImageTopCentreInGroup(document);
            IDUtilities.ApplyObjectStyleToObject(document, group, "ImageGroup");

            return true;
        }

        /// <summary>
        /// Opposite of Hide: adds the image to caption space, then puts the group back at its old
        /// top left.
        /// </summary>
        public bool Show(object imageObject, InDesign.Rectangle rectangle, InDesign.Group group, InDesign.Document document, double imageToCaptionSpace)
        {
            // get the bounds of the group
            Bounds groupBounds = group.GetBounds();

            // get the bounds of the image (in rectangle)
            var imageRectBounds = rectangle.GetBounds();

            // get bounds of image within rectangle
            var imageBounds = imageObject.GetBounds();

            // move the image rectangle down to facilitate the extra space between image and caption
            Bounds newRectBounds = imageRectBounds.MoveLowerEdgeDown(imageToCaptionSpace);

            // translate the caption top edge to sit at the bottom of the image group plus extra
            var captionFrameBounds = this.CaptionFrame.Bounds.TranslateTopTo(newRectBounds.Bottom);

            imageBounds.SetOn(imageObject);
            newRectBounds.SetOn(rectangle);
            captionFrameBounds.SetOn(this.CaptionFrame);

            IDUtilities.ApplyObjectStyleToObject(document, this.CaptionFrame, "ImageCaption");
            IDUtilities.ApplyObjectStyleToObject(document, rectangle, "ImageRectangle");

            // force the caption to fit the text, clean up the bottom.
            // image has been re-sized (made smaller) and needs to be redrawn/displayed.
            this.CaptionFrame.Fit(InDesign.idFitOptions.idFrameToContent);

            // Restores the group's position from before the changes, so showing the caption
            // doesn't move the illustration.
            group.Move(groupBounds.TopLeft.ToArray());

            return true;
        }
    }
}
