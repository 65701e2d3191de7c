/*
 * Handles an illustration group anchored inside an ESB note frame, which is found from the group
 * itself. The note frame is rebuilt on each request from the study-Bible page and the parent text
 * frame. It is used to anchor the group at the frame start, to insert it on reset and to look up
 * its info. Every adjustment is followed by fitting the parent frame's bottom to its content.
 */
using InDesign;
using PublishingAssistant.Geometry;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Utilities;
using System;
using static PublishingAssistant.Extensions.IDObjectStyleExtensions;
using static PublishingAssistant.Extensions.IDRectangleExtensions;
using static PublishingAssistant.Extensions.IDPageExtensions;
using static PublishingAssistant.Extensions.IDGroupExtensions;

namespace PublishingAssistant.Illustrations
{
	public class IllustrationGroupInESB : IllustrationGroupInStudyNote
	{
		/// <summary>
		/// This is looked up again on every access; it is not cached.
		/// </summary>
		public override IDTextFrame ParentIDTextFrame => Group.FindContainingESBNoteFrame();
		public IllustrationGroupInESB(Group group) : base(group)
		{
		}

		public ESBNoteFrame GetParentESBNoteFrame(OperationOptions options)
		{
			// Returns null when either the page or the parent frame can't be resolved.
			var sbPage = GetSBPage(options);
			if (sbPage == null)
				return null;
			if (ParentIDTextFrame == null)
				return null;
			return new ESBNoteFrame(ParentIDTextFrame, sbPage);
		}

		public override NoteFrameWithIllustration GetParentNoteFrame(OperationOptions options)
		{
			return GetParentESBNoteFrame(options);
		}

		public void FitParentFrameToContent()
		{
			IDUtilities.FitFrameBottomToContent(ParentIDTextFrame, Page, DocPrefs);
		}

		/// <summary>
		/// Move the group to the specified position.
		/// </summary>
		/// <param name="position"></param>
		/// <param name="inColumn"></param>
		public override void Move(
			(HorizontalPosition, VerticalPosition) position,
			bool inColumn,
			OperationOptions options)
		{
			// Only a real vertical move re-anchors the group at the frame start; NoChange and None
			// keep the current anchor.
			if (position.Item2 != VerticalPosition.NoChange && position.Item2 != VerticalPosition.None)
				GetParentESBNoteFrame(options).AnchorGroupToFrameStart(this, options);

			base.Move(position, inColumn, options);
		}

		protected override void ProcessAdjustment(Action adjust, OperationOptions options)
		{
			base.ProcessAdjustment(adjust, options);
			// The parent frame is fitted after the base adjustment, so its height follows the
			// group's new size.
			FitParentFrameToContent();
		}

		public override void Reset(OperationOptions options)
		{
			var info = GetInfo(options);
			// The group is re-inserted through the note frame first, and only then sized and
			// positioned from its anchor.
			GetParentESBNoteFrame(options).InsertGroup(this, info, options);
			ResetSizeAndLocationFromAnchor(options);
		}
	}
}
