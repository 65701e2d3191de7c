/*
 * Holds the shared state and InDesign operations for resizing, rotating and captioning a placed
 * illustration, and leaves document-specific behaviour to subclasses through the abstract methods.
 * An illustration is an image (idImage) inside a rectangle (imageRectangle), with a caption frame
 * below; the gap between the image bottom and the rectangle bottom is the blank space. Each Base
 * helper records saveTop and saveBlankSpace, then rewrites the image's bounds, indexed as top,
 * left, bottom, right. Size settings travel as a six-field pipe string,
 * origX|origY|setting|x|y|maintain, written by BaseSaveSizeSettings and read by
 * BaseGetSizeSettings.
 */
using System;
using System.Globalization;
using InDesign;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using SIL.Extensions;
using static System.Windows.Forms.MessageBoxButtons;

namespace PublishingAssistant
{
	/// <summary>
	/// This is an abstract class containing all the possible sizing choices that we will need to make. It will be subclassed for all unique document types.
	/// </summary>
	public abstract class IllustrationAdjustmentsBase
	{
		protected Group group;
		protected IDTextFrame textFrameCaption;
		protected Rectangle imageRectangle;
		protected object idImage;
		protected Page page;
		protected Document illustrationIdDoc;
		protected PADocument document;
		/// <summary>
		/// Unscaled width and height in millimetres. Absolute percentages are taken of these, and
		/// rotation swaps them.
		/// </summary>
		protected double originalXMMs;
		protected double originalYMMs;
		/// <summary>
		/// Set by each Base operation before it changes bounds: the image top, and the distance
		/// from the image bottom down to the rectangle bottom.
		/// </summary>
		protected double saveTop;
		protected double saveBlankSpace;
		protected Job job;
		protected PADocPreferences docPreferences;

		#region Abstract Methods
		public abstract void ResizeByAbsolutePercent(double amountX, double amountY);
		public abstract void ResizeByExplicit(string amountX, string amountY);
		public abstract void ResizeByColumns(int numberOfCols, bool maintainAspectRatio);
		public abstract void ResizeByLines(double lines, bool maintainAspectRatio);
		public abstract void SetTextWrap(bool columnWide);
		public abstract bool GetTextWrap();
		public abstract void FlipIllustration(idFlip flipOption);
		public abstract void MoveIllustration(Tuple<HorizontalPosition, VerticalPosition> position, bool inColumn);
		public abstract void RotateIllustration(bool rotateCounterClockWise);
		public abstract void ShowHideCaption(bool showCaption);
		public abstract void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio);
		#endregion
		#region Enumerations
		
		/// <summary>
		/// Specifies the possible horizontal placement positions.
		/// </summary>
		public enum HorizontalPosition
		{
			/// <summary>
			/// Used when neither of the others is appropriate
			/// </summary>
			None,
			/// <summary>
			/// Placement to left edge of wider text block
			/// </summary>
			Left,
			/// <summary>
			/// Placement to centered
			/// </summary>
			Center,
			/// <summary>
			/// Placement to right edge of wider text block
			/// </summary>
			Right,
			/// <summary>
			/// Positions don't work in this type of document, leave position as it is currently
			/// </summary>
			NoChange
		}

		/// <summary>
		/// Specifies the possible vertical placement positions.
		/// </summary>
		public enum VerticalPosition
		{
			/// <summary>
			/// Used when neither of the others is appropriate
			/// </summary>
			None,
			/// <summary>
			/// Placement aligned with top of text block.
			/// </summary>
			Top,
			/// <summary>
			/// Placement centered vertically.
			/// </summary>
			Center,
			/// <summary>
			/// Placement aligned to bottom of text block.
			/// </summary>
			Bottom,
			/// <summary>
			/// Directs that we do not change the vertical placement.
			/// </summary>
			NoChange
		}
		#endregion
		#region Properties
		/// <summary>
		/// Bounds as [top, left, bottom, right], as the helpers index them; they edit the returned
		/// array and pass it to IDO.SetGeometricBounds.
		/// </summary>
		public double[] IllustrationGB
		{
			get
			{
				return IDO.GeometricBounds(idImage);
			}
		}

		public InDesign.Document IllustrationIdDoc
		{
			get { return illustrationIdDoc; }
		}

		/// <summary>
		/// True exactly when the caption frame carries the "ImageHiddenCaption" object style that
		/// BaseHideCaption applies.
		/// </summary>
		public bool CaptionIsHidden
		{
			get
			{
				return textFrameCaption.AppliedObjectStyle.Name == "ImageHiddenCaption";
			}
		}

