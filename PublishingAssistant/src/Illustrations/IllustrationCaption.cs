/*
 * Wraps the InDesign text frame that holds an illustration's caption and reads the caption's state
 * from the name of its applied object style. CreateAndPlaceCaptionFile builds the caption text and
 * cleans it up. It writes the text to a tagged-text file in the job directory and places that file
 * into the frame. StyleAndFormatCaption then applies one of three caption object styles and sizes
 * the frame to match. FitToContent sizes the frame in the same two ways, depending on whether it
 * holds text.
 */
using InDesign;
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations
{
	public class IllustrationCaption
	{
		/// <summary>
		/// Reference to the object representing the document's caption
		/// </summary>
		public IDTextFrame CaptionFrame { get; }

		public ObjectStyle AppliedObjectStyle => CaptionFrame.AppliedObjectStyle;
		public Bounds Bounds { get => CaptionFrame.Bounds; set => CaptionFrame.Bounds = value; }
		public bool IsEmpty => CaptionFrame.IsEmptyOrWhitespace;
		public bool IsHidden => CaptionFrame.AppliedObjectStyle.Name == "ImageHiddenCaption";
		public bool IsVisible => !IsHidden;
		/// <summary>
		/// Only "ImageHiddenCaption" and "ImageEmptyCaption" map to their own states; every other
		/// style name, including one that is not a caption style, reads as Shown.
		/// </summary>
		public CaptionState State
		{
			get
			{
				switch (AppliedObjectStyle.Name)
				{
					case "ImageHiddenCaption": return CaptionState.Hidden;
					case "ImageEmptyCaption": return CaptionState.Empty;
					default: return CaptionState.Shown;
				}
			}
		}
		public IllustrationCaption(IDTextFrame captionFrame)
		{
			CaptionFrame = captionFrame;
		}

		public void ClearObjectStyleOverrides()
		{
			CaptionFrame.GetAsTextFrame().ClearObjectStyleOverrides();
		}
		public void FitToContent(Page page, PADocPreferences preferences)
		{
			// A frame with text has its bottom fitted to the text; an empty frame is shrunk to the
			// minimum allowed height, as the hidden and empty styles do.
			if (!IsEmpty)
				IDUtilities.FitFrameBottomToContent(CaptionFrame, page, preferences);
			else
				IDUtilities.SetFrameHeightToMinimumAllowedSize(CaptionFrame);
		}

		private static void StyleAndFormatCaption(
			string objectStyleName,
			IDTextFrame textFrame,
			Page page,
			Document document,
			PADocPreferences docPreferences)
		{
			// Accepts only the three caption style names; any other name throws
			// InvalidPADataException with a localized message. In each branch the style is applied
			// before the frame is sized, so the height is measured under the new style.
			switch (objectStyleName)
			{
				case "ImageHiddenCaption":
					CaptionUtilities.SetupHiddenCaptionObjectStyle(document);
					IDUtilities.ApplyObjectStyleToObject(
						document,
						textFrame,
						"ImageHiddenCaption");
					IDUtilities.SetFrameHeightToMinimumAllowedSize(textFrame);
					break;
				case "ImageCaption":
					IDUtilities.ApplyObjectStyleToObject(
						document,
						textFrame,
						"ImageCaption");
					IDUtilities.FitFrameBottomToContent(textFrame, page, docPreferences);
					break;
				case "ImageEmptyCaption":
					// Overwrites any existing story text with the single character U+2007 before
					// the empty style is applied and the frame is shrunk.
					textFrame.ParentStory.Contents = "\u2007";
					CaptionUtilities.SetupEmptyCaptionObjectStyle(document);
					IDUtilities.ApplyObjectStyleToObject(
						document,
						textFrame,
						"ImageEmptyCaption");
					IDUtilities.SetFrameHeightToMinimumAllowedSize(textFrame);
					break;
				default:
					string debugMessage = $"Invalid style name for caption: {objectStyleName}";
					string localizedMessage = string.Format(NetLoc.Localizer.Str("Invalid style name for caption: {0}"), objectStyleName);
					throw new InvalidPADataException(debugMessage, localizedMessage);
			}
		}

		/// <summary>
		/// Creates a temporary txt file that contains the correct caption text to be placed.
		/// Places the file into the relevant post-import text file.
		/// </summary>
		/// <param name="illustrationInfo"></param>
		/// <param name="page"></param>
		public bool CreateAndPlaceCaptionFile(
			IllustrationInfo illustrationInfo,
			Page page,
			Document document,
			Job job,
			PADocPreferences preferences
		)
		{
			// The file name is fixed, so each call overwrites the temporary file left by the
			// previous one.
			string captionPath = Path.Combine(job.JobDirectory, "temp_caption.txt");
			string captionText = illustrationInfo.CalculateCaptionText(preferences);

			// caption text should now be prefixed with a caption paragraph style,
			// instead of in a story run.
			if (captionText.Length > 0)
			{
				// The steps run in this order: escapes are removed, then "//" becomes a line
				// break, then the FinalChanges table and then the CaptionChanges table are
				// applied. The second table therefore sees the output of the first; for example,
				// "A//B" reaches the tables as "A\nB".
				captionText = Utilities.TaggedTextUtilities.RemoveEscapeChars(captionText, true);
				captionText = captionText.Replace("//", "\n");
				captionText = ChangesTables.MapText(captionText, "FinalChanges", job, "Caption");
				captionText = ChangesTables.MapText(captionText, "CaptionChanges", job, "Caption");
				// The text is written as UTF-16 behind a tagged-text header, and the caption
				// paragraph style tag comes before it, so the placed text starts in that style.
				File.WriteAllText(
					captionPath,
					$"<UNICODE-WIN>\r\n<ParaStyle:caption>{captionText}",
					Encoding.Unicode);

				try
				{
					IDUtilities.MyTextFramePlace(CaptionFrame, captionPath);
				}
				catch (COMException e)
				{
					// A COM error with this code is ignored and the caption is still styled; any
					// other COM error is rethrown.
					if (e.ErrorCode != 0x00000002)
						throw;
				}

				// HideCaptions selects the hidden style, which shrinks the frame; otherwise the
				// normal style is applied and the frame is fitted to its text.
				if (preferences.HideCaptions)
					StyleAndFormatCaption(
						"ImageHiddenCaption",
						CaptionFrame,
						page,
						document,
						preferences);
				else
					StyleAndFormatCaption(
						"ImageCaption",
						CaptionFrame,
						page,
						document,
						preferences);
				return true;
			}
			else
			{
				StyleAndFormatCaption(
						"ImageEmptyCaption",
						CaptionFrame,
						page,
						document,
						preferences);
				return true;
			}
		}
	}
}
