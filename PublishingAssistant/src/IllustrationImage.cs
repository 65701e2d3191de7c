using System;
using System.Globalization;
using PublishingAssistant.Extensions;
using PtxUtils;
using PublishingAssistant.Utilities;
using PublishingAssistant.Documents;
using InDesign;

namespace PublishingAssistant
{
	public class IllustrationImage : IllustrationAdjustmentsBase
	{
		public IllustrationImage(Rectangle imgRec)
		{
			imageRectangle = imgRec;
			// Only the first graphic is used, so any other graphics in the frame are ignored by
			// the resize and by FinishResize.
			idImage = imageRectangle.AllGraphics.IDFirst();                             // the first an only graphic
			page = imageRectangle.MyParentPage();
			illustrationIdDoc = imageRectangle.IDParentUntilClassEncountered<InDesign.Document>();
			// A missing document is only traced, and construction goes on; later unit conversions
			// use this document.
			if (illustrationIdDoc == null)
			{
				PADebug.LogObject(group);
				PADebug.LogObject(imageRectangle);
				ErrorUtils.FirstTimeTraceFail("IdDoc should not be null!");
			}

			string[] dims = imageRectangle.Label.Split('|');
			// An upper bound of 5 means exactly six '|' fields. Any other count, including an
			// empty label, falls back to the current bounds.
			if (dims.GetUpperBound(0) == 5)
			{
				// PA label has 'height | width | left | right | top | bottom' of original graphic (physical metrics of the actual size of the image.
				originalXMMs = dims[0].ParseDouble();
				originalYMMs = dims[1].ParseDouble();
			}
			else
			{
				// illustration inserted without PA so don't know original.  Start with current dimensions adjusted to account for border and whitespace.
				var bounds = IDO.GeometricBounds(idImage);
				double imgHeight = bounds[2];
				double imgWidth = bounds[3];
				// Width is right minus left and height is bottom minus top. Each edge is converted
				// to millimetres separately, with axis 1 for horizontal values and 2 for vertical
				// ones.
				originalXMMs = UnitUtilities.ConvertUnits(imgWidth, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, IllustrationIdDoc) -
						UnitUtilities.ConvertUnits(bounds[1], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, IllustrationIdDoc);
				originalYMMs = UnitUtilities.ConvertUnits(imgHeight, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IllustrationIdDoc) -
						UnitUtilities.ConvertUnits(bounds[0], MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IllustrationIdDoc);
			}

			PADocument newPADoc = null;
			PABook paBook = null;

			// build a new IdApp object from the first ID application in the ActiveCache
			IDUtilities.CreateIdAppObject();

			// parnote bug 19385. Need to do this extra work: open the book file, etc, because it might not be in the cache.
			ActiveCacheUtilities.GetOrCreateActiveDoc(ref newPADoc, ref paBook, loadLayout: true);

			document = newPADoc;
			docPreferences = newPADoc.DocPrefs;

			ReportSelection("Image");
		}

		#region Resize
		public override void ResizeByAbsolutePercent(double amountX, double amountY)
		{
			BaseResizeByAbsolutePercent(amountX, amountY, imageRectangle.Label);
			FinishResize();
		}

		public override void ResizeByExplicit(string amountX, string amountY)
		{
			BaseResizeByExplicit(amountX, amountY);
			FinishResize();
		}

		/// <summary>
		/// This should be limited to 1 and 2 column resizing.
		/// </summary>
		/// <param name="numberOfCols"></param>
		/// <param name="maintainAspectRatio"></param>
		public override void ResizeByColumns(int numberOfCols, bool maintainAspectRatio)
		{
			// No base resize runs here, so only the frame fitting and spacing in FinishResize take
			// effect.
			FinishResize();
		}

		/// <summary>
		/// This should be limited to 1 or 2 lines.
		/// </summary>
		/// <param name="lines"></param>
		/// <param name="maintainAspectRatio"></param>
		public override void ResizeByLines(double lines, bool maintainAspectRatio)
		{
			BaseResizeByLines(lines, maintainAspectRatio);
			FinishResize();
		}
		#endregion

		#region Layout
		// no effect
		public override void SetTextWrap(bool columnWide)
		{
		}

		// no effect
		public override bool GetTextWrap()
		{
			return false;
		}

		// THis is only for Side By Side images
		public override void FlipIllustration(idFlip flipOption)
		{
			// The default flip value is treated as no flip and leaves the frame unchanged.
			if (flipOption == default(idFlip))
				return;
			imageRectangle.FlipItem(flipOption);
		}

		/// <summary>
		/// Move the illustration horizontally and/or vertically.
		/// </summary>
		/// <param name="position">Horizontal ('Left', 'Center', 'Right') and vertical ('Top', 'Center', 'bottom') position</param>
		/// <param name="inColumn">True if the figure is to be moved within the current column</param>
		public override void MoveIllustration(Tuple<HorizontalPosition, VerticalPosition> position, bool inColumn)
		{
		}

		/// <summary>
		/// Rotate the illastarion 90 degrees clockwise (true) or counter-clockwise.
		/// </summary>
		/// <param name="rotateCCW">True if we're to rotate the illustration 90 degrees counter-clockwise</param>
		public override void RotateIllustration(bool rotateCCW)
		{
			BaseRotateIllustration(rotateCCW, imageRectangle.Label);
		}

		public override void ShowHideCaption(bool showCaption)
		{
			// Always throws, because placed pictures have no caption to show or hide.
			throw new InvalidPADataException("This illustration was not inserted by PA. You cannot show or hide the caption.",
					Localizer.Str("This illustration was not inserted by PA. You cannot show or hide the caption."));
		}

		public override void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
		{
			// The original size is written back in invariant culture, so the label parses the same
			// way under any locale.
			imageRectangle.Label = BaseSaveSizeSettings(setting, x, y, maintainAspectRatio,
					originalXMMs.ToString(CultureInfo.InvariantCulture), originalYMMs.ToString(CultureInfo.InvariantCulture));
		}

		// Image has no caption and no userText.  Fit the frame to the image and keep the saved space above and below it.
		private void FinishResize()
		{
			// Fitting the frame to the content first makes the bounds read next match the
			// graphic's own extent.
			imageRectangle.Fit(idFitOptions.idFrameToContent);
			var imgBounds = imageRectangle.IDGeometricBounds();
			var height = imgBounds[2] - imgBounds[0];
			// Shift the frame so its top sits at saveTop, keeping the fitted height and adding
			// saveBlankSpace below it; both values come from the base class.
			imgBounds[0] = saveTop;
			imgBounds[2] = imgBounds[0] + height + saveBlankSpace;
			imageRectangle.GeometricBounds = imgBounds;

			// move the actual image down so the top of it is at the top of the image rectangle (ie, take out the saveTop of space above the img).
			imgBounds = IDO.GeometricBounds(idImage);
			// Set the bottom first, because it needs the old top to get the image height; setting
			// the top first would make the height zero.
			imgBounds[2] = saveTop + (imgBounds[2] - imgBounds[0]);
			imgBounds[0] = saveTop;
			IDO.SetGeometricBounds(idImage, imgBounds);
		}
		#endregion
	}
}
