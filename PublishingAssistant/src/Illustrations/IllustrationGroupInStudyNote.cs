/*
 * Base for illustration groups anchored inside study-note text frames. It resolves the page, the
 * study-Bible document and the illustration's info from the parent note frame, and caches the page
 * and the info. The original size comes from that info, with the height scaled to keep the
 * original aspect ratio. Positions are applied through anchored-object settings, measured from the
 * column edge or the text frame. A reset resizes the group, applies the note frame's category
 * style and then re-anchors it.
 */
using System.Runtime.InteropServices;
using InDesign;
using PublishingAssistant.Geometry;

using static PublishingAssistant.Extensions.IDAnchorPointExtensions;
using static PublishingAssistant.Extensions.IDGroupExtensions;
using static PublishingAssistant.Extensions.IDObjectStyleExtensions;
using static PublishingAssistant.Extensions.IDPageExtensions;
using static PublishingAssistant.Extensions.IDRectangleExtensions;

namespace PublishingAssistant.Illustrations
{
	public abstract class IllustrationGroupInStudyNote : IllustrationGroup
	{
		/// <summary>
		/// Set by a constructor or by the first GetInfo call that finds info; a null value makes
		/// GetInfo search again.
		/// </summary>
		protected IllustrationInfo info;

		public abstract DocumentNotes.NoteFrameWithIllustration GetParentNoteFrame(OperationOptions options);

		/// <summary>
		/// Falls back to the parent text frame's page and caches it. If there is no parent frame,
		/// the value stays null and is looked up again on the next access.
		/// </summary>
		protected override Page Page { get => page ?? (page = ParentIDTextFrame?.ParentPage); set => page = value; }
		/// <summary>
		/// Casts the document, so an InvalidCastException is thrown when the document is not an
		/// SBDocument.
		/// </summary>
		protected StudyBible.SBDocument SBDocument => (StudyBible.SBDocument)PADocument;
		protected StudyBible.SBPageDefinition SBPageDefs => SBDocument.SBPageDefinition;
		public IllustrationGroupInStudyNote(IllustrationGroup illustrationGroup) : base(illustrationGroup)
		{
		}

		public IllustrationGroupInStudyNote(IllustrationGroup illustrationGroup, IllustrationInfo info) : base(illustrationGroup)
		{
			this.info = info;
		}

		public IllustrationGroupInStudyNote(Group group) : base(group)
		{
		}

		public IllustrationGroupInStudyNote(Group group, IllustrationInfo info) : base(group)
		{
			this.info = info;
		}

		protected virtual StudyBible.SBPage GetSBPage(OperationOptions options)
		{
			if (Page != null)
				return new StudyBible.SBPage(Page, SBDocument, true, options);
			return null;
		}

		protected IllustrationInfo FindInfo(OperationOptions options)
		{
			// Matches the note frame's fig field by FullLinkID; gives null when there is no note
			// frame or no match.
			return GetParentNoteFrame(options)?.FindFigField(FullLinkID);
		}
		
		protected double CalculateOriginalHeightInRulerUnits(OperationOptions options)
		{
			// Scales the original height by the same factor as the width. For example, an original
			// size of 200×100 with a computed width of 150 gives 150 / 200 × 100 = 75.
			return CalculateOriginalWidthInRulerUnits(options) / OriginalWidthInRulerUnits * OriginalHeightInRulerUnits;
		}

		protected double CalculateOriginalWidthInRulerUnits(OperationOptions options)
		{
			// Falls back to the original width when no info is found, which leaves the original
			// height unchanged as well.
			return GetInfo(options)?.CalculateWidth(Page, ParentIDTextFrame, AppliedObjectStyle.Name, SBPageDefs) ?? OriginalWidthInRulerUnits;
		}

		protected PublishingAssistant.Geometry.Size CalculateOriginalSizeInRulerUnits(OperationOptions options)
		{
			return new PublishingAssistant.Geometry.Size(CalculateOriginalWidthInRulerUnits(options), CalculateOriginalHeightInRulerUnits(options));
		}

		public IllustrationInfo GetInfo(OperationOptions options)
		{
			// Only a non-null result is cached, so a failed lookup is retried on the next call.
			if (info == null)
				return info = FindInfo(options);
			else
				return info;
		}

		/// <summary>
		/// Move the group to the specified position.
		/// </summary>
		/// <param name="position"></param>
		/// <param name="inColumn"></param>
		public virtual void Move(
			(HorizontalPosition, VerticalPosition) position,
			bool inColumn,
			OperationOptions options)
		{
			// When both axes are NoChange, nothing happens, including any page move.
			if (position.Item1 == HorizontalPosition.NoChange && position.Item2 == VerticalPosition.NoChange)
				return;

			// The group is moved to the resolved page before the anchor check, so that move
			// happens even when the check then throws.
			if (Page != null && Group.ParentPage.Id != Page.Id)
				Group.MoveToPage(Page, DocPrefs.RTL);

			if (!IsAnchored)
				throw AnchorNotFoundException();

			if (position.Item1 != HorizontalPosition.NoChange)
				MoveXTo(position.Item1, inColumn);

			if (position.Item2 != VerticalPosition.NoChange)
				MoveYTo(position.Item2, inColumn);
		}

