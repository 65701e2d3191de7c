/*
 * Manages an illustration group anchored in an extended footnote (EF) notes frame: resizing it by
 * lines, columns or percent, resetting its size, style and position from its anchor, and showing
 * or hiding its caption. Each resize runs as a lambda passed to ProcessAdjustment, which does the
 * base adjustment and then replaces the library asset in the parent document. The parent
 * EFNotesFrame is built on first request and cached. When the illustration info can't be found,
 * the group is briefly shrunk so the info can be looked up, then restored.
 */
using System;
using InDesign;
using NetLoc;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using static PublishingAssistant.Illustrations.IllustrationBase;

namespace PublishingAssistant.Illustrations
{

	public class IllustrationGroupInEF : IllustrationGroupInStudyNote
	{
		/// <summary>
		/// Looked up afresh on every access by searching from the group for its containing EF note
		/// frame.
		/// </summary>
		public override IDTextFrame ParentIDTextFrame => Group.FindContainingEFNoteFrame(SBPageDefs);

		public IllustrationGroupInEF(IllustrationGroup illustrationGroup)  : base(illustrationGroup) { }
		public IllustrationGroupInEF(Group group)  : base(group) { }
		public IllustrationGroupInEF(Group group, IllustrationInfo info)  : base(group, info) { }
		public IllustrationGroupInEF(IllustrationGroup group, IllustrationInfo info) : base(group, info) { }

		/// <summary>
		/// Grows or shrinks the height by whole lines of the parent leading, converted from points
		/// to ruler units; for example, a 12 pt leading in point ruler units with lineDifference 2
		/// adds 24, and a negative difference shrinks. Throws when no leading is known, which
		/// happens when the group has no anchor.
		/// </summary>
		protected Size CalculateNewSizeWithLineDifference(double lineDifference, Size startSize, bool maintainAspectRatio)
		{
			if (ParentLineLeading == null)
			{
				throw AnchorNotFoundException();
			}
			else
			{
				double lineHeight = ((double)ParentLineLeading).ConvertUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Document);

				double newHeight = startSize.Height + (lineDifference * lineHeight);
				if (maintainAspectRatio)
					return startSize.WithHeightAndProportionalWidth(newHeight);
				else
					return startSize.WithHeight(newHeight);
			}
		}

		/// <summary>
		/// Width spans numberOfCols columns plus the gutters between them; for example, colWidth
		/// 10, gutter 1 and 3 columns give 10*3 + 1*2 = 32. The proportional option scales from the
		/// current image size.
		/// </summary>
		protected Size CalculateNewImageSizeFromColumnWidths(double numberOfCols, bool maintainAspectRatio, OperationOptions options)
		{
			EFNotesFrame parentNoteFrame = GetParentEFNotesFrame(options);
			if (parentNoteFrame == null)
				throw ParentTextFrameNotFoundException(FullLinkID);

			double colWidth = IllustrationInfo.CalculateColWidth(parentNoteFrame.IDTextFrame, SBPageDefs: SBPageDefs);
			double gutter = parentNoteFrame.ColumnGutter;
			var newWidth = (colWidth * numberOfCols) + (gutter * (numberOfCols - 1));
			if (maintainAspectRatio)
				return ImageBounds.Size.WithWidthAndProportionalHeight(newWidth);
			else
				return ImageBounds.Size.WithWidth(newWidth);
		}

		/// <summary>
		/// True when the applied object style sets a width, or when the info marks the illustration
		/// as column sized; a null info counts as not column sized.
		/// </summary>
		public bool GetInColumn(OperationOptions options)
		{
			bool hasAppliedObjectStyle = AppliedObjectStyle.HasWidth();
			bool inColumn = hasAppliedObjectStyle || GetInfo(options)?.Size == IllustrationSize.Col;
			return inColumn;
		}
		
		/// <summary>
		/// Cache for GetParentEFNotesFrame; once set it is returned on later calls, even if the
		/// page or parent frame has changed.
		/// </summary>
		private EFNotesFrame parentEFNotesFrame;
		public EFNotesFrame GetParentEFNotesFrame(OperationOptions options)
		{
			// GetSBPage runs on every call, but its result is used only to build the frame before
			// the cache is filled.
			SBPage sbPage = GetSBPage(options);

			if (parentEFNotesFrame == null)
			{
				if (sbPage == null)
					return null;

				if (ParentIDTextFrame == null)
					return null;
				
				return parentEFNotesFrame = new EFNotesFrame(ParentIDTextFrame, sbPage);
			}

			return parentEFNotesFrame;
		}


