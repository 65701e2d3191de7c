using System.Linq;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

// ReSharper disable once CheckNamespace
namespace PublishingAssistant.Illustrations
{
	public class PageIllustrationGroup : IllustrationGroup
	{

		protected override IllustrationContext Context => IllustrationContext.Page;

		public PageIllustrationGroup(InDesign.Group group)
			: base (group)	{	}

		private Point CalculateTopLeftPoint(System.Tuple<IllustrationBase.HorizontalPosition, IllustrationBase.VerticalPosition> position,
			double columnGutter, int presetColumnCount, bool inColumn, bool isStudyBible)
		{
			var pageBounds = Page.GetBounds();
			var groupBounds = Group.GetBounds();
			Bounds columnBounds;

			var bodyFrames = GetBodyFrames(Page, true).ToArray();
			var marginPreferenceBottom = (double)Page.MarginPreferences.Bottom;
			var marginPreferenceTop = (double)Page.MarginPreferences.Top;

			// Someday: make this more generic, so that we can determine floating from other means.
			if (inColumn)
				columnBounds = CalculateInColumnColumnBounds(bodyFrames, (double[])groupBounds, columnGutter,
					isStudyBible, presetColumnCount);
			else
				columnBounds = CalculatePageColumnBounds(bodyFrames);

			var columnBottom = FindColumnBottomInCaseOfNoteFrame(Page, columnBounds, marginPreferenceBottom, isStudyBible);

			var topLeftPoint = CalculateTopLeftPoint(position,
				pageBounds,
				columnBounds,
				columnBottom,
				groupBounds,
				marginPreferenceBottom,
				marginPreferenceTop,
				isStudyBible);

			return topLeftPoint;
		}

		public override void MoveAndStyleIllustration(
			System.Tuple<IllustrationBase.HorizontalPosition, IllustrationBase.VerticalPosition> position,
			bool inColumn)
		{
			// Even with no position change the group is still nudged to the baseline, but it is
			// not moved or restyled.
			if (position.Item1 == IllustrationBase.HorizontalPosition.NoChange &&
				position.Item2 == IllustrationBase.VerticalPosition.NoChange)
			{
				// Make sure illustration is snugged down to the baseline.
				// These are the illustrations at both of these positions that do not change.
				NudgeIllustrationToClosestBaseline(false);
				return;
			}

			var columnGutter = Preferences.ColumnGutter;
			var presetColumnCount = Preferences.NumberOfColumns;

			var topLeftPoint = CalculateTopLeftPoint(position,
				columnGutter, presetColumnCount, inColumn, Preferences.StudyBible);
			// The move comes before styling and nudging. The style name depends on the vertical
			// position and the current style.
			Group.Move(topLeftPoint.ToArray());

			var styleName = CalculateObjectStyleName(position.Item2, Group.AppliedObjectStyle.Name);
			IllustrationUtilities.SetGroupStyle(Group, styleName, Document);

			// If this is a floating illustration we don't know where its going to end up for sure, so don't nudge it.
			var nudgeBottom = position.Item2 == IllustrationBase.VerticalPosition.Bottom;
			NudgeIllustrationToClosestBaseline(nudgeBottom);
		}

		protected static double FindColumnBottomInCaseOfNoteFrame(InDesign.Page page,
			Bounds columnBounds, double marginPreferenceBottom,
			bool isStudyBible)
		{
			double[] noteBounds = null;
			var noteFrame = IDUtilities.GetFrameByLabel("note", page, true);
			// Only non-study Bibles require a note frame, and a missing one throws. For study
			// Bibles noteBounds stays null and the margin rule applies.
			if (!isStudyBible)
				if (noteFrame == null)
				{
					var enMessage = string.Format(
						@"Page {0} is missing a note frame. You should adjust this page to add one.", page.Name);
					var localizedMessage = string.Format(NetLoc.Localizer.Str(
						"Page {0} is missing a note frame. You should adjust this page to add one."), page.Name);
					var invalidPaDataException = new InvalidPADataException(enMessage, localizedMessage);
					throw invalidPaDataException;
				}
				else
				{
					// Note frames are generally indifferent to all layout considerations, so you can add a frame that
					// overlaps your text boxes.
					noteBounds = noteFrame.IDGeometricBounds();
				}

			double columnBottom;
			// Geometric bounds are [top, left, bottom, right]. An overlapping note frame ends the
			// column at its top. Otherwise, for example, page bottom 792 minus margin 36 gives
			// 756.
			if (noteBounds != null && noteBounds.GbIntersection(columnBounds.ToArray()) != null)
				columnBottom = noteBounds[0];
			else
				columnBottom = page.GetBounds().Bottom - marginPreferenceBottom;
			return columnBottom;
		}
	}
}