		/// <summary>
		/// Scale the graphics to original size and then relocate to original position.
		/// In the process, we will reapply the ImageGroup object style to the group.
		/// </summary>
		protected virtual void ResetSizeAndLocationFromAnchor(OperationOptions options)
		{
			// The resize runs first, and then a missing note frame or info throws. After that the
			// category style is applied and the location is reset. Resize wraps its own
			// ProcessAdjustment, so a subclass's after-adjustment work runs for both the inner and
			// the outer call.
			ProcessAdjustment(() =>
			{
				Resize(CalculateOriginalSizeInRulerUnits(options), options);
				var info = GetInfo(options);
				var noteFrame = GetParentNoteFrame(options);
				if (noteFrame == null)
					throw AnchorNotFoundException();
				if (info == null)
					throw noteFrame.FigFieldNotFoundException(FullLinkID);

				noteFrame.ApplyCategorySpecificImageGroupObjectStyle(this, info);

				ResetLocationFromAnchor(options);
			},
			options);
		}

		protected void Resize(PublishingAssistant.Geometry.Size size, OperationOptions options)
		{
			Resize(size.Width, size.Height, options);
		}

		protected void Resize(double width, double height, OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				ImageBounds = ImageBounds.WithWidth(width).WithHeight(height);
				// The rectangle keeps the image's bounds but extends below it by the
				// image-to-caption space.
				RectangleBounds = ImageBounds.WithBottomLowerBy(DocPrefs.ImageToCaptionSpace);
				MoveTo(Bounds.TopLeft, false);
				return;
			},
			options);
		}

		protected override void FitCaptionTextStartingBelowMargin()
		{
			// These bounds are captured before the temporary move so the group can be returned to
			// them at the end.
			var groupBounds = Group.GetBounds();

			var topMargin = DocPrefs.TopMargin;
			var relocatedGroupBounds = groupBounds.TranslateWithTopAt(topMargin);
			MoveTo(relocatedGroupBounds.TopLeft, false);
			Caption.FitToContent(Page, DocPrefs);

			var rectBounds = Rectangle.GetBounds();
			var captionBounds = Caption.Bounds
				.TranslateWithTopAt(rectBounds.Bottom)
				.WithLeft(rectBounds.Left)
				.WithRight(rectBounds.Right);
			// The caption is placed just below the rectangle with the same left and right edges,
			// and its height comes from the fit at the top margin.
			captionBounds.SetOn(Caption.CaptionFrame);
			MoveTo(groupBounds.TopLeft, false);
		}

		protected override void MoveXTo(HorizontalPosition position, bool inColumn)
		{
			// Offsets are measured from the column edge for column illustrations and from the text
			// frame otherwise.
			var anchorRef = inColumn ? idAnchoredRelativeTo.idColumnEdge : idAnchoredRelativeTo.idTextFrame;
			switch (position)
			{
				case HorizontalPosition.Left:
					AnchorPoint = AnchorPoint.SetToLeft();
					Group.AnchoredObjectSettings.HorizontalAlignment = idHorizontalAlignment.idLeftAlign;
					SetXAnchorOffset(0, anchorRef);
					break;
				case HorizontalPosition.Center:
					AnchorPoint = AnchorPoint.SetToCentreX();
					Group.AnchoredObjectSettings.HorizontalAlignment = idHorizontalAlignment.idCenterAlign;
					SetXAnchorOffset(0, anchorRef);
					break;
				case HorizontalPosition.Right:
					AnchorPoint = AnchorPoint.SetToRight();
					Group.AnchoredObjectSettings.HorizontalAlignment = idHorizontalAlignment.idRightAlign;
					SetXAnchorOffset(0, anchorRef);
					break;
				case HorizontalPosition.None:
					// Resets the horizontal offset to zero against the reference without changing
					// the anchor point or the alignment.
					SetXAnchorOffset(0, anchorRef);
					break;
				default:
					return;
			}
		}

		protected override void MoveYTo(VerticalPosition position, bool inColumn)
		{
			var anchorRef = inColumn ? idVerticallyRelativeTo.idColumnEdge : idVerticallyRelativeTo.idTextFrame;
			switch (position)
			{
				case VerticalPosition.Top:
					AnchorYRef = anchorRef;
					AnchorPoint = AnchorPoint.SetToTop();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idTopAlign;
					break;
				case VerticalPosition.Center:
					AnchorYRef = anchorRef;
					AnchorPoint = AnchorPoint.SetToCentreY();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idCenterAlign;
					break;
				case VerticalPosition.Bottom:
					AnchorYRef = anchorRef;
					AnchorPoint = AnchorPoint.SetToBottom();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idBottomAlign;
					break;
				case VerticalPosition.None:
					// Placing on the line needs the parent line's leading; without it the anchor
					// counts as missing. The group then sits on the line baseline, offset by that
					// leading.
					if (!ParentLineLeading.HasValue)
						throw AnchorNotFoundException();
					AnchorYRef = idVerticallyRelativeTo.idLineBaseline;
					AnchorYOffset = ParentLineLeading;
					break;
				default:
					return;
			}
		}

		/// <summary>
		/// If the illustration is currently anchored, readjust the anchored position of the group to the anchor.
		/// </summary>
		public virtual void ResetLocationFromAnchor(OperationOptions options)
		{
			var noteFrame = GetParentNoteFrame(options);
			if (noteFrame == null)
				throw AnchorNotFoundException();
			if (GetInfo(options) == null)
				throw noteFrame.FigFieldNotFoundException(FullLinkID);
			
			// The column reference is used only when the illustration's size is Col.
			var inColumn = info == null ? AnchoredToColumn : info.Size == IllustrationSize.Col;

			// None clears the horizontal offset and puts the group back on the anchor line's
			// baseline.
			MoveXTo(HorizontalPosition.None, inColumn);
			MoveYTo(VerticalPosition.None, inColumn);
		}
	}
}
