/*
 * Anchors illustrations inline at the start of a study-bible note's text frame.
 * InsertIllustrations passes the note's fig fields to the shared page-insertion routine, with
 * PlaceIllustrationInNote as the per-illustration callback. That callback picks or creates an
 * object style named from the note's hidden category tag and has the parent page build the group.
 * It then restyles the current first paragraph, inserts an empty anchor paragraph ahead of it and
 * anchors the group there. Document, frame, paragraph and style properties are re-read on every
 * access, so later steps see text inserted by earlier ones.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.DocumentNotes
{
	public class ESBNote
	{
		InDesign.Document Document => ParentSBPage.ParentSBDocument.IDDoc;
		public IDTextFrame IDTextFrame { get; }
		/// <summary>
		/// The cast throws if the backing frame is not an InDesign text frame.
		/// </summary>
		private InDesign.TextFrame TextFrame => (InDesign.TextFrame)IDTextFrame.GetBackingTextFrame();
		PADocPreferences DocPrefs => ParentSBPage.DocPrefs;
		private SBPage ParentSBPage { get; }
		/// <summary>
		/// Evaluated on each access, so after InsertParagraph this is the start of the newly
		/// inserted paragraph.
		/// </summary>
		private InDesign.InsertionPoint FirstInsertionPoint => TextFrame.InsertionPoints.IDFirst();
		private InDesign.Paragraph FirstParagraph => TextFrame.Paragraphs.IDFirst();
		private InDesign.ParagraphStyle FirstParagraphAppliedParagraphStyle => FirstInsertionPoint.IDAppliedParagraphStyle();
		private Job Job { get; }
		private BreakingChanges BreakingChanges { get; }
		/// <summary>
		/// Get FigFields for this document.
		/// </summary>
		public Dictionary<string, IllustrationInfo> FigFields => IllustrationUtilities.GatherFigFieldsInObject(IDTextFrame, Job, BreakingChanges, DocPrefs);

		/// <summary>
		/// Does this document have any illustrations in it?
		/// </summary>
		public bool HasIllustrations => FigFields.Keys.Count > 0;

		public ESBNote(IDTextFrame textFrame, Job job, SBPage parentSBPage, BreakingChanges breakingChanges)
		{
			IDTextFrame = textFrame;
			ParentSBPage = parentSBPage;
			Job = job;
			BreakingChanges = breakingChanges;
		}

		private ParagraphStyle GetOrCreateAnchorParagraphStyle()
		{
			// The style is created once per document, and later calls find it by name.
			var anchorParagraphStyle = Document.ParagraphStyles.IDItemOrNull("sbar_image_anchor");
			if (anchorParagraphStyle == null)
			{
				anchorParagraphStyle = Document.ParagraphStyles.Add();
				// Don't let the anchor paragraph display.
				anchorParagraphStyle.Leading = 0.1;
				anchorParagraphStyle.PointSize = 0.1;
				// Don't let the anchor paragraph take up room.
				anchorParagraphStyle.RuleAbove = false;
				anchorParagraphStyle.RuleBelow = false;
				anchorParagraphStyle.SpaceAfter = 0;
				anchorParagraphStyle.SpaceBefore = 0;
				// Don't let the paragraph break away from anything it's anchored to.
				anchorParagraphStyle.KeepWithNext = 1; // Keep lines together with next paragraph
				anchorParagraphStyle.HorizontalScale = 1;
				anchorParagraphStyle.VerticalScale = 1;
				// With no fill the paragraph's text is not visible even if it has any.
				anchorParagraphStyle.FillColor = "None";
				// The name is set last, and it must match the lookup name above or a new style
				// would be added on every call.
				anchorParagraphStyle.Name = "sbar_image_anchor";
			}

			return anchorParagraphStyle;
		}

		private ParagraphStyle GetOrCreateSpecialFirstParagraphStyle()
		{
			// The base is whatever style the first paragraph has now, e.g. "body" yields
			// "body_first". On a second illustration in the same note the first paragraph is the
			// earlier anchor paragraph, giving "sbar_image_anchor_first".
			var baseName = FirstParagraphAppliedParagraphStyle.Name;
			var specialName = $"{baseName}_first";

			var specialFirstParagraphStyle = Document.ParagraphStyles.IDItemOrNull(specialName);
			if (specialFirstParagraphStyle == null)
			{
				specialFirstParagraphStyle = Document.ParagraphStyles.Add();
				specialFirstParagraphStyle.Name = $"{baseName}_first";
				// Inherits everything from the base style except the zeroed space before.
				specialFirstParagraphStyle.BasedOn = FirstParagraphAppliedParagraphStyle;
				specialFirstParagraphStyle.SpaceBefore = 0;
			}

			return specialFirstParagraphStyle;
		}

		private Paragraph InsertParagraph()
		{
			// A return typed at the very start splits off an empty paragraph ahead of the existing
			// text, so the first paragraph is now the empty one.
			FirstInsertionPoint.Contents = "\r";
			return TextFrame.Paragraphs.IDFirst();
		}

		private Group InsertIllustrationGroupIntoNoteFrame(Group group)
		{
			var anchorParagraphStyle = GetOrCreateAnchorParagraphStyle();

			// This must run before InsertParagraph so the "_first" style lands on the existing
			// text paragraph, not on the new anchor paragraph.
			var firstedParagraphStyle = GetOrCreateSpecialFirstParagraphStyle();
			FirstParagraph.AppliedParagraphStyle = firstedParagraphStyle;

			var anchoringParagraph = InsertParagraph();
			anchoringParagraph.AppliedParagraphStyle = anchorParagraphStyle;

			// This is the start of the empty anchor paragraph inserted just above.
			var anchoringInsertionPoint = FirstInsertionPoint;
			group.AnchoredObjectSettings
				.InsertAnchoredObject(anchoringInsertionPoint);

			return group;
		}

		private bool PlaceIllustrationInNote(IllustrationInfo illustrationInfo, OperationOptions options)
		{
			var objectStyle = GetOrCreateCategorySpecificImageGroupObjectStyle();
			var group = ParentSBPage.CreateAndPlaceIllustrationOnPage(illustrationInfo, objectStyle.Name, options);

			// If the page could not build a group, the note frame is left untouched and failure is
			// reported to the caller.
			if (group == null)
			{
				return false;
			}

			InsertIllustrationGroupIntoNoteFrame(group);
			return true;
		}

		/// <summary>
		/// Insert illustrations into the note, whose FigFields are provided.
		/// </summary>
		public Tuple<InDesign.Page, bool> InsertIllustrations(OperationOptions options)

		{
			// PlaceIllustrationInNote is passed as the callback that puts each illustration into
			// this note.
			return IllustrationUtilities.InsertIllustrationsOnPage(FigFields,
				ParentSBPage, PlaceIllustrationInNote, options);
		}

		private TextMetadata ExtractCategory()
		{
			// Does this note happen to have a category tag?
			var categoryTextMetadata = IDTextFrame.ExtractTextMetadata("HiddenCategory", BreakingChanges).FirstOrDefault(textMetadata =>
			{ return textMetadata.Type == "Cat" && textMetadata.Subtype != null; });
			return categoryTextMetadata;
		}

		private string CalculateCategoryStyleNameSuffix()
		{
			const string defaultCategory = "";
			var textMetadata = ExtractCategory();

			if (textMetadata == null)
			{
				return defaultCategory;
			}

			// Only the type is lowercased: type "Cat" with subtype "A2" gives "catA2".
			var typeAndSubtypeLowerCased = $"{textMetadata.Type.ToLower()}{textMetadata.Subtype}";
			return typeAndSubtypeLowerCased;
		}

		private string CalculateCategorySpecificImageGroupStyleName()
		{
			const string baseName = @"sbar_ImageGroup";
			var suffix = CalculateCategoryStyleNameSuffix();
			// With an empty suffix this yields "sbar_ImageGroup_", never the plain base name, so a
			// derived style is always used.
			return string.Join("_", baseName, suffix);
		}

		private InDesign.ObjectStyle GetOrCreateCategorySpecificImageGroupObjectStyle()
		{
			var categorySpecificImageGroupStyleName = CalculateCategorySpecificImageGroupStyleName();

			var categorySpecificImageGroupObjectStyle = Document.ObjectStyles.IDItemOrNull(categorySpecificImageGroupStyleName);
			if (categorySpecificImageGroupObjectStyle == null)
			{
				categorySpecificImageGroupObjectStyle = Document.ObjectStyles.Add();
				// The parent is named as a string, so the "sbar_ImageGroup" object style is
				// expected to exist already.
				categorySpecificImageGroupObjectStyle.BasedOn = "sbar_ImageGroup";
				categorySpecificImageGroupObjectStyle.Name = categorySpecificImageGroupStyleName;
				// The variable is replaced by whatever the configuration call returns.
				categorySpecificImageGroupObjectStyle = categorySpecificImageGroupObjectStyle.ConfigureSBarImageGroupStyle();
			}

			return categorySpecificImageGroupObjectStyle;
		}
	}
}
