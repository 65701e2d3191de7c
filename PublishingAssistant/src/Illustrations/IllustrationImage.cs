/*
 * Adapts the illustration base to a rectangle frame and its first graphic, storing the size
 * settings string in the rectangle's Label. The constructor reads the original millimetre size
 * from a six-part label, or measures the graphic's current bounds when the label has any other
 * shape, then looks up the active PA document. Resize overrides run the base resize and then
 * FinishResize, which refits the frame and pins frame and image tops to the SavedImageTop that
 * resize recorded. Caption show/hide throws, and text wrap is a no-op reporting false.
 */
using System;
using System.Globalization;
using NetLoc;
using InDesign;
using PublishingAssistant;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;


namespace PublishingAssistant.Illustrations
{
    public sealed class IllustrationImage: IllustrationBase
    {

        protected override Page Page { get=>page; set=>page=value;}

        /// <summary>
        /// Image, Page and Document must be set before the label is read, because the fallback
        /// measurement needs Image and Document.
        /// </summary>
        public IllustrationImage(Rectangle rectangle)
        {
            Rectangle = rectangle;
            Image = Rectangle.AllGraphics.IDFirst();
            Page = Rectangle.MyParentPage();
            Document = Rectangle.IDParentUntilClassEncountered<Document>();
            string[] parts = Rectangle.Label.Split('|');
            // Exactly six pipe-separated parts are treated as a stored settings string whose first
            // two parts are the original millimetre sizes.
            if(parts.GetUpperBound(0) == 5)
            {
                // Label is set from a past instance of PA so OriginalX/YMMs should have been set as well.
                OriginalXMMs = ParseUtilities.ParseDouble(parts[0]);
                OriginalYMMs = ParseUtilities.ParseDouble(parts[1]);
            }
            else
            {
                // This executes when PA was not the agent to set the label. But since we cannot pass
                // OriginalXMMS and OriginalYMMs through the constructor we need to derive them here.
                // We are taking the measurement from the current bounds of the graphic and assume
                // that this is the final size.
                double[] gb = IDO.GeometricBounds(Image);
                // Each edge is converted from ruler units to millimetres separately before
                // subtracting, giving the graphic's current width and height as its originals.
                OriginalXMMs = gb[3].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, Document) -
                                  gb[1].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, Document);
                OriginalYMMs = gb[2].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, Document) -
                                  gb[0].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, Document);
            }

            IDUtilities.CreateIdAppObject();
            PublishingAssistant.Documents.PADocument doc;
            PABook book;
            // Fills the PA document and book for the active InDesign document; only the document
            // and its preferences are kept.
            ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book);
            PADocument = doc;
            DocPrefs = doc.Preferences;
            ReportSelection("Image");
        }

        public override void Reset(OperationOptions options)
        {
            // Reset means 100 percent of the recorded original size in both directions.
            ResizeByAbsolutePercent(100, 100, options);
        }

        public override void ResizeByAbsolutePercent(double amountX, double amountY, OperationOptions options)
        {
            // The rectangle's label supplies the size settings string that the base method parses.
            base.ResizeByAbsolutePercent(amountX, amountY, Rectangle.Label);
            FinishResize();
        }

        public override void ResizeByExplicit(string amountX, string amountY, OperationOptions options)
        {
            base.ResizeByExplicit(amountX, amountY, options);
            FinishResize();
        }

        /// <summary>
        /// Only FinishResize runs, so it re-pins the frame with whatever SavedImageTop and
        /// SavedBlankSpace an earlier operation left.
        /// </summary>
        public override void ResizeByColumns(int numberOfCols, bool maintainAspectRatio, OperationOptions options)
        {
          FinishResize();
        }

        public override void ResizeByLines(double lines, bool maintainAspectRatio, OperationOptions options)
        {
            base.ResizeByLines(lines, maintainAspectRatio, options);
            FinishResize();
        }
        public override void SetTextWrap(bool columnWide) { }
        public override bool GetTextWrap() { return false; }

        public override void FlipIllustration(idFlip flipOption)
        {
            // A flipOption equal to zero returns without touching the frame.
            if (flipOption == 0)
                return;

            Rectangle.FlipItem(flipOption);
        }

        public override void RotateIllustration(bool rotateCCW, OperationOptions options)
        {
            RotateIllustration(rotateCCW, Rectangle.Label);
        }

        public override void ShowHideCaption(bool showCaption)
        {
            throw new InvalidPADataException("This illustration was not inserted by PA. You cannot show or hide the caption.", Localizer.Str("This illustration was not inserted by PA. You cannot show or hide the caption."));
        }

        public override void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
        {
            string origX = OriginalXMMs.ToString(CultureInfo.InvariantCulture);
            string origY = OriginalYMMs.ToString(CultureInfo.InvariantCulture);
            // The static overload fills empty setting, x and y with defaults before the string is
            // written to the label.
            Rectangle.Label = BaseSaveSizeSettings(setting, x, y, maintainAspectRatio, origX, origY);
        }

        /// <summary>
        /// Must follow a call that set SavedImageTop and SavedBlankSpace, since both values
        /// position the refitted frame and image.
        /// </summary>
        private void FinishResize()
        {
            // Fitting the frame to the graphic may move its top, so the top is reset from
            // SavedImageTop afterwards.
            Rectangle.Fit(idFitOptions.idFrameToContent);
            double[] gb = Rectangle.IDGeometricBounds();
            double height = gb[2] - gb[0];
            gb[0] = SavedImageTop;
            // Example: saved top 20, fitted height 50 and blank space 5 put the frame from 20 to
            // 75.
            gb[2] = SavedImageTop + height + SavedBlankSpace;
            Rectangle.GeometricBounds = gb;
            
            gb = IDO.GeometricBounds(Image);
            // The image keeps its height and moves so its top matches the frame's restored top.
            gb[2] = SavedImageTop + (gb[2] - gb[0]);
            gb[0] = SavedImageTop;

            IDO.SetGeometricBounds(Image, gb);
        }
    }
}
