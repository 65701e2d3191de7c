/*
 * Positions an illustration group inside the study-bible note frame that contains it, not on the
 * page. The frame's bounds serve as both page and column bounds, and its bottom serves as the
 * column bottom, with zero margins. The group moves only when a position change is requested and
 * the new top-left point is not already close to the current one.
 */
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

// ReSharper disable once CheckNamespace
namespace PublishingAssistant.Illustrations
{
	public class ESBIllustrationGroup : IllustrationGroup
	{
		protected override IllustrationContext Context => IllustrationContext.ESBNote;

		public ESBIllustrationGroup(InDesign.Group group)
			: base(group)	{	}

		public override void MoveAndStyleIllustration(System.Tuple<IllustrationBase.HorizontalPosition, IllustrationBase.VerticalPosition> position, bool inColumn)
		{
			var esbNoteFrame = Group.FindContainingESBNoteFrame();
			// When neither axis changes, nothing is moved or restyled.
			if (position.Item1 == IllustrationBase.HorizontalPosition.NoChange &&
				position.Item2 == IllustrationBase.VerticalPosition.NoChange)
				return;

			var groupBounds = Group.GetBounds();

			var topLeftPoint = CalculateTopLeftPoint(groupBounds,
				esbNoteFrame.Bounds,
				position,
				inColumn,
				Preferences.StudyBible);

			var currentTopLeftPoint = groupBounds.TopLeft;

			// Skips tiny moves when the computed point is near enough to the current one.
			if (GeometryUtilities.TopLeftPointsArePrettyDarnClose(topLeftPoint, currentTopLeftPoint))
				return;

			Group.Move(topLeftPoint.ToArray());
		}

		protected Point CalculateTopLeftPoint(Bounds illustrationGroupBounds,
			Bounds esbNoteFrameBounds,
			System.Tuple<IllustrationBase.HorizontalPosition, IllustrationBase.VerticalPosition> position,
			bool inColumn, bool isStudyBible)
		{
			// The note frame's bottom edge stands in for the column bottom, so vertical placement
			// is bounded by the frame.
			var columnBottom = esbNoteFrameBounds.Bottom;

			var topLeftPoint = CalculateTopLeftPoint(position,
				esbNoteFrameBounds,
				esbNoteFrameBounds,
				columnBottom,
				illustrationGroupBounds, 
				0, 0, 
				isStudyBible);

			return topLeftPoint;
		}
	}
}
