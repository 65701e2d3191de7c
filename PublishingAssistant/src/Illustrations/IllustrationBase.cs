/*
 * Resizes and rotates an InDesign graphic and the rectangle frame around it, keeping the frame
 * tied to the graphic. Bounds arrays are read as [top, left, bottom, right]. Each operation first
 * stores the image top and the gap between image bottom and frame bottom in SavedImageTop and
 * SavedBlankSpace. It then sets the image bounds and rebuilds the frame with its bottom lowered by
 * that gap. Size settings travel as a six-part pipe-separated string: original width mm|original
 * height mm|setting|x|y|aspect flag. GetSizeSettings parses that string, BaseSaveSizeSettings
 * builds it, and subclasses decide where it is stored.
 */
using System.Diagnostics;
using System;
using System.Globalization;
using NetLoc;
using InDesign;
using PublishingAssistant;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations
{
    /// <summary>
    /// Every member here reads Rectangle, Image, Document and the original sizes, so a derived
    /// constructor must set them before any operation is called.
    /// </summary>
    public abstract class IllustrationBase
    {
        protected Page page;
        protected Job job;

        public abstract void FlipIllustration(idFlip flipOption);
        public abstract void Reset(OperationOptions options);
        public abstract void ResizeByColumns(int numberOfCols, bool maintainAspectRatio, OperationOptions options);
        public abstract void ResizeByAbsolutePercent(double amountX, double amountY, OperationOptions options);
        public abstract void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio);
        public abstract void RotateIllustration(bool rotateCounterClockWise, OperationOptions options);
        public abstract void ShowHideCaption(bool showCaption);
        public abstract bool GetTextWrap();
        public abstract void SetTextWrap(bool columnWide);


        public virtual Bounds Bounds
        {
            get { return RectangleBounds; }
        }
        public Rectangle Rectangle { get; protected set; }

        public Bounds RectangleBounds
        {
            get { return Rectangle.GetBounds(); }
            set {Rectangle.SetBounds(value); }
        }

        /// <summary>
        /// Held as object because the graphic's concrete type varies; all geometry goes through the
        /// IDO helpers.
        /// </summary>
        public object Image { get; protected set; }

        public Bounds ImageBounds
        {
            get { return IDO.GetBounds(Image); }
            set { IDO.SetGeometricBounds(Image, value.ToArray()); }
        }

        protected virtual Page Page { get=>page; set=>page=value;}

        public Document Document { get; set; }
        protected PADocument PADocument { get; set; }
        /// <summary>
        /// Unscaled width in millimetres that absolute percentages are measured against;
        /// RotateIllustration swaps it with OriginalYMMs.
        /// </summary>
        protected double OriginalXMMs { get; set; }
        protected virtual double OriginalWidthInRulerUnits { get { return UnitUtilities.ConvertUnits(OriginalXMMs, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, Document); } }
        protected double OriginalYMMs { get; set; }
        protected virtual double OriginalHeightInRulerUnits { get {return UnitUtilities.ConvertUnits(OriginalYMMs, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, Document);} }
        protected virtual Size OriginalSizeInRulerUnits { get {return new Size(OriginalWidthInRulerUnits, OriginalHeightInRulerUnits);} }

        /// <summary>
        /// Shared hand-off between a resize and any later frame fix-up, such as a subclass refit,
        /// so it must be written before the image bounds change.
        /// </summary>
        protected double SavedImageTop { get; set; }
        protected double SavedBlankSpace {get; set;}
        protected Job Job { get { return job; } set { job = value; } }
        protected PADocPreferences DocPrefs { get; set; }

        public enum HorizontalPosition { None, Left, Center, Right, NoChange }
        public enum VerticalPosition { None, Top, Center, Bottom, NoChange }
        public double[] IllustrationGB { get { return IDO.GeometricBounds(Image); } }
        /// <summary>
        /// A graphic with no parent page, for example one on the pasteboard, counts as floating.
        /// </summary>
        public bool IllustrationIsFloating { get { return Page == null; } }

        /// <summary>
        /// On a well-formed string only the four output refs are filled; on any other shape only
        /// originalSizeSettings is replaced with defaults built from the current original sizes,
        /// and the other refs keep what the caller passed.
        /// </summary>
        protected void GetSizeSettings(ref string setting, ref string x, ref string y, ref bool maintainAspectRatio, ref string originalSizeSettings)
        {
            string[] parts = originalSizeSettings.Split('|');
            // GetUpperBound(0) == 5 means exactly six parts, so five or seven parts both fall
            // through to the defaults.
            if (parts.GetUpperBound(0) == 5)
            {
                setting = parts[2];
                x = parts[3];
                y = parts[4];
                // Case-insensitive so it matches the "True"/"False" written by bool.ToString and
                // the static BaseSaveSizeSettings.
                maintainAspectRatio = parts[5].Equals("true", StringComparison.OrdinalIgnoreCase);
                return;
            }

            // Label was corrupt. Do not try to fix it. Just set everything to defaults and let the program go on.
            // Setting can be Percentage, Columns, Lines, or Explicit
            parts = new string[] { OriginalXMMs.ToString(CultureInfo.InvariantCulture), OriginalYMMs.ToString(CultureInfo.InvariantCulture), "Percentage" /* percent */, "100" /* X */, "100" /* Y */, "True" /* retain */ };

            originalSizeSettings = parts[0] + "|" + parts[1] + "|" + parts[2] + "|" + parts[3] + "|" + parts[4] + "|" + parts[5];
        }

        /// <summary>
        /// Scales relative to the current scale and then slides the result back so the old top-left
        /// corner stays put.
        /// </summary>
        protected virtual void ResizeByRelativePercent(double amountX, double amountY, OperationOptions options)
        {
            // Top and left are fixed for rescalings.
            SavedImageTop = IDO.GeometricBounds(Image)[0];
            SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(Image)[2];

            double[] vals = IDO.GeometricBounds(Image);
            // amountX is added to the current scale in percent points, so 100 with amountX 25
            // becomes 125, not 125 percent of the old size.
            IDO.SetHorizontalScale(Image, IDO.HorizontalScale(Image) + amountX);
            IDO.SetVerticalScale(Image, IDO.VerticalScale(Image) + amountY);

            double[] adjustfitvals = IDO.GeometricBounds(Image);
            // Keeps the new width but restores the old left, e.g. old left 10, scaled left 5 and
            // right 65 give left 10 and right 70.
            adjustfitvals[3] = vals[1] + (adjustfitvals[3] - adjustfitvals[1]);
            adjustfitvals[1] = vals[1];
            adjustfitvals[2] = vals[0] + (adjustfitvals[2] - adjustfitvals[0]);
            adjustfitvals[0] = vals[0];

            IDO.SetGeometricBounds(Image, adjustfitvals);
     
        }

        /// <summary>
        /// Sizes the image as a percentage of its original millimetre size, not of its current
        /// size, so 100/100 restores the recorded original.
        /// </summary>
        public virtual void ResizeByAbsolutePercent(double amountX, double amountY, string originalSizeSettings)
        {
            Bounds gb = IDO.GetBounds(Image);
            Bounds fgb = Rectangle.GetBounds();

            // Top is fixed for re-scaling.
            SavedImageTop = gb.Top;
            SavedBlankSpace = fgb.Bottom - gb.Bottom;

            string setting = "";
            string x = "";
            string y = "";
            bool maintainAspectRatio = true;

            GetSizeSettings(ref setting, ref x, ref y, ref maintainAspectRatio, ref originalSizeSettings);


            // Example: OriginalXMMs 80 with amountX 50 gives 40 mm, converted to ruler units
            // before use.
            double newWidth = (OriginalXMMs *amountX/100).ConvertUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, Document);
            double newHeight = (OriginalYMMs *amountY/100).ConvertUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, Document);

            Bounds translatedBounds = gb.WithWidth(newWidth).WithHeight(newHeight).TranslateWithTopAt(SavedImageTop);
            IDO.SetGeometricBounds(Image, translatedBounds.ToArray());

            // The frame takes the image bounds with the remembered gap added below, so the space
            // under the image survives the resize.
            Bounds rectangleBounds = translatedBounds.WithBottomLowerBy(SavedBlankSpace);
            Rectangle.SetBounds(rectangleBounds);
        }

        /// <summary>
        /// Derives a height that keeps the current aspect ratio, e.g. a 100 by 50 image with x 40
        /// gives ratio 2.5 and y 20; x of zero yields y 0, which the two-argument overload rejects.
        /// </summary>
        public void ResizeByExplicit(double x)
        {
            Bounds gb = IDO.GetBounds(Image);
            double curwidth = gb.Width;
            double curheight = gb.Height;
            double ratio = curwidth / x;
            double y = curheight / ratio;
            ResizeByExplicit(x, y);
        }

        public void ResizeByExplicit(double x, double y)
        {
            // Both limits are in millimetres, checked before any bounds are touched, so a rejected
            // request leaves the image and frame unchanged.
            if(x < 2.0)
            {
                throw new InvalidPADataException("You have requested an image width less then 2 mm. This is too small.", Localizer.Str("You have requested an image width less then 2 mm. This is too small."));
            }

            if(y < 2.0)
            {
                throw new InvalidPADataException("You have requested an image height less then 2 mm. This is too small.", Localizer.Str("You have requested an image height less then 2 mm. This is too small."));
            }

            // Left X and Top are fixed for re-scaling.
            SavedImageTop = IDO.GeometricBounds(Image)[0];
            SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(Image)[2];

            //Left does not change.
            double[] gb = IDO.GeometricBounds(Image);
            // x and y are millimetres and are converted to ruler units before being added to the
            // fixed left and top.
            gb[3] = gb[1] + x.ConvertUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, Document);
            gb[2] = gb[0] + y.ConvertUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, Document);

            IDO.SetGeometricBounds(Image, gb);

            Bounds ngb = IDO.GetBounds(Image);

            // The frame copies the image's left and right as well, so any side margin the frame
            // had is dropped.
            Bounds fgb = ngb.WithBottomLowerBy(SavedBlankSpace);
            Rectangle.SetBounds(fgb);
        }


        public virtual void ResizeByExplicit(string amountX, string amountY, OperationOptions options)
        {
            // Both strings are parsed into millimetres, the unit the two-argument overload
            // expects.
            double width = amountX.ConvertStringValueToUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
            double height = amountY.ConvertStringValueToUnits(MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
            ResizeByExplicit(width, height);
        }

        public virtual void ResizeByLines(double lines, bool maintainAspectRatio, OperationOptions options)
        {
            // One line is the actual leading of the "default" paragraph style, converted from
            // points to ruler units.
            double leadingInLines = Document.ParagraphStyles.IDItem("default").IDActualLeading().
                              ConvertUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Document);

            SavedImageTop = IDO.GeometricBounds(Image)[0];
            SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(Image)[2];

            double[] gb = IDO.GeometricBounds(Image);
            double curwidth = gb[3] - gb[1];
            double curheight = gb[2] - gb[0];
            // Adds whole lines to the current height, e.g. height 30, leading 5 and 2 lines give
            // 40; a negative count shrinks the image.
            gb[2] = gb[0] + curheight + (lines * leadingInLines);

            if (maintainAspectRatio)
            {
                // Width grows by the same factor as height, e.g. width 60 with height 30 to 40
                // gives 60 / (30 / 40) = 80.
                gb[3] = gb[1] + (curwidth / (curheight / (gb[2] - gb[0])));
            }


            IDO.SetGeometricBounds(Image, gb);

            Bounds ngb = IDO.GetBounds(Image);
            Bounds fgb = ngb.WithBottomLowerBy(SavedBlankSpace);
            Rectangle.SetBounds(fgb);
        }


        /// <summary>
        /// Rotates the image 90 degrees about its centre, puts it back at the frame's old top-left,
        /// then swaps the original sizes and rewrites the settings with x and y exchanged.
        /// </summary>
        protected void RotateIllustration(bool rotateCounterClockWise, string originalSizeSettings)
        {
            double[] fgb = Rectangle.IDGeometricBounds();

            // Can't assume that top lefts will stay in the same location when frame is rotated, so we must always
            // save these before rotating anything.
            SavedImageTop = fgb[0];
            SavedBlankSpace = fgb[2] - IDO.GeometricBounds(Image)[2];

            // Set the transform reference point to the center.
            Document.LayoutWindows.IDFirst().TransformReferencePoint = idAnchorPoint.idCenterAnchor;

            double[] imgRecPoint = IDO.GeometricBounds(Image);
            double[] illPoint = IDO.GeometricBounds(Image);
            double[] pageBounds = IDUtilities.MyParentPage(Image).IDBounds();
 
            // Centres the image within the page's height and width measured from zero, e.g. page
            // height 297 and image height 100 give top 98.5 and bottom 198.5.
            illPoint[0] = ((pageBounds[2]-pageBounds[0])+imgRecPoint[0]-imgRecPoint[2])/2;
            illPoint[2] = ((pageBounds[2]-pageBounds[0])+imgRecPoint[2]-imgRecPoint[0])/2;
            illPoint[1] = ((pageBounds[3]-pageBounds[1])+imgRecPoint[1]-imgRecPoint[3])/2;
            illPoint[3] = ((pageBounds[3]-pageBounds[1])+imgRecPoint[3]-imgRecPoint[1])/2;


            IDO.SetGeometricBounds(Image, illPoint);
            // The 90 degree step is signed by direction and added to the current angle, so
            // repeated calls accumulate.
            IDO.SetRotationAngle(Image, IDO.RotationAngle(Image) + (rotateCounterClockWise ? 90 : -90));

            double[] gb = IDO.GeometricBounds(Image);

            // Setting the width and height is not enough because they were set on an unrotated frame.
            // So the X and Y coords need to be set as well to make the frame as large as the art.
            gb[3] = fgb[1] + (gb[3] - gb[1]);
            gb[1] = fgb[1];
            gb[2] = fgb[0] + (gb[2] - gb[0]);
            gb[0] = fgb[0];
            IDO.SetGeometricBounds(Image, gb);

            // The frame keeps its top and left, takes the rotated image's right, and ends
            // SavedBlankSpace below the image bottom.
            fgb[2] = gb[2] + SavedBlankSpace;
            fgb[3] = gb[3];
            Rectangle.GeometricBounds = fgb;

            string setting = "";
            string x = "";
            string y = "";
            bool maintainAspectRatio = true;

            // Reads the current setting, x, y and aspect flag before the original sizes are
            // swapped.
            GetSizeSettings(ref setting, ref x, ref y, ref maintainAspectRatio, ref originalSizeSettings);

            // After a quarter turn the original width and height exchange places, so later
            // absolute percentages apply to the rotated shape.
            var temp = OriginalYMMs;
            OriginalYMMs = OriginalXMMs;
            OriginalXMMs = temp;

            // x and y are passed swapped to match the swapped original sizes.
            SaveSizeSettings(setting, y, x, maintainAspectRatio);
        }

        /// <summary>
        /// The aspect flag comes from bool.ToString, giving "True" or "False", which
        /// GetSizeSettings reads case-insensitively.
        /// </summary>
        protected string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
        {
            string origX = OriginalXMMs.ToString(CultureInfo.InvariantCulture);
            string origY = OriginalYMMs.ToString(CultureInfo.InvariantCulture);

            return origX + "|" + origY + "|" + setting + "|" + x + "|" + y + "|" + (maintainAspectRatio).ToString();
        }


        /// <summary>
        /// Empty setting, x or y become "Percentage", "100" and "100", so a stored string always
        /// has six non-empty parts after the originals.
        /// </summary>
        protected static string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio,
                                               string origX, string origY)
        {
            string maintain = "False";

            if (maintainAspectRatio)
                maintain = "True";

            if (setting == "")
                setting = "Percentage";

            if (x == "")
                x = "100";

            if (y == "")
                y = "100";

            return origX + "|" + origY + "|" + setting + "|" + x + "|" + y + "|" + maintain;
        }


        /// <summary>
        /// Only known image types contribute their label to the trace message; unknown types log
        /// their type name and leave the description empty.
        /// </summary>
        protected void ReportSelection(string classType)
        {
            string desc = "";
            if (!IllustrationUtilities.IsKnownImageType(Image))
                Trace.TraceInformation("Unknown InDesign graphic type: {0}", Image.GetTypeName());
            else
                desc = IDO.Label(Image);
            string pageName = Page == null ? "Floating" : Page.Name;
            Trace.TraceInformation("~~~ Selected Illustration {0}: {1}; Page {2}.", classType, desc, pageName);
        }
    }
}
