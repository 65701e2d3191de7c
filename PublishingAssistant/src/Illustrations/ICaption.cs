namespace PublishingAssistant.Illustrations
{
    using Extensions;
    using Geometry;
    using InDesign;

    /// <summary>
    /// Common interface for inline and floating illustration captions.
    /// Abstract details of captions that may be inline or outside their own illustration
    /// </summary>
    public interface ICaption
    {
        /// <summary>
        /// Text frame holding the caption
        /// </summary>
        IDTextFrame CaptionFrame { get; }
        /// <summary>
        /// Location/size of text frame
        /// </summary>
        Bounds Bounds { get; }
        /// <summary>
        /// Whether the caption frame has the hidden caption object style
        /// </summary>
        bool IsHidden { get; }

        /// <summary>
        /// Move the Illustration group to below the specified rectangle (which is different for different illustration schemes (inline vs. external)) and
        /// adjusts the CaptionFrame to be the appropriate size and position 
        /// </summary>
        /// <param name="imageObject">The image object of the illustration</param>
        /// <param name="rectangle">The rectangle we will do this relative to</param>
        /// <param name="illustrationGroup">The group containing all the parts of the illustration (caption, rectangle, image)</param>
        /// <param name="page">The page, needed for CS6</param>
        /// <param name="docPrefs">Document preferences</param>
        void PositionUnderIllustrationAndFitText(object imageObject, Rectangle rectangle, Group illustrationGroup, Page page, PADocPreferences docPrefs);

        /// <summary>
        /// Resize the CaptionFrame to the size of its text, and have its width match the given rectangle
        /// </summary>
        /// <param name="imageRectangle">The rectangle whose width the caption takes</param>
        /// <param name="page">InDesign page we are adding this to</param>
        /// <param name="docPrefs">Document preferences</param>
        void FitToText(Rectangle imageRectangle, Page page, PADocPreferences docPrefs);

        /// <summary>
        /// Always returns true here; the caption gets the hidden style and minimum height, and the
        /// rectangle is shrunk to the image.
        /// </summary>
        bool Hide(object imageObject, Rectangle imageRectangle, Group group, Document document);
        /// <summary>
        /// Always returns true here; the caption is placed imageToCaptionSpace below the rectangle
        /// and fit to its text.
        /// </summary>
        bool Show(object imageObject, Rectangle rectangle, Group group, Document document, double imageToCaptionSpace);
    }
}