		/// <summary>
		/// Used to indicate the circumstance where we are dealing with a floating image, one that is not on a page.
		/// </summary>
		public bool IllustrationIsFloating
		{
			get { return page == null; }
		}

		#endregion
		#region Protected methods
		/// <summary>
		/// Adds the amounts to the current scale percentages, e.g. 80 + 10 gives 90. It then
		/// restores the top-left corner the image had before scaling while keeping the new width
		/// and height.
		/// </summary>
		protected void BaseResizeByRelativePercent(double amountX, double amountY)
		{
			saveTop = IllustrationGB[0];
			saveBlankSpace = imageRectangle.IDGeometricBounds()[2] - IllustrationGB[2];
			double[] illustrationGB = IllustrationGB;
			IDO.SetHorizontalScale(idImage, IDO.HorizontalScale(idImage) + amountX);
			IDO.SetVerticalScale(idImage, IDO.VerticalScale(idImage) + amountY);
			// Normalize to a top left anchor
			double[] gb = IllustrationGB;
			gb[3] = illustrationGB[1] + (gb[3] - gb[1]);
			gb[1] = illustrationGB[1];
			gb[2] = illustrationGB[0] + (gb[2] - gb[0]);
			gb[0] = illustrationGB[0];
			IDO.SetGeometricBounds(idImage, gb);
		}

		/// <summary>
		/// Sizes are percentages of the original millimetre size, not of the current one. For
		/// example, originalXMMs 60 with amountX 50 gives a 30 mm width whatever the image was
		/// before. The top-left corner stays fixed.
		/// </summary>
		protected void BaseResizeByAbsolutePercent(double amountX, double amountY, string originalSizeSettings)
		{
			saveTop = IllustrationGB[0];
			saveBlankSpace = imageRectangle.IDGeometricBounds()[2] - IllustrationGB[2];
			string setting = "";
			string x = "";
			string y = "";
			bool maintain = true;
			BaseGetSizeSettings(ref setting, ref x, ref y, ref maintain, ref originalSizeSettings);
			double[] illustrationGB = IllustrationGB;
			double newGBX = UnitUtilities.ConvertUnits(originalXMMs*amountX/100, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, illustrationIdDoc);
			double newGBY = UnitUtilities.ConvertUnits(originalYMMs*amountY/100, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, illustrationIdDoc);
			illustrationGB[3] = illustrationGB[1] + newGBX;
			illustrationGB[2] = illustrationGB[0] + newGBY;
			IDO.SetGeometricBounds(idImage, illustrationGB);
		}