		public override NoteFrameWithIllustration GetParentNoteFrame(OperationOptions options)
		{
			return GetParentEFNotesFrame(options);
		}

		/* Update the position of the illustration position and inline-ness in all objects */
		public void Move((HorizontalPosition Horizontal, VerticalPosition Vertical) position, OperationOptions options)
		{
			// Forces inColumn to true so EF illustrations are always positioned within the column.
			base.Move(position, true, options);
		}

		/// <summary>
		/// The caller's inColumn value is ignored; true is always passed to the base.
		/// </summary>
		public override void Move((HorizontalPosition, VerticalPosition) position, bool inColumn, OperationOptions options)
		{
			base.Move(position, true, options);
		}


		protected override void ProcessAdjustment(Action adjust, OperationOptions options)
		{
			// The base adjustment runs first so the asset replacement below sees the adjusted
			// group; with no parent frame the replacement is skipped.
			base.ProcessAdjustment(adjust, options);

			EFNotesFrame parentFrame = GetParentEFNotesFrame(options);
			if (parentFrame != null)
				this.ReplaceExistingLibraryAsset(parentFrame.ParentSBDocument);
		}
		
		
		/// <summary>
		/// Returns the existing info when there is one. Otherwise it shrinks the image to a third
		/// of the column width (a 60 wide column gives width 20, height scaled in proportion),
		/// looks up the info, restores the old size, and stores the result in the info field.
		/// </summary>
		protected IllustrationInfo TryToFindInfoByMakingIllustrationSmaller(OperationOptions options)
		{
			IllustrationInfo info = GetInfo(options);
			EFNotesFrame frame = GetParentEFNotesFrame(options);

			if (info != null)
				return info;
			else if (frame == null)
				return null;
			
			// if illustration is flown out of its text frame it may be too large for the text frame to hold the °Extended note° conditional text
			// and thus we can't find the info
			Size oldSize = ImageBounds.Size;
			Size tinySize = ImageBounds.Size.WithWidthAndProportionalHeight(frame.ColumnWidth / 3);
			this.Resize(tinySize, options);
			this.info = FindInfo(options);
			this.Resize(oldSize, options);
			
			return this.info;
		}
		
		/// <summary>
		/// Reset always re-derives both size and location from the anchor.
		/// </summary>
		public override void Reset(OperationOptions options)
		{
			ResetSizeAndLocationFromAnchor(options);
		}

		public void ResetSize(OperationOptions options)
		{
			// Only resizes; unlike ResetSizeAndLocationFromAnchor, it doesn't go through
			// ProcessAdjustment, reapply the style or move the group.
			this.Resize(CalculateOriginalSizeInRulerUnits(options), options);
		}

