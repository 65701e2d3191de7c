/*
 * Builds the sidebar note frame (note type "sbar"), which holds one note and the illustrations its
 * figure fields call for. Create deletes any frame on the page that already carries the "sbar"
 * label, adds a new text frame, styles it, places the note text and then sizes the frame. Placing
 * the notes also places the illustrations, because the PlaceNotes override runs the base placement
 * first. PlaceIllustration then builds a group with a category-specific object style, and
 * InsertGroup anchors that group according to where the figure field sits in the text.
 */
using InDesign;
using PublishingAssistant.DocumentNotes.Interfaces;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.DocumentNotes
{
	public class ESBNoteFrame : NoteFrameWithIllustration, INoteWithIllustration
	{

		/// <summary>
		/// This value is the label that Create looks up and deletes. It is also the note type
		/// passed to the base class.
		/// </summary>
		public static string NoteType => "sbar";

		public ESBNoteFrame(IDTextFrame idTextFrame, SBPage parentPage) : base(idTextFrame, parentPage, NoteType)
		{ }

		public override IllustrationGroup ApplyCategorySpecificImageGroupObjectStyle(IllustrationGroup group, IllustrationInfo info)
		{
			ObjectStyle appliedGroupObjectStyle = GetOrCreateCategorySpecificImageGroupObjectStyle(info, "ImageGroup", ObjectStyleUtilities.ConfigureSBarImageGroupStyle);

			group.SetAppliedObjectStyle(appliedGroupObjectStyle.Name);
			return group;
		}

		public override string CalculateCategorySpecificImageGroupStyleName(IllustrationInfo info)
		{
			// With an empty suffix the name is "sbar_ImageGroup". With a suffix such as "abc" the
			// name is "sbar_ImageGroup_abc".
			return string.IsNullOrEmpty(CalculateFirstCategoryStyleNameSuffix()) ? 
				"sbar_ImageGroup" : 
				string.Join("_",new string[] {
					"sbar_ImageGroup",
					CalculateFirstCategoryStyleNameSuffix()
				});
		}

		public override string CalculateImageAnchorParagraphStyleName()
		{
			return "sbar_image_anchor";
		}

		public static ESBNoteFrame Create(NoteInfo esbNote,
			SBFrameProperties esbDefinition, SBPage parentPage,
			Dictionary<string, string> externalNotes,
			BreakingChanges breakingChanges,
			OperationOptions options)
		{
			// The null-conditional makes this a no-op when no frame on the page has the label.
			IDUtilities.GetFrameByLabel(NoteType, parentPage.IDPage, false)?.Delete();
			var idTextFrame = parentPage.IDPage.TextFrames.IDAdd();
			IDUtilities.SetStoryDirection(idTextFrame, parentPage.PADocument.Preferences);

			var esbNoteFrame = new ESBNoteFrame(idTextFrame, parentPage);
			esbNoteFrame.InitializeFrame();
			esbNoteFrame.AssignObjectStyle(esbNoteFrame.SbfName, parentPage.SBPageDefinition.FrameDefs);

			List<NoteInfo> notesToPlace = new List<NoteInfo>();
			notesToPlace.Add(esbNote);
			IDUtilities.MySetTextWrapType(idTextFrame, "idBoundingBoxTextWrap");

			var newOptions = options.SetAllowMissingFrames(true);
			esbNoteFrame.CreateNotesFileAndPlaceNotes(notesToPlace, externalNotes, true, true, newOptions);

			// The frame is resized in every case except one: a manual sidebar note in an
			// auto-sizing frame.
			if (!IDUtilities.IsAutoSizing(idTextFrame) || !esbNote.IsManualSideBarNote)
			{
				esbNoteFrame.AdjustSize(true);
			}

			// The frame is named after the note's id only once placement and sizing are done.
			idTextFrame.Name = esbNote.NoteID;
			return esbNoteFrame;
		}

		public override IllustrationGroupInStudyNote InsertGroup(IllustrationGroup group, IllustrationInfo info, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options)
		{
			var paragraphWithFig = info?.ContainingParagraph;
			// The anchor paragraph is fetched or created before the null check. It may therefore
			// exist even when the exception below is thrown.
			var frameAnchorParagraph = GetOrCreateFrameInitialAnchorParagraph();

			// A null info also ends here, because of the null-conditional above.
			if (paragraphWithFig == null)
				throw FigFieldNotFoundException(group.FullLinkID);

			IllustrationGroupInStudyNote placedGroup;
			// The cases are tried in order. A field on the frame's first line anchors to the
			// frame's initial anchor paragraph. A field on its own paragraph's first line anchors
			// before that paragraph. Any other field anchors at the end of its paragraph.
			if (FigFieldInTextFrameFirstLine(info))
			{
				placedGroup = AnchorGroupToParagraphStart(group, frameAnchorParagraph, options);
			} else if (FigFieldInFirstLineOfItsParagraph(info))
			{
				placedGroup = AnchorGroupBeforeParagraph(group, paragraphWithFig, options);
			}
			else
			{
				placedGroup = AnchorGroupToParagraphEnd(group, paragraphWithFig, options);
			}

			// A Size that casts to 0 anchors horizontally to the column edge. Any other size
			// anchors to the text frame.
			placedGroup.AnchorXRef = (int)info.Size == 0 ?
				idAnchoredRelativeTo.idColumnEdge :
				idAnchoredRelativeTo.idTextFrame;

			return placedGroup;
		}

		public IllustrationGroupInStudyNote InsertGroup(IllustrationGroup group, IllustrationInfo info, OperationOptions options)
		{
			return InsertGroup(group, info, IDExtensionsForSBAssets.AdjustCycleStatusType.None, options);
		}

		public Tuple<Page, bool> PlaceIllustrations(OperationOptions options)
		{
			// The figure fields are searched again on each call, so the result reflects the
			// frame's current text.
			return SBPage.PlaceSpecificIllustrations(FindFigFields().IllustrationsDictionary, PlaceIllustration, options);
		}

		public bool PlaceIllustration(IllustrationInfo info, OperationOptions options)
		{
			var appliedGroupObjectStyle = GetOrCreateCategorySpecificImageGroupObjectStyle(info,
				"sbar_ImageGroup",
				ObjectStyleUtilities.ConfigureSBarImageGroupStyle);

			var group = SBPage.CreateAndPlaceIllustrationGroup(info, appliedGroupObjectStyle.Name, options);
			// No group was created, so the method reports false and inserts nothing.
			if (group == null)
			{
				return false;
			}
			var seeAlsoGroupInNote = new IllustrationGroupInESB(group.Group);

			InsertGroup(seeAlsoGroupInNote, info, IDExtensionsForSBAssets.AdjustCycleStatusType.InsertWithoutAsking, options);
			return true;
		}

		protected override void PlaceNotes(bool isManualSideBarNote, bool catFound, OperationOptions options)
		{
			// The base placement must run first so that the figure fields exist in the frame
			// before PlaceIllustrations searches for them.
			base.PlaceNotes(isManualSideBarNote, catFound, options);
			
			PlaceIllustrations(options);
		}

	}

}
