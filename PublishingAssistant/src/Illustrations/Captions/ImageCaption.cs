/*
 * Manages the text frame that holds an illustration's caption and keeps it under the
 * illustration's rectangle inside a group. The caption's state lives in the object style applied
 * to the frame, so Hide, Show and the styling helper switch styles and then resize and move the
 * frame and rectangle to match. CreateAndPlaceCaptionFile builds and places the text and then
 * picks a style. Show finishes through PositionUnderIllustrationAndFitText, which relies on
 * FitToText.
 */
using System;
using InDesign;
using System.IO;
using System.Text;
using NetLoc;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;
using System.Runtime.InteropServices;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Illustrations.Captions
{
	public class ImageCaption : ICaption
	{
        public IDTextFrame CaptionFrame { get; }
        public ObjectStyle AppliedObjectStyle => CaptionFrame.AppliedObjectStyle;
		public Bounds Bounds { get { return CaptionFrame.Bounds; } set { CaptionFrame.Bounds = value; } }
        public bool IsEmpty => CaptionFrame.IsEmpty;
        public bool IsHidden => CaptionFrame.AppliedObjectStyle.Name == "ImageHiddenCaption";

        /// <summary>
        /// Read from the applied object style name, so any style other than the hidden or empty
        /// one, a custom style included, reads as Shown. IsHidden checks only the hidden name, so
        /// an empty caption is not hidden.
        /// </summary>
        public CaptionState State
		{
			get
			{
				switch (AppliedObjectStyle.Name)
				{
					case "ImageHiddenCaption":
						return CaptionState.Hidden;

					case "ImageEmptyCaption":
						return CaptionState.Empty;

					default:
						return CaptionState.Shown;
				}
			}
		}

		public ImageCaption(IDTextFrame captionFrame)
		{
		    CaptionFrame = captionFrame;
		}

		public void PositionUnderIllustrationAndFitText(object image, Rectangle rectangle, Group group, Page page,
			PADocPreferences preferences)
		{
            var oldBounds = CaptionFrame.Bounds;

			var imageBounds = rectangle.GetBounds();

			// The frame keeps its old height but takes the rectangle's width and starts at its
			// bottom. For a rectangle bottom of 200 and a frame 30 tall, the frame spans 200 to
			// 230 before fitting.
			var newTextFrameBounds = Bounds.FromCoords(
			     imageBounds.Bottom,
			     imageBounds.Left,
			     imageBounds.Bottom + oldBounds.Height,
			     imageBounds.Right);

			CaptionFrame.Bounds = newTextFrameBounds;

			FitToText(rectangle, page, preferences);
			// Moves the group so its top-left sits at the rectangle's top-left as read before the
			// caption was resized.
			group.Move(imageBounds.TopLeft.ToArray(), Type.Missing);
			group.Move(imageBounds.TopLeft.ToArray(), Type.Missing);
		}

		public void FitToText(Rectangle rectangle, Page page, PADocPreferences docPrefs)
		{
			var contentString = CaptionFrame.IDContents();
		    // A blank caption gets the minimum height. Otherwise the frame grows to its text,
		    // through a helper on CS6 and through the frame fit elsewhere.
		    if (string.IsNullOrWhiteSpace(contentString))
			{
                CaptionFrame.SetFrameHeightToMinimumAllowedSize();
			}
			else if (PAGlobal.IDVersion.IDRelease == IDReleases.CS6)
			{
				// CS6

                CaptionFrame.FitFrameBottomToContent(page, docPrefs);
			}
			else
			{
				// object style has Auto-size on
                CaptionFrame.Fit(idFitOptions.idFrameToContent);
			}
			{
				// Get BACK Left and Right
				var rBounds = rectangle.GetBounds();
		        // Fitting to content can change the frame's width, so its left and right edges are
		        // reset to the rectangle's.
		        CaptionFrame.Bounds = CaptionFrame.Bounds.WithXs(rBounds.Left, rBounds.Right);
			}
		}

		public bool Hide(object image, Rectangle rectangle, Group group, Document document)
		{
			var oldRectBounds = rectangle.GetBounds();
			var imageBounds = IDO.GetBounds(image);
            // The rectangle is snapped to the image's bounds and fitted, which drops any extra
            // area it had below the image.
            imageBounds.SetOn(rectangle);

			rectangle.Fit(idFitOptions.idFrameToContent);

            CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
            document.ApplyObjectStyleToObject(CaptionFrame, "ImageHiddenCaption");
            CaptionFrame.SetFrameHeightToMinimumAllowedSize();

			var finalcr = rectangle.GetBounds();
			// Resizing can shift the rectangle, so it is moved back to its original top. The
			// shrunken caption is then placed with its top at the rectangle's new bottom.
			var newBounds = finalcr.TranslateWithTopAt(oldRectBounds.Top);
            newBounds.SetOn(rectangle);

			var finalr = rectangle.GetBounds();
			newBounds = Bounds.TranslateWithTopAt(finalr.Bottom);
            newBounds.SetOn(CaptionFrame);

			return true;
		}

		public bool Show(object image, Rectangle rectangle, Group group, Page page, PADocPreferences preferences)
		{
            var document = page.IDParent().Parent;

			var groupBounds = group.GetBounds();
			var oldRectBounds = rectangle.GetBounds();
			var imageBounds = IDO.GetBounds(image);

			// The rectangle's bottom is pushed down by the preferred image-to-caption space. For
			// example, a bottom of 100 with a space of 6 becomes 106, and the caption's top is set
			// to 106.
			var newRectBounds = oldRectBounds.MoveLowerEdgeDown(preferences.ImageToCaptionSpace);
            var newFrameBounds = CaptionFrame.Bounds.TranslateWithTopAt(newRectBounds.Bottom);

            imageBounds.SetOn(image);
            newRectBounds.SetOn(rectangle);
            newFrameBounds.SetOn(CaptionFrame);

            document.ApplyObjectStyleToObject(CaptionFrame, "ImageCaption");
            document.ApplyObjectStyleToObject(rectangle, "ImageRectangle");

            CaptionFrame.Fit(idFitOptions.idFrameToContent);

			PositionUnderIllustrationAndFitText(image, rectangle, group, page, preferences);

			// Puts the group back at its top-left from before Show, so the illustration does not
			// drift on the page.
			group.Move(groupBounds.TopLeft.ToArray(), Type.Missing);
			return true;
		}

		/// <summary>
		/// Applies the style for one of the three caption states and sizes the frame to match. Any
		/// other style name throws a localized InvalidPADataException.
		/// </summary>
		private static void StyleAndFormatCaption(string objectStyleName, IDTextFrame textFrame,
			Page page, Document document, PADocPreferences docPreferences)
		{
			switch (objectStyleName)
			{
				case "ImageHiddenCaption":
                    CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
                    document.ApplyObjectStyleToObject(textFrame, "ImageHiddenCaption");
                    textFrame.SetFrameHeightToMinimumAllowedSize();
					break;

				case "ImageCaption":
                    document.ApplyObjectStyleToObject(textFrame, "ImageCaption");
					textFrame.FitFrameBottomToContent(page, docPreferences);
					break;

				case "ImageEmptyCaption":
					// An empty caption gets a single placeholder character, so its story is not
					// empty.
					textFrame.ParentStory.Contents = "\u2007";
                    CaptionUtilities.SetupEmptyCaptionObjectStyle(document);
                    document.ApplyObjectStyleToObject(textFrame, "ImageEmptyCaption");
                    textFrame.SetFrameHeightToMinimumAllowedSize();
					break;

				default:
					var message = $"Invalid style name for caption: {objectStyleName}";
					var messageLoc = string.Format(Localizer.Str("Invalid style name for caption: {0}"), objectStyleName);
					throw new InvalidPADataException(message, messageLoc);
			}
		}

		/// <summary>
		///     Writes the caption text to a temporary tagged text file, places it in the caption frame
		///     and then styles the frame as a shown, hidden or empty caption.
		/// </summary>
		public bool CreateAndPlaceCaptionFile(Illustration illustration, Page page, Document document,
			Job job, PADocPreferences preferences)
		{
			// The temporary file sits beside the active document and is overwritten on each call.
			var fileName = PAGlobal.IDApp.ActiveDocument.FilePath + "\\temp_caption.txt";
            var captionString = illustration.CalculateCaptionText(preferences);

			if (captionString.Length > 0)
			{
                captionString = captionString.RemoveEscapeChars(true);
                // A double slash in the caption text becomes a line break. The FinalChanges table
                // is then applied before the CaptionChanges table.
                captionString = captionString.Replace("//", "\n");
				captionString = ChangesTables.MapText(captionString, "FinalChanges", job, "Caption");
				captionString = ChangesTables.MapText(captionString, "CaptionChanges", job, "Caption");

				// hard-code the caption paragraph style, don't expect it to be in the text file
				File.WriteAllText(fileName, "<UNICODE-WIN>\r\n<ParaStyle:caption>" + captionString, Encoding.Unicode);
				try
				{
					CaptionFrame.MyTextFramePlace(fileName);
				}
				catch (COMException e)
				{
					// A COM error with code 2 from placing the file is ignored and styling goes
					// on. Any other COM error propagates.
					if (e.ErrorCode != 2)
					{
						throw;
					}
				}

				if (preferences.HideCaptions)
				{
					StyleAndFormatCaption("ImageHiddenCaption", CaptionFrame, page, document, preferences);
				}
				else
				{
					StyleAndFormatCaption("ImageCaption", CaptionFrame, page, document, preferences);
				}
			}
			else
			{
				// Empty caption text skips the file and gets the empty style, whatever the hide
				// preference says.
				StyleAndFormatCaption("ImageEmptyCaption", CaptionFrame, page, document, preferences);
			}

			return true;
		}
	}
}