		/// <summary>
		/// Both strings are read as millimetres and checked before any bounds change, so a value
		/// under 2 mm throws and leaves the image untouched. The top-left corner stays fixed.
		/// </summary>
		protected void BaseResizeByExplicit(string amountX, string amountY)
		{
			double x = UnitUtilities.ConvertStringValueToUnits(amountX, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			if (x < 2)
			{
				throw new InvalidPADataException("You have requested an image width less then 2 mm. This is too small.", Localizer.Str("You have requested an image width less then 2 mm. This is too small."));
			}
			double y = UnitUtilities.ConvertStringValueToUnits(amountY, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			if (y < 2)
			{
				throw new InvalidPADataException("You have requested an image height less then 2 mm. This is too small.", Localizer.Str("You have requested an image height less then 2 mm. This is too small."));
			}
			saveTop = IllustrationGB[0];
			saveBlankSpace = imageRectangle.IDGeometricBounds()[2] - IllustrationGB[2];
			double[] gb = IllustrationGB;
			gb[3] = gb[1] + UnitUtilities.ConvertUnits(x, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, illustrationIdDoc);
			gb[2] = gb[0] + UnitUtilities.ConvertUnits(y, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, illustrationIdDoc);
			IDO.SetGeometricBounds(idImage, gb);
		}

		/// <summary>
		/// Grows the height by lines times the leading of the document's "default" paragraph style,
		/// converted from points; a negative count shrinks it.
		/// </summary>
		protected void BaseResizeByLines(double lines, bool maintainAspectRatio)
		{
			double lineHeight = UnitUtilities.ConvertUnits(illustrationIdDoc.ParagraphStyles.IDItem("default").IDActualLeading(),
				MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, illustrationIdDoc);
			saveTop = IllustrationGB[0];
			saveBlankSpace = imageRectangle.IDGeometricBounds()[2] - IllustrationGB[2];
			double[] gb = IllustrationGB;
			double width = gb[3] - gb[1];
			double height = gb[2] - gb[0];
			gb[2] = gb[0] + height + (lines*lineHeight);
			if(maintainAspectRatio)
			{
				// Scales the width by the same ratio as the height: width 40 and height 20 growing
				// to height 30 gives width 40/(20/30) = 60.
				gb[3] = gb[1] + width/(height/(gb[2] - gb[0]));
			}
			IDO.SetGeometricBounds(idImage, gb);
		}

		/// <summary>
		/// Only a string that splits into exactly six fields fills the ref outputs, with
		/// maintainAspectRatio true for any casing of "true". Anything else leaves the outputs as
		/// passed and replaces originalSizeSettings with defaults: the original sizes, Percentage,
		/// 100, 100, True.
		/// </summary>
		protected void BaseGetSizeSettings(ref string setting, ref string x, ref string y, ref bool maintainAspectRatio, ref string originalSizeSettings)
		{
			var settings = originalSizeSettings.Split(new[] { '|' });
			if (settings.GetUpperBound(0) == 5)
			{
				setting = settings[2];
				x = settings[3];
				y = settings[4];
				maintainAspectRatio = settings[5].Equals("true", StringComparison.OrdinalIgnoreCase);
			}
			else
			{
				settings = new string[6];
				settings[0] = originalXMMs.ToString(CultureInfo.InvariantCulture);
				settings[1] = originalYMMs.ToString(CultureInfo.InvariantCulture);
				settings[2] = "Percentage";
				settings[3] = "100";
				settings[4] = "100";
				settings[5] = "True";
				originalSizeSettings = settings[0] + "|" + settings[1] + "|" + settings[2] + "|" + settings[3] + "|" + settings[4] + "|" + settings[5];
			}
		}

		protected string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
		{
			// Numbers use the invariant culture, so the string reads the same under any locale.
			// The bool gives True or False, which BaseGetSizeSettings reads case-insensitively.
			return originalXMMs.ToString(NumberFormatInfo.InvariantInfo) + "|" + originalYMMs.ToString(NumberFormatInfo.InvariantInfo) + "|" + setting + "|" + x + "|" + y + "|" + maintainAspectRatio.ToString();
		}

		/// <summary>
		/// Rotates the image by 90 degrees about its centre and puts it back at the rectangle's
		/// original top-left corner. The rectangle is resized around the turned image, keeping the
		/// blank space, and the caption moves below it. The settings are then saved with width and
		/// height exchanged.
		/// </summary>
		protected void BaseRotateIllustration(bool rotateCounterClockWise, string originalSizeSettings)
		{
			double[] saveIDRectGB = imageRectangle.IDGeometricBounds();
			saveTop = saveIDRectGB[0];
			saveBlankSpace = saveIDRectGB[2] - IllustrationGB[2];
			// Force the reference point to the center for the rotation
			illustrationIdDoc.LayoutWindows.IDFirst().TransformReferencePoint = idAnchorPoint.idCenterAnchor;
			double[] illustrationGB = IllustrationGB;
			double[] gb = IllustrationGB;
			double[] pageGB = IDUtilities.MyParentPage(idImage).IDBounds();
			// Centres the image within a span of the page's height and width measured from zero:
			// page height 200 and image height 50 give top 75 and bottom 125.
			gb[0] = (pageGB[2] - pageGB[0] + illustrationGB[0] - illustrationGB[2])/2; gb[2] = (pageGB[2] - pageGB[0] + (illustrationGB[2] - illustrationGB[0]))/2;
			gb[1] = (pageGB[3] - pageGB[1] + illustrationGB[1] - illustrationGB[3] )/ 2; gb[3] = (pageGB[3] - pageGB[1]  + illustrationGB[3] - illustrationGB[1])/ 2;
			IDO.SetGeometricBounds(idImage, gb);
			// Counterclockwise adds 90 degrees, clockwise subtracts 90.
			IDO.SetRotationAngle(idImage, IDO.RotationAngle(idImage) + (rotateCounterClockWise ? 90 : -90));
			// Normalize to a top left anchor
			double[] gb0 = IllustrationGB;
			gb0[3] = saveIDRectGB[1] + (gb0[3] - gb0[1]);
			gb0[1] = saveIDRectGB[1];
			gb0[2] = saveIDRectGB[0] + (gb0[2] - gb0[0]);
			gb0[0] = saveIDRectGB[0];
			IDO.SetGeometricBounds(idImage, gb0);
			// The rectangle takes the rotated image's width, and its bottom is the image bottom
			// plus the blank space measured before rotating.
			saveIDRectGB[2] = gb0[2] + saveBlankSpace;
			saveIDRectGB[3] = gb0[3];
			imageRectangle.GeometricBounds = saveIDRectGB;
			// Move caption
			double[] captionBounds = textFrameCaption.IDGeometricBounds();
			// The caption keeps its height and now starts at the rectangle's new bottom.
			captionBounds[2] = saveIDRectGB[2] + (captionBounds[2] - captionBounds[0]);
			captionBounds[0] = saveIDRectGB[2];
			textFrameCaption.GeometricBounds = captionBounds;
			string setting = "";
			string x = "";
			string y = "";
			bool maintain = true;
			BaseGetSizeSettings(ref setting, ref x, ref y, ref maintain, ref originalSizeSettings);
			// Rotation exchanges width and height, so the original sizes and the x and y settings
			// are swapped before the subclass's SaveSizeSettings is called.
			double origXTemp = originalXMMs;
			originalXMMs = originalYMMs;
			originalYMMs = origXTemp;
			SaveSizeSettings(setting, y, x, maintain);
		}

		/// <summary>
		/// Shrinks the rectangle to the image bounds, which removes the caption gap, and switches
		/// the caption to the hidden style at minimum height. Returns false, changing nothing, when
		/// the caption is already hidden.
		/// </summary>
		protected bool BaseHideCaption()
		{
			if (!CaptionIsHidden)
			{
				double[] gb = IllustrationGB;
				IDO.SetGeometricBounds(imageRectangle, gb);
				IDUtilities.SetupHiddenCaptionParagraphStyle(IllustrationIdDoc);
				IDUtilities.ApplyObjectStyleToObject(IllustrationIdDoc, textFrameCaption, "ImageHiddenCaption");
				IDUtilities.SetFrameHeightToMinimumAllowedSize(textFrameCaption);
				return true;
			}

			return false;
		}

		/// <summary>
		/// Reverses BaseHideCaption: the rectangle extends ImageToCaptionSpace below the image, and
		/// the caption gets the "ImageCaption" style and is fitted to its text. Returns false when
		/// the caption is already shown.
		/// </summary>
		protected bool BaseShowCaption()
		{
			if (CaptionIsHidden)
			{
				double[] gb = IllustrationGB;
				gb[2] = gb[2] + docPreferences.ImageToCaptionSpace;
				imageRectangle.GeometricBounds = gb;
				IDUtilities.ApplyObjectStyleToObject(IllustrationIdDoc, textFrameCaption, "ImageCaption");
				textFrameCaption.Fit(InDesign.idFitOptions.idFrameToContent);
				return true;
			}

			return false;
		}

		/// <summary>
		/// An empty setting, x or y falls back to Percentage, 100 and 100, the same defaults
		/// BaseGetSizeSettings uses. origX and origY pass through unchanged, unlike the instance
		/// overload, which formats the stored millimetre sizes.
		/// </summary>
		protected static string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio, string origX, string origY)
		{
			// Create the size settings string
			string maintain = "False";
			if (maintainAspectRatio)
			{
				maintain = "True";
			}
			if (setting == "")
			{
				setting = "Percentage";
			}
			if (x == "")
			{
				x = "100";
			}
			if (y == "")
			{
				y = "100";
			}
			return origX + "|" + origY + "|" + setting + "|" + x + "|" + y + "|" + maintain;
		}

		/// <summary>
		/// Writes the image's label, or the unknown graphic type, plus the page name or "Floating"
		/// to the trace log; it changes nothing.
		/// </summary>
		protected void ReportSelection(string classType)
		{
			// Find some info about this illustration for the log file
			string oldLinkID = "";
			if (IDUtilities.IsKnownImage(idImage))
			{
				oldLinkID = IDO.Label(idImage);
			}
			else
			{
				System.Diagnostics.Trace.TraceInformation("Unknown InDesign graphic type: {0}", DebugUtilities.GetTypeName(idImage));
			}
			var pageName = page == null ? "Floating" : page.Name;
			System.Diagnostics.Trace.TraceInformation("~~~ Selected Illustration {0}: {1}; Page {2}.", classType, oldLinkID, pageName);
		}
		#endregion
	}
}
