/*
 * Abstract base for a study-bible notes frame whose text carries a figure illustration. It gathers
 * the fig fields in the frame's text and hands them to the page-level placement routine, with the
 * subclass's PlaceIllustration as the per-illustration callback. It also gives subclasses helpers
 * used while placing: a category suffix read from hidden text metadata for building style names,
 * and paragraph styles created in the document on first use. The anchor helpers reuse a leading
 * paragraph already in the anchor style, and otherwise insert an empty first paragraph and apply
 * that style to it.
 */
using InDesign;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Concurrent;
using System.Linq;

namespace PublishingAssistant.DocumentNotes
{
    public abstract class NoteFrameWithIllustrationBase : SBFrame, Interfaces.INoteWithIllustration
    {
        protected Document Document => idDoc;
        protected TextFrame TextFrame => (TextFrame)IDTextFrame.GetBackingTextFrame();
        protected InsertionPoint FirstInsertionPoint => TextFrame.InsertionPoints.IDFirst();
        protected InsertionPoint LastInsertionPoint => IDTextFrame.InsertionPoints.IDLast();
        protected Paragraph FirstParagraph => TextFrame.Paragraphs.IDFirst();
        protected Paragraph LastParagraph => TextFrame.Paragraphs.IDLast();
        /// <summary>
        /// Style at the first insertion point, which is the style of the frame's first paragraph.
        /// </summary>
        protected ParagraphStyle FirstParagraphAppliedParagraphStyle => FirstInsertionPoint.IDAppliedParagraphStyle();
        protected abstract string ImageAnchorParagraphStyleName { get; }

        /// <summary>
        /// sbfName must be a key of the page definition's FrameDefs, because the indexer selects
        /// this frame's definition.
        /// </summary>
        public NoteFrameWithIllustrationBase(IDTextFrame idTextFrame, SBPage parentPage, string sbfName)
            : base(parentPage, idTextFrame, parentPage.SBPageDefinition.FrameDefs[sbfName], parentPage.SBDocument.BreakingChanges) { }

        /// <summary>
        /// Wraps the same text frame as an existing SBFrame and looks up the definition under that
        /// frame's stored name.
        /// </summary>
        public NoteFrameWithIllustrationBase(SBFrame sbFrame, SBPage parentPage)
            : base(parentPage, sbFrame.IDTextFrame, parentPage.SBPageDefinition.FrameDefs[sbFrame.FProps.SbfName], parentPage.SBDocument.BreakingChanges) { }

        // Even if there'll never be more than one illustration per frame, we return an IllustrationCollection, for consistency's sake
        public IllustrationCollection FindFigFields() => IllustrationUtilities.GatherFigFieldsInObject(IDTextFrame, Job, breakingChanges, docPrefs);

        /// <summary>
        /// Gathers the fig fields again on each call before searching, so it reflects the frame's
        /// current text.
        /// </summary>
        public IllustrationInfo FindIllustrationInfo(string fullLinkID) => FindFigFields().FindByFullLinkID(fullLinkID);

        // Note: whether an image appears on a given page is not necessarily a function of what's on the page, since images close to a spine
        // can move, and hence appear on two pages. Therefore, each image group object in the notes frame corresponds to exactly one
        // illustration, but not necessarily to a particular illustration on a particular page.
        public IllustrationGroupInEF[] FindIllustrationGroups() => IDTextFrame.IDGroups.Select(group => new IllustrationGroupInEF(group)).ToArray();

        public abstract bool PlaceIllustration(IllustrationInfo illustrationInfo, OperationOptions options);

        /// <summary>
        /// Each illustration found in the frame is handed to the subclass's PlaceIllustration; the
        /// returned tuple comes from SBPage.
        /// </summary>
        public Tuple<Page, bool> PlaceIllustrations(OperationOptions options)
            => SBPage.PlaceSpecificIllustrations(FindFigFields().IllustrationsDictionary, PlaceIllustration, options);

        protected TextStyleRange[] FindTextStyleRanges() => IDTextFrame.TextStyleRanges.IDToEnumerable().ToArray();

        /// <summary>
        /// Keeps only the first "HiddenCategory" entry of type "Cat" that has a subtype, or null
        /// when there is none.
        /// </summary>
        protected TextMetadata ExtractCategory()
            => IDTextFrame.ExtractTextMetadata("HiddenCategory", this.breakingChanges).Where(
                textMetadata =>
                    textMetadata.Type == "Cat" && textMetadata.Subtype != null
                ).FirstOrDefault();

