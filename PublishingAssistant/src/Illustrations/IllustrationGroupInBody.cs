using InDesign;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;
using System;
using System.Linq;
using static PublishingAssistant.Extensions.IDAnchorPointExtensions;
using static PublishingAssistant.Extensions.IDRectangleExtensions;
using static PublishingAssistant.Extensions.IDPageExtensions;
using static PublishingAssistant.Extensions.IDObjectStyleExtensions;
using static PublishingAssistant.Extensions.IDGroupExtensions;

namespace PublishingAssistant.Illustrations
{
	/// <summary>
	/// An implementation of IllustrationGroup that assumes that the illustration is going to be placed on the body of the page.
	/// </summary>
	public class IllustrationGroupInBody : IllustrationGroup
	{
		public IllustrationGroupInBody(Group group) : base(group)
		{
		}

		/// <summary>
		/// Top and None use the default image group style, and Bottom uses the column-bottom style.
		/// Centre and other positions keep the existing style.
		/// </summary>
		private static string CalculateObjectStyleName(
			VerticalPosition verticalPosition,
			string existingImageGroupStyleName)
		{
			switch (verticalPosition)
			{
				case VerticalPosition.Top:
				case VerticalPosition.None:
					return "ImageGroup"; // default size....
				case VerticalPosition.Bottom:
					return "ImageGroupAtBottomOfColumn";
			}
			return existingImageGroupStyleName;
		}

		/// <summary>
		/// Target bounds are the group's column when inColumn is true, otherwise all body frames
		/// together. The bottom is clipped by any overlapping note frame.
		/// </summary>
		private Point CalculateTopLeftPoint(
			(HorizontalPosition, VerticalPosition) position,
			double columnGutter,
			int presetColumnCount,
			bool inColumn,
			bool isStudyBible)
		{
			Bounds groupBounds = Group.GetBounds();

			Bounds allTextframesTotalBounds;
			var bodyFrames = GetBodyFrames(Page, true).ToArray();

			// When there is no page, a bottom margin of 0 is used.
			var marginPreferenceBottom = (double?)Page?.MarginPreferences.Bottom;
			if (inColumn)
			{
				allTextframesTotalBounds = CalculateInColumnColumnBounds(
					bodyFrames,
					(double[])groupBounds,
					columnGutter,
					isStudyBible,
					presetColumnCount);
			}
			else
			{
				allTextframesTotalBounds = CalculatePageColumnBounds(bodyFrames);
			}

			double newBottom =
				FindColumnBottomInCaseOfNoteFrame(Page, allTextframesTotalBounds, marginPreferenceBottom ?? 0, isStudyBible);

			return CalculateTopLeftPoint(position, allTextframesTotalBounds, newBottom, groupBounds, isStudyBible);
		}

		public void Move((HorizontalPosition, VerticalPosition) position, bool inColumn)
		{
			// A no-change request still snaps the group to the nearest baseline.
			if (position.Item1 == HorizontalPosition.NoChange && position.Item2 == VerticalPosition.NoChange)
			{
				NudgeIllustrationToClosestBaseline(false);
				return;
			}

			if (IsAnchored)
				MoveAnchored(position, inColumn);
			else
				MoveNonAnchored(position, inColumn);
		}

		private void MoveNonAnchored(
			(HorizontalPosition, VerticalPosition) position,
			bool inColumn)
		{
			var snapPoint = CalculateTopLeftPoint(
				position,
				DocPrefs.ColumnGutter,
				DocPrefs.NumberOfColumns,
				inColumn,
				DocPrefs.StudyBible);
			// Moves the group onto the target page before moving it to the snap point, so the
			// coordinates refer to that page.
			Group.MoveToPage(Page, DocPrefs.RTL);
			Group.Move(snapPoint.ToArray(), Type.Missing);
			string objectStyleName = CalculateObjectStyleName(position.Item2, Group.AppliedObjectStyle.Name);
			SetAppliedObjectStyle(objectStyleName);

			// A group placed at the column bottom is nudged with that flag, so its baseline snap
			// differs from one placed higher.
			bool verticalAtColumnBottom = position.Item2 == VerticalPosition.Bottom;
			NudgeIllustrationToClosestBaseline(verticalAtColumnBottom);
		}

		private void MoveAnchored(
			(HorizontalPosition, VerticalPosition) position,
			bool inColumn)
		{
			// The anchored position must be set first; alignment and offsets only take effect on
			// an anchored object.
			Group.AnchoredObjectSettings.AnchoredPosition = idAnchorPosition.idAnchored;
			MoveXTo(position.Item1, inColumn);
			MoveYTo(position.Item2, inColumn);
		}

		protected override void MoveXTo(HorizontalPosition position, bool inColumn)
		{
			// Body groups align to the column edge or the page margins, unlike study-note groups,
			// which use the text frame.
			var anchorRef = inColumn ? idAnchoredRelativeTo.idColumnEdge : idAnchoredRelativeTo.idPageMargins;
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
					AnchorXOffset = 0;
					break;
				default:
					return;
			}
		}

