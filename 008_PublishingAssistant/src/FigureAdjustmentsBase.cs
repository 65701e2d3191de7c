using System;
using System.Diagnostics;
using System.Globalization;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// this class serves to contain some variables that need to be instantiate before any
	/// instance of FigureAdjustmentsIO or FigureAdjustmentsCoreIDPackage can be used.
	/// It's mostly supplying functionality that both sub-classes need.
	/// </summary>
	public abstract class FigureAdjustmentsBase
	{
		protected InDesign.Group figureGroup;
		protected IDTextFrame textFrameCaption;
		protected InDesign.Rectangle figureRectangle;
		protected object figure;
		protected InDesign.Page figurePage;
		protected InDesign.Document figureIdDoc;
		protected IDocument figureDocument;
		protected double originalXMMs;
		protected double originalYMMs;
		protected double saveTop;
		protected double saveBlankSpace;
		protected Job job;
		protected IDocPreferences docPreferences;

		#region abstracts

		public abstract void ResizeByAbsolutePercent(double amountX, double amountY);
		public abstract void ResizeByExplicit(string amountX, string amountY);
		public abstract void ResizeByColumns(int numberOfCols, bool maintainAspectRatio);
		public abstract void ResizeByLines(double lines, bool maintainAspectRatio);
		public abstract void SetTextWrap(bool columnWide);
		public abstract bool GetTextWrap();
		public abstract void FlipPic(InDesign.idFlip flipOption);
		public enum PicPositionWithinColumn
		{
			None = 0,
			TopLeft = 1,
			TopCenter,
			TopRight,
			CenterLeft,
			CenterCenter,
			CenterRight,
			BottomLeft,
			BottomCenter,
			BottomRight
		}
		public abstract void MovePic(PicPositionWithinColumn picPos);
		public abstract void RotatePic(bool rotateCounterClockWise);
		public abstract void ShowHideCaption(bool showCaption);
		public abstract void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio);
		#endregion

		#region properties
		/// <summary>
		/// Bounds are read fresh from the figure on each access, in the order top, left, bottom,
		/// right.
		/// </summary>
		public double[] FigureGB => IDO.GeometricBounds(figure);
		public InDesign.Document FigureInDesignDoc => figureIdDoc;
		public bool CaptionIsHidden =>
			textFrameCaption.AppliedObjectStyle.Name == "ImageHiddenCaption";

		/// <summary>
		/// A figure with no page is treated as floating, for example on the pasteboard.
		/// </summary>
		public bool FigureIsFloating => figurePage == null;
		#endregion

		#region Protected functions
		/// <summary>
		/// this resizes the picture relative to its current size.
		/// amountX is in the azimuth dimension.
		/// amountY is in the altitude dimension.
		/// The original ("100%") aspect ratio is also considered to be in the
		/// altitude dimension.
		/// </summary>
		/// <param name="amountX">+ to make it bigger, - to make it smaller</param>
		/// <param name="amountY">+ to make it bigger, - to make it smaller</param>
		protected void BaseResizeByRelativePercent(double amountX, double amountY)
		{
			// Top and the gap below the figure inside the rectangle are recorded before resizing
			// so callers can restore the layout around the figure.
			saveTop = IDO.GeometricBounds(figure)[0];
			saveBlankSpace = figureRectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(figure)[2];
			var fgb = IDO.GeometricBounds(figure);
			// note: old versions of InDesign don't resize both scales at once like this scripting call seems to.
			IDO.SetHorizontalScale(figure, IDO.HorizontalScale(figure) + amountX);
			IDO.SetVerticalScale(figure, IDO.VerticalScale(figure) + amountY);
			var fgb2 = IDO.GeometricBounds(figure);
			// Scaling may move the figure; keep the new width and height but pin the left edge
			// back to where it was before.
			fgb2[3] = fgb[1] + (fgb2[3] - fgb2[1]);
			fgb2[1] = fgb[1];

			// Likewise pin the top edge, keeping the new height.
			fgb2[2] = fgb[0] + (fgb2[2] - fgb2[0]);
			fgb2[0] = fgb[0];
			IDO.SetGeometricBounds(figure, fgb2);
		}

		protected void BaseResizeByAbsolutePercent(double amountX, double amountY, string originalSizeSettings)
		{
			saveTop = IDO.GeometricBounds(figure)[0];
			saveBlankSpace = figureRectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(figure)[2];
			string setting="", x="", y="";
			bool dontCare = true;
			// Only the side effect matters here: if no saved settings parse, the default string is
			// rebuilt, and the out values are ignored.
			BaseGetSizeSettings(ref setting,ref x,ref y,ref dontCare, ref originalSizeSettings);
			var fgb = IDO.GeometricBounds(figure);
			// The percentage applies to the original size, not the current one: an original 80 mm
			// wide at 50 gives 40 mm, converted to ruler units.
			var resizeWidth = UnitUtilities.ConvertUnits(originalXMMs * amountX / 100, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuRulerUnits, 1, figureIdDoc);
			var resizeHeight = UnitUtilities.ConvertUnits(originalYMMs * amountY / 100, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuRulerUnits, 2, figureIdDoc);
			// The top-left corner stays fixed and only the right and bottom edges move.
			fgb[3] = fgb[1] + resizeWidth;
			fgb[2] = fgb[0] + resizeHeight;
			IDO.SetGeometricBounds(figure, fgb);
		}
		protected void BaseResizeByExplicit(string amountX, string amountY)
		{
			// Converts the requested sizes to millimeters
			double explicitValue = UnitUtilities.ConvertStringValueToUnits(amountX, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuMillimeters);
			// Values under 2 mm are rejected before any geometry is touched, so a failed request
			// leaves the figure unchanged.
			if (explicitValue < 2)
			{
				throw new InvalidPADataException($"You have requested an image width less then 2 mm. This is too small.",
					Localizer.Str("You have requested an image width less then 2 mm. This is too small."));
			}
			double explicitValue2 = UnitUtilities.ConvertStringValueToUnits(amountY, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuMillimeters);
			if (explicitValue2 < 2)
			{
				throw new InvalidPADataException($"You have requested an image height less then 2 mm. This is too small.",
					Localizer.Str("You have requested an image height less then 2 mm. This is too small."));
			}
			saveTop = IDO.GeometricBounds(figure)[0];
			saveBlankSpace = figureRectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(figure)[2];
			var fgb = IDO.GeometricBounds(figure);
			fgb[3] = fgb[1] + UnitUtilities.ConvertUnits(explicitValue, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuRulerUnits, 1, figureIdDoc);
			fgb[2] = fgb[0] + UnitUtilities.ConvertUnits(explicitValue2, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuRulerUnits, 2, figureIdDoc);
			IDO.SetGeometricBounds(figure, fgb);
		}

		protected void BaseResizeByLines(double lines, bool maintainAspectRatio)
		{
			// One line equals the leading of the "default" paragraph style, converted from points
			// to ruler units.
			double readyForSorting = UnitUtilities.ConvertUnits(figureIdDoc.ParagraphStyles.IDItem("default").ParaLeading(),
				MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, figureIdDoc);
			saveTop = IDO.GeometricBounds(figure)[0];
			saveBlankSpace = figureRectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(figure)[2];
			var fgb = IDO.GeometricBounds(figure);
			var height = fgb[3] - fgb[1];
			var width = fgb[2] - fgb[0];
			// Lines are added to the height; a negative count shrinks the figure.
			fgb[2] = fgb[0] + width + (lines * readyForSorting);
			if (maintainAspectRatio)
				fgb[3] = fgb[1] + (height / (width / (fgb[2] - fgb[0])));
			IDO.SetGeometricBounds(figure, fgb);
		}

		protected void BaseGetSizeSettings(ref string setting, ref string x, ref string y, ref bool maintainAspectRatio,
			ref string originalSizeSettings)
		{
			var haveOriginalSizeSettings = false;
			if (originalSizeSettings != "")
			{
				// check data for correct format
				var parts = originalSizeSettings.Split('|');
				// A valid string has exactly six fields, origX|origY|setting|x|y|aspect; any other
				// count falls back to the default.
				if (parts.GetUpperBound(0) == 5)
				{
					setting = parts[2];
					x = parts[3];
					y = parts[4];
					// The aspect flag is compared ignoring case because bool.ToString writes
					// "True".
					maintainAspectRatio = parts[5].Equals("true", StringComparison.OrdinalIgnoreCase);
					haveOriginalSizeSettings = true;
				}
			}
			if (!haveOriginalSizeSettings)
			{
				// Fields 0 and 1 hold the original size in millimetres, written with the invariant
				// culture so a comma decimal separator cannot add fields.
				originalSizeSettings = originalXMMs.ToString(CultureInfo.InvariantCulture) + "|" + originalYMMs.ToString(CultureInfo.InvariantCulture) + "|Percentage|100|100|True";
			}
		}

		protected string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
		{
			return originalXMMs.ToString(CultureInfo.InvariantCulture) + "|" + originalYMMs.ToString(CultureInfo.InvariantCulture) + "|" +
					setting + "|" + x + "|" + y + "|" +
					maintainAspectRatio.ToString();
		}

		/// <summary>
		/// This rotates It 90 degrees while keeping the centered on the same location.
		/// Then you have to adjust the Geometric Bounds of the Figure frame
		/// and finaly move the Caption frame.
		/// </summary>
		/// <param name="rotateCounterClockWise">false for clockwise, true for counter-clockwise</param>
		protected void BaseRotatePic(bool rotateCounterClockWise, string originalSizeSettings)
		{
			const InDesign.idAnchorPoint centerAnchor = InDesign.idAnchorPoint.idCenterAnchor;
			var originalRectangleGB = figureRectangle.IDGeometricBounds(); // for comparison
			saveTop = originalRectangleGB[0];
			saveBlankSpace = originalRectangleGB[2] - IDO.GeometricBounds(figure)[2];

			// Set the TransformationReferencePoint to the center since the
			// rotation script is based on the center.
			FigureInDesignDoc.LayoutWindows.IDFirst().TransformReferencePoint = centerAnchor;

			var figGB = IDO.GeometricBounds(figure);
			var newGB = IDO.GeometricBounds(figure);
			var parentPageGB = IDUtilities.MyParentPage(figure).IDBounds();

			// center the figure on its parent page

			newGB[0] = (parentPageGB[2] - parentPageGB[0] + figGB[0] - figGB[2])/2;
			newGB[2] = (parentPageGB[2] - parentPageGB[0] + figGB[2] - figGB[0])/2;
			newGB[1] = (parentPageGB[3] - parentPageGB[1] + figGB[1] - figGB[3])/2;
			newGB[3] = (parentPageGB[3] - parentPageGB[1] + figGB[3] - figGB[1])/2;

			IDO.SetGeometricBounds(figure, newGB);

			// Counter-clockwise adds 90 degrees and clockwise subtracts 90.
			IDO.SetRotationAngle(figure, IDO.RotationAngle(figure) + (rotateCounterClockWise ? 90 : -90));

			//now adjust the anchor back to the upper left corner
			var figNowGB = IDO.GeometricBounds(figure);
			// Move the rotated bounds back so the top-left matches the rectangle's original
			// top-left, keeping the swapped dimensions.
			figNowGB[3] = originalRectangleGB[1] + (figNowGB[3] - figNowGB[1]);
			figNowGB[1] = originalRectangleGB[1];
			figNowGB[2] = originalRectangleGB[0] + (figNowGB[2] - figNowGB[0]);
			figNowGB[0] = originalRectangleGB[0];
			IDO.SetGeometricBounds(figure, figNowGB);

			// now adjust the figureRectangle.
			originalRectangleGB[2] = figNowGB[2] + saveBlankSpace;
			originalRectangleGB[3] = figNowGB[3];
			figureRectangle.GeometricBounds = originalRectangleGB;

			//and the Caption frame
			var captionGB = textFrameCaption.IDGeometricBounds();
			// The caption keeps its height and is moved to start at the rectangle's new bottom.
			captionGB[2] = originalRectangleGB[2] + (captionGB[2] - captionGB[0]);
			captionGB[0] = originalRectangleGB[2];
			textFrameCaption.GeometricBounds = captionGB;

			// swap originalX and originalY
			string setting="", x="", y="";
			var dontCare = true;
			BaseGetSizeSettings(ref setting,ref x,ref y,ref dontCare, ref originalSizeSettings);
			// After a quarter turn the original width and height trade places, as do the saved x
			// and y passed below.
			var tempD = originalXMMs;
			originalXMMs = originalYMMs;
			originalYMMs = tempD;

			SaveSizeSettings(setting, y, x, dontCare);
		}

		protected bool BaseHideCaption()
		{
			// Returns false when the caption is already hidden, so the caller can skip any
			// follow-up work.
			if (CaptionIsHidden)
				return false;
			// Size the figureRectangle to the figure so BaseRotatePic works.
			// Don't adjust the contents, we just do this for safekeeping.
			var fgb = IDO.GeometricBounds(figure);
			// The rectangle shrinks to the figure alone, with no caption space, which
			// BaseRotatePic depends on.
			IDO.SetGeometricBounds(figureRectangle, fgb);
			IDUtilities.SetupHiddenCaptionParagraphStyle(FigureInDesignDoc);
			FigureInDesignDoc.ApplyObjectStyleToObject(textFrameCaption, "ImageHiddenCaption");
			// now adjust the hidden captionFrame to fit its contents
			textFrameCaption.SetFrameHeightToMinimumAllowedSize();
			return true;
		}

		protected bool BaseShowCaption()
		{
			if (!CaptionIsHidden)
				return false;
			// Re-size the figureRectangle so it includes the Caption text frame as well
			var gb = IDO.GeometricBounds(figure);
			// The rectangle is extended below the figure by the image-to-caption gap so the
			// caption fits under it again.
			gb[2] += docPreferences.ImageToCaptionSpace; // add MarginBottom
			figureRectangle.GeometricBounds = gb;
			FigureInDesignDoc.ApplyObjectStyleToObject(textFrameCaption, "ImageCaption");
			textFrameCaption.Fit(InDesign.idFitOptions.idFitFrameToContent);
			return true;
		}

		protected static string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio,
			string origX, string origY)
		{
			var ar = "False";
			if (maintainAspectRatio)
				ar = "True";
			// Empty fields get the same defaults as a new figure: Percentage, 100, 100.
			if (setting == "")
				setting = "Percentage";
			if (x == "")
				x = "100";
			if (y == "")
				y = "100";
			return origX + "|" + origY + "|" + setting + "|" + x + "|" + y + "|" + ar;
		}
		protected void ReportSelection(string classType)
		{
			var picName = "";
			if (!IDUtilities.IsPicture(figure))
			{
				Trace.TraceInformation("Unknown InDesign graphic type: {0}", DebugUtilities.GetTypeName(figure));
			}
			else
			{
				picName = IDO.Label(figure);
			}
			// A null page is reported as floating, matching FigureIsFloating.
			var figPageName = (figurePage == null) ? "Floating" : figurePage.Name;
			Trace.TraceInformation($"~~~ Selected Figure {classType}: {picName}; Page {figPageName}.");
		}
		#endregion
	}
}