        protected string CalculateCategoryStyleNameSuffix()
        {
            TextMetadata category = ExtractCategory();
            // Example: Type "Cat" with Subtype "2" gives "cat2"; a frame without a category gives
            // an empty suffix.
            return category == null ? "" : $"{category.Type.ToLower()}{category.Subtype}";
        }

        public abstract string CalculateCategorySpecificImageGroupStyleName();

        protected ObjectStyle GetOrCreateCategorySpecificImageGroupObjectStyle(string baseStyleName, Func<ObjectStyle, ObjectStyle> configure)
        {
            // The name comes from the subclass, so a style can be shared by all frames of one
            // category.
            string categorySpecificImageGroupStyleName = CalculateCategorySpecificImageGroupStyleName();
            return Document.GetOrCreateObjectStyle(categorySpecificImageGroupStyleName, configure, baseStyleName);
        }

        protected ParagraphStyle GetOrCreateSpecialFirstParagraphStyle()
        {
            string firstParaAppliedParaStyleName = FirstParagraphAppliedParagraphStyle.Name;
            // Example: first paragraph in style "p" yields "p" followed by the marker string.
            string specialFirstParaStyleName = firstParaAppliedParaStyleName + FIRST_SFM_MARKER_STRING;

            ParagraphStyle specialFirstParaStyle = Document.ParagraphStyles.IDItemOrNull(specialFirstParaStyleName);
            // Created only once: later calls reuse the existing style even if the first
            // paragraph's style has since changed.
            if (specialFirstParaStyle == null)
            {
                specialFirstParaStyle = Document.ParagraphStyles.Add();
                specialFirstParaStyle.Name = firstParaAppliedParaStyleName + FIRST_SFM_MARKER_STRING;
                specialFirstParaStyle.BasedOn = FirstParagraphAppliedParagraphStyle;
                // Based on the current first-paragraph style, so only the space before differs
                // from it.
                specialFirstParaStyle.SpaceBefore = 0;
            }

            return specialFirstParaStyle;
        }

        protected Paragraph FindOrInsertAnchorParagraph()
        {
            ParagraphStyle imageAnchorParaStyle = GetOrCreateAnchorParagraphStyle();
            Paragraph firstParagraph = FirstParagraph;
            // Compared by name. Reusing an existing anchor paragraph keeps repeated calls from
            // stacking empty paragraphs at the top of the frame.
            if (firstParagraph.IDAppliedParagraphStyle().Name == imageAnchorParaStyle.Name)
            {
                return firstParagraph;
            }

            Paragraph anchorParagraph = InsertParagraph();
            anchorParagraph.AppliedParagraphStyle = imageAnchorParaStyle;

            return anchorParagraph;
        }

        protected ParagraphStyle GetOrCreateAnchorParagraphStyle()
        {
            ParagraphStyle imageAnchorParaStyle = Document.ParagraphStyles.IDItemOrNull(ImageAnchorParagraphStyleName);
            if (imageAnchorParaStyle == null)
            {
                imageAnchorParaStyle = Document.ParagraphStyles.Add();
                // Tiny leading and point size, no rules or spacing, and no fill colour make the
                // anchor paragraph take almost no visible room, while KeepWithNext holds it with
                // the note text that follows.
                imageAnchorParaStyle.Leading = 0.1;
                imageAnchorParaStyle.PointSize = 0.1;
                imageAnchorParaStyle.RuleAbove = false;
                imageAnchorParaStyle.RuleBelow = false;
                imageAnchorParaStyle.SpaceAfter = 0;
                imageAnchorParaStyle.SpaceBefore = 0;
                imageAnchorParaStyle.KeepWithNext = 1;
                imageAnchorParaStyle.HorizontalScale = 1;
                imageAnchorParaStyle.VerticalScale = 1;
                imageAnchorParaStyle.FillColor = "None";
                imageAnchorParaStyle.Name = ImageAnchorParagraphStyleName;
            }

            return imageAnchorParaStyle;
        }

        protected Paragraph InsertParagraph()
        {
            // A carriage return at the first insertion point splits off an empty paragraph ahead
            // of the existing text, so the first paragraph is now the new one.
            FirstInsertionPoint.Contents = "\r";
            return TextFrame.Paragraphs.IDFirst();
        }
    }
}