		protected override void ResetSizeAndLocationFromAnchor(OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				// Fallback can temporarily resize the group; a null result from both lookups
				// throws below.
				IllustrationInfo info = GetInfo(options) ?? TryToFindInfoByMakingIllustrationSmaller(options);

				if (info == null)
				{
					throw ConditionalTextNotFoundException(FullLinkID);
				}
				
				// Order matters: the size is reset first, then the category object style is
				// applied, then the group is moved back to its anchor.
				Resize(CalculateOriginalSizeInRulerUnits(options), options);

				GetParentEFNotesFrame(options)?.ApplyCategorySpecificImageGroupObjectStyle(this, info);

				// they should always be anchored if we know about them via Conditional text
				ResetLocationFromAnchor();
			}, options);
		}

		public override void ResizeByAbsolutePercent(double amountX, double amountY, OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				// Percentages apply to the original size, not the current one, so repeated calls
				// don't compound; the top edge stays where it was.
				ImageBounds = ImageBounds
							  .WithSize(CalculateOriginalSizeInRulerUnits(options))
							  .WithWidthPercent(amountX)
							  .WithHeightPercent(amountY)
							  .TranslateWithTopAt(ImageBounds.Top);

				// The group rectangle extends below the image by the image-to-caption space so the
				// caption sits beneath it.
				RectangleBounds = ImageBounds.WithBottomLowerBy(DocPrefs.ImageToCaptionSpace);
			}, options);
		}

		public override void ResizeByLines(double lineDifference, bool maintainAspectRatio, OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				// Line changes are also measured from the original size, not the current one.
				Size originalSize = CalculateOriginalSizeInRulerUnits(options);
				Size newSize = CalculateNewSizeWithLineDifference(lineDifference, originalSize, maintainAspectRatio);

				ImageBounds = ImageBounds.WithSize(newSize);
				// We can't call ResizeTo because we want the caption to stay fixed.

				RectangleBounds = ImageBounds.WithBottomLowerBy(DocPrefs.ImageToCaptionSpace);
			}, options);
		}

		public override void ResizeByColumns(int numberOfCols, bool maintainAspectRatio, OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				// Returning early leaves only this lambda; ProcessAdjustment still does its base
				// work and the asset replacement.
				Size newSize = CalculateNewImageSizeFromColumnWidths(numberOfCols, maintainAspectRatio, options);
				
				// Sigh.. sometimes precision can be the enemy. Column sizes are always rounded so small adjustments are not needed
				if (newSize.IsVeryCloseTo(ImageBounds.Size))
					return;
				
				// in EF, moving left is much more safer, unless fully centered
				MoveXTo(HorizontalPosition.Left, inColumn: true);
				
				// Resizing comes after the move to the left edge so the new width grows from the
				// left.
				Resize(newSize, options);
			}, options);
		}


		public override IllustrationCaption HideCaption()
		{
			IllustrationCaption caption = null;
			// The base call runs inside DoActionResettingTextWrapMode; the caption is captured
			// through the closure, and the group argument isn't used.
			DoActionResettingTextWrapMode(grp =>
			{
				caption = base.HideCaption();
			});
			return caption;
		}

		public override IllustrationCaption ShowCaption()
		{
			IllustrationCaption caption = null;
			DoActionResettingTextWrapMode((grp) =>
			{
				caption = base.ShowCaption();
			});
			return caption;
		}


		/// <summary>
		/// Unanchored groups are left where they are; anchored ones get no explicit horizontal or
		/// vertical position so the anchor decides where they go.
		/// </summary>
		public void ResetLocationFromAnchor()
		{
			if (IsAnchored)
			{
				MoveXTo(HorizontalPosition.None, inColumn: true);
				MoveYTo(VerticalPosition.None, inColumn: true);
			}
		}


		/// <summary>
		/// Each exception builder pairs an English message with a localized one, looked up by the
		/// same English text with {0} in place of the link ID.
		/// </summary>
		private InvalidPADataException ParentPageNotFoundException(string fullLinkID)
		{
			string error = $"No parent page for illustration {fullLinkID} could be found. Please make sure it is on a page, or anchored to a text frame on a page.";
			string locError = String.Format(Localizer.Str("No parent page for illustration {0} could be found. Please make sure it is on a page, or anchored to a text frame on a page."), fullLinkID);
			return new InvalidPADataException(error, locError);
		}

		private InvalidPADataException ParentTextFrameNotFoundException(string fullLinkID)
		{
			string error = $"No parent text frame for illustration {fullLinkID} could be found. Have you anchored it to an extended footnote frame?";
			string locError = String.Format(Localizer.Str("No parent text frame for illustration {0} could be found. Have you anchored it to an extended footnote frame?"), fullLinkID);
			return new InvalidPADataException(error, locError);
		}


		/// <summary>
		/// Raised by ResetSizeAndLocationFromAnchor when neither lookup finds the info.
		/// </summary>
		private InvalidPADataException ConditionalTextNotFoundException(string fullLinkID)
		{
			string error = $"The conditional text for this illustration has been removed for {fullLinkID}. Publishing Assistant needs the " +
				$"information in the conditional text to know what size to set the illustration to. The conditional text may have been removed if the note in which " +
				$"this illustration is referenced has been removed. In this case it is probably best to delete the illustration, and wait for the illustration to come " +
				$"back in if there is room for the note in the frame at a later point.";
			string locError = String.Format(Localizer.Str("The conditional text for this illustration has been removed for {0}. Publishing Assistant needs the " +
				"information in the conditional text to know what size to set the illustration to. The conditional text may have been removed if the note in which " +
				"this illustration is referenced has been removed. In this case it is probably best to delete the illustration, and wait for the illustration to come "	+
				"back in if there is room for the note in the frame at a later point."), fullLinkID);
			return new InvalidPADataException(error, locError);
		}

		private InvalidPADataException ParentTextFrameAndConditionalTextNotFoundException(string fullLinkID)
		{
			string error = $"Neither the conditional text for the illustration {fullLinkID} nor the parent text frame could be found. Try anchoring the text frame into an EF notes frame.";
			string locError = String.Format(Localizer.Str("Neither the conditional text for the illustration {0} nor the parent text frame could be found. Try anchoring the text frame into an EF notes frame."), fullLinkID);
			return new InvalidPADataException(error, locError);
		}
	}
}