		protected override void MoveYTo(VerticalPosition position, bool inColumn)
		{
			var anchorRef = inColumn ? idVerticallyRelativeTo.idColumnEdge : idVerticallyRelativeTo.idPageMargins;
			switch (position)
			{
				case VerticalPosition.Top:
					AnchorPoint = AnchorPoint.SetToTop();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idTopAlign;
					SetYAnchorOffset(0, anchorRef);
					break;
				case VerticalPosition.Center:
					AnchorPoint = AnchorPoint.SetToCentreY();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idCenterAlign;
					SetYAnchorOffset(0, anchorRef);
					break;
				case VerticalPosition.Bottom:
					AnchorPoint = AnchorPoint.SetToBottom();
					Group.AnchoredObjectSettings.VerticalAlignment = idVerticalAlignment.idBottomAlign;
					SetYAnchorOffset(0, anchorRef);
					break;
				// Vertical None and NoChange leave the vertical anchor untouched.
				case VerticalPosition.None:
				case VerticalPosition.NoChange:
					return;
				default:
					return;
			}
		}

		// for ISSN pages:
		// find note frame
		// if note frame TI is above column, adjust text frame Bottom to match
		protected static double FindColumnBottomInCaseOfNoteFrame(
			Page page,
			Bounds columnBounds,
			double marginPreferenceBottom,
			bool isStudyBible)
		{
			// Study Bible pages skip the note-frame lookup result, so their column bottom always
			// comes from the page margin.
			double[] noteFrameBounds = null;
			var noteFrame = IDUtilities.GetFrameByLabel("note", page, true);
			if (!isStudyBible)
			{
				// Every non-Study-Bible page must have a frame labelled "note"; a page without one
				// stops with a localized error.
				if (noteFrame == null)
				{
					// If a template is missing a note frame (we have one to test in the repo)
					// we need the localization to work correctly so we can use that error to diagnose and get
					// the template fixed.
					string debugMessage = $"Page {page.Name} is missing a note frame. You should adjust this page to add one.";
					string localizedMessage = string.Format(NetLoc.Localizer.Str("Page {0} is missing a note frame. You should adjust this page to add one."), page.Name);
					throw new InvalidPADataException(debugMessage, localizedMessage);
				}
				noteFrameBounds = noteFrame.IDGeometricBounds();
			}

			double columnBottom;

			// if page has a note frame and it is overlapping the columns, use it for bottom of column TI
			if (noteFrameBounds != null && GeometryUtilities.GbIntersection(noteFrameBounds, columnBounds.ToArray()) != null)
			{
				// The note frame's top edge becomes the column bottom when it overlaps the
				// columns.
				columnBottom = noteFrameBounds[0];
			}
			else
			{
				// Otherwise the column bottom is the page bottom minus the bottom margin: a page
				// bottom of 800 with a margin of 50 gives 750.
				columnBottom = page.GetBounds().Bottom - marginPreferenceBottom;
			}
			return columnBottom;
		}

		/// <summary>
		/// Caption text frame must start at the top margin
		/// and must be the same dimensions as the image rectangle.
		/// Aligning the left, right, and bottom edges with the rectangle
		/// ensures that any text wrap also wraps the caption
		/// </summary>
		protected override void FitCaptionTextStartingBelowMargin()
		{
			var groupBounds = Group.GetBounds();

			// snap an illustration's caption to the top of the column by first snapping it to the page's content area
			// and then moving it down to the column.
			double topMargin = DocPrefs.TopMargin;
			var relocatedGroupBounds = groupBounds.TranslateWithTopAt(topMargin);
			Group.Move(relocatedGroupBounds.TopLeft.ToArray(), Type.Missing);
			Caption.FitToContent(Page, DocPrefs);

			var rectBounds = Rectangle.GetBounds();
			var captionBounds = Caption.Bounds
				.TranslateWithTopAt(rectBounds.Bottom)
				.WithLeft(rectBounds.Left)
				.WithRight(rectBounds.Right);
			captionBounds.SetOn(Caption.CaptionFrame);
			// After fitting, the group is moved back to the bottom, which is the only place this
			// sequence puts it.
			Move((HorizontalPosition.NoChange, VerticalPosition.Bottom), inColumn: false);
		}

		/// <summary>
		/// Scale the graphics to original size and then relocate to original position.
		/// In the process, we will reapply the ImageGroup object style to the group.
		/// </summary>
		public override void Reset(OperationOptions options)
		{
			ProcessAdjustment(() =>
			{
				// The object style width gives an explicit size; without one, the group is scaled
				// back to 100 percent using its label.
				double? width = Group.AppliedObjectStyle?.GetWidth();
				if (width != null)
				{
					ResizeByExplicit((double)width);
				}
				else
				{
					base.ResizeByAbsolutePercent(100, 100, Group.Label);
				}

				Move((HorizontalPosition.Left, VerticalPosition.Top), false);
				return;
			},
			options);
		}
	}
}
