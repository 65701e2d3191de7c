using PtxUtils;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
    // Provides methods useful when working with Captions
    internal class CaptionUtilities
    {
        // Sets up (if needed) a hidden caption object style
        public static void SetupHiddenCaptionObjectStyle(InDesign.Document idDoc)
        {
            // Make sure there's a caption object style
            InDesign.ObjectStyle captionStyle = idDoc.ObjectStyles.IDItem("ImageHiddenCaption");
            // The null check must come first, because reading the applied style's name on an unset
            // style would fail.
            if (captionStyle.AppliedParagraphStyle == null || captionStyle.IDAppliedParagraphStyle().Name != "imageHiddenCaption")
            {
                // The style is rewritten only when it differs, so a document that is already
                // correct is left unchanged.
                captionStyle.AppliedParagraphStyle = "imageHiddenCaption";
                captionStyle.EnableParagraphStyle = true;
            }
        }

        // Sets up (if needed) a caption for when there is no caption
        public static void SetupEmptyCaptionObjectStyle(InDesign.Document idDoc)
        {
            // Make sure there's a caption object style
            InDesign.ObjectStyle captionStyle = idDoc.ObjectStyles.IDItem("ImageEmptyCaption");
            // Same rule as for the hidden caption: test for null first, and write only on a
            // mismatch.
            if (captionStyle.AppliedParagraphStyle == null || captionStyle.IDAppliedParagraphStyle().Name != "imageEmptyCaption")
            {
                captionStyle.AppliedParagraphStyle = "imageEmptyCaption";
                captionStyle.EnableParagraphStyle = true;
            }
        }
    }
}
