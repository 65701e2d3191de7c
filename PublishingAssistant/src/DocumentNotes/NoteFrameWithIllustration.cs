/*
 * Base for note text frames whose illustration groups are anchored inline in the frame's text. It
 * gathers 'fig' field illustrations from the frame, its parent story or single paragraphs, and
 * reads hidden 'Cat' category metadata to build style name suffixes. Anchoring uses an anchor
 * paragraph style that is created on first use with tiny type and no spacing.
 * FindOrCreatePriorAnchorParagraph either reuses an anchor paragraph just before the target or
 * splits one off with a carriage return. Subclasses supply the style names, the category object
 * style and the insertion policy that drive these helpers.
 */
using InDesign;
using NetLoc;
using PublishingAssistant.DocumentNotes.Interfaces;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using System;
using System.Linq;

namespace PublishingAssistant.DocumentNotes
{
    /// <summary>
    /// Abstract structural container for a generic note-container InDesign frame with illustration handling,
    /// </summary>
    public abstract class NoteFrameWithIllustration : SBFrame, INoteWithIllustration
    {
        /// <summary>
        /// Subclasses decide the category-specific naming and styling;
        /// GetOrCreateCategorySpecificImageGroupObjectStyle and the anchor-paragraph helpers depend
        /// on these names.
        /// </summary>
        public abstract IllustrationGroup ApplyCategorySpecificImageGroupObjectStyle(IllustrationGroup group, IllustrationInfo info);
        public abstract string CalculateCategorySpecificImageGroupStyleName(IllustrationInfo info);

        public abstract string CalculateImageAnchorParagraphStyleName();

        public abstract IllustrationGroupInStudyNote InsertGroup(IllustrationGroup group, IllustrationInfo info, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options);

        protected Document Document => idDoc;

        /// <summary>
        /// The InDesign 'Text Frame' object corresponding to the active note frame.
        /// </summary>
        protected InDesign.TextFrame TextFrame => (InDesign.TextFrame)IDTextFrame.GetBackingTextFrame();

        /// <summary>
        /// The first insertion point in this frame.
        /// </summary>
        protected InDesign.InsertionPoint FirstInsertionPoint => TextFrame.InsertionPoints.IDFirst();

        /// <summary>
        /// The first Paragraph in this frame.
        /// </summary>
        protected InDesign.Paragraph FirstParagraph => TextFrame.Paragraphs.IDFirst();

        /// <summary>
        /// Takes the style at the frame's first insertion point.
        /// GetOrCreateSpecialFirstParagraphStyle uses it as the base, so it must be read before the
        /// first paragraph is restyled.
        /// </summary>
        protected InDesign.ParagraphStyle FirstParagraphAppliedParagraphStyle => FirstInsertionPoint.IDAppliedParagraphStyle();

        /// <summary>
        /// Looks up the frame definition in the parent page's FrameDefs by the given sbf name.
        /// </summary>
        public NoteFrameWithIllustration(IDTextFrame idTextFrame, SBPage parentPage, string sbfName) :
                     base(parentPage, idTextFrame, parentPage.SBPageDefinition.FrameDefs[sbfName], parentPage.SBDocument.BreakingChanges)
        { }

        /// <summary>
        /// Wraps an existing SBFrame's text frame, using that frame's own sbf name to find its
        /// definition.
        /// </summary>
        public NoteFrameWithIllustration(SBFrame sbFrame, SBPage parentPage) :
                     base(parentPage, sbFrame.IDTextFrame, parentPage.SBPageDefinition.FrameDefs[sbFrame.FProps.SbfName], parentPage.SBDocument.BreakingChanges)
        { }

        /// <summary>
        /// Tests whether the fig field sits on the first line of the frame's first paragraph, not
        /// of its own paragraph. It is false when the field has no containing paragraph.
        /// </summary>
        protected bool FigFieldInTextFrameFirstLine(IllustrationInfo info)
        {
            if (info.ContainingParagraph == null)
                return false;
            return FigFieldInParagraphFirstLine(info, FirstParagraph);
        }

        /// <summary>
        /// Same test as FigFieldInTextFrameFirstLine, but against the first line of the paragraph
        /// that holds the fig field.
        /// </summary>
        protected bool FigFieldInFirstLineOfItsParagraph(IllustrationInfo info)
        {
            if (info.ContainingParagraph == null)
                return false;
            return FigFieldInParagraphFirstLine(info, info.ContainingParagraph);
        }

        private static bool FigFieldInParagraphFirstLine(IllustrationInfo info, Paragraph paragraph)
        {
            // A fig field with no containing line counts as not on the first line.
            int? infoIndex = info.ContainingLine?.Index;
            if (!infoIndex.HasValue)
                return false;
            // Compares the Index of the paragraph's first line with the Index of the line holding
            // the fig field.
            int firstLineIndex = paragraph.Lines.IDFirst().Index;
            return firstLineIndex == infoIndex.GetValueOrDefault() && infoIndex.HasValue;
        }

        /// <summary>
        /// Get all the Illustrations in this frame ('fig' fields).
        /// </summary>
        public IllustrationCollection FindFigFields()
        {
            // Searches only the text in this frame. FindFigFieldsInParentStory searches the whole
            // story the frame belongs to.
            return IllustrationUtilities.GatherFigFieldsInObject(IDTextFrame, Job, breakingChanges, docPrefs);
        }

        /// <summary>
        /// Get all the Illustrations from any SBFrame in the entire SBPage associated with this SBFrame.
        /// </summary>
        public IllustrationCollection FindFigFieldsInParentStory()
        {
            return IllustrationUtilities.GatherFigFieldsInObject(IDTextFrame.ParentStory, Job, breakingChanges, docPrefs);
        }

        /// <summary>
        /// Get a specific Illustration ('fig' field) by its FullLinkID.
        /// </summary>
        public IllustrationInfo FindFigField(string fullLinkID)
        {
            // Returns whatever FindByFullLinkID gives when no field matches. ContainsFigField
            // treats a null result as absent.
            return FindFigFields().FindByFullLinkID(fullLinkID);
        }

        public IllustrationInfo FindFigField(IllustrationGroup group)
        {
            return FindFigField(group.FullLinkID);
        }

        public bool ContainsFigField(string fullLinkID)
        {
            return FindFigField(fullLinkID) != null;
        }

        /// <summary>
        /// Get a specific Illustration ('fig' field) by its FullLinkID from anywhere within the active SBPage
        /// </summary>
        public IllustrationInfo FindFigFieldInParentStory(string fullLinkID)
        {
            return FindFigFieldsInParentStory().FindByFullLinkID(fullLinkID);
        }

        public Paragraph FindParagraphWithIllustrationMetadata(string fullLinkID)
        {
            // Gathers the fig fields of each paragraph separately and returns the first paragraph
            // whose keys include the ID. When none match, FirstOrDefault yields a default tuple,
            // so the result is null.
            return (from paraFigs in (from para in IDTextFrame.Paragraphs.IDToEnumerable().ToArray()
                                      select (para, IllustrationUtilities.GatherFigFieldsInObject(para, Job, breakingChanges, ParentSBPage.SBDocument.Preferences)))
                    where paraFigs.Item2.Keys.Contains(fullLinkID)
                    select paraFigs).FirstOrDefault().Item1;
        }

        public IllustrationGroupInStudyNote[] FindIllustrationGroups()
        {
            // Wraps each group in the frame, casts it to IllustrationGroupInStudyNote and sorts by
            // FullLinkID. A group whose wrapper is not that type makes the cast throw.
            return (from @group in IDTextFrame.IDGroups select (IllustrationGroupInStudyNote)IllustrationGroup.CreateFrom(@group, null)).OrderBy(grp => grp.FullLinkID).ToArray();
        }

        #region 'Next-step' methods

        protected InDesign.TextStyleRange[] FindTextStyleRanges()
        {
            return IDTextFrame.TextStyleRanges.IDToEnumerable().ToArray();
        }

        public TextMetadata[] ExtractCategories()
        {
            // Reads metadata under the "HiddenCategory" condition and keeps only entries typed
            // "Cat" that have a subtype.
            return TextMetadataUtilities.ExtractTextMetadata(IDTextFrame, "HiddenCategory", breakingChanges).Where(tm => tm.Type == "Cat" && tm.Subtype != null).ToArray();
        }

        protected TextMetadata ExtractFirstCategory()
        {
            return ExtractCategories().FirstOrDefault();
        }

        /// <summary>
        /// For categories like Cat:x101, only return 'x101'
        /// </summary>
        public string CalculateFirstCategoryStyleNameSuffix()
        {
            var cat = ExtractFirstCategory();
            if (cat == null) return "";
            // Lower-cases the type and appends the subtype. For example, Type "Cat" with Subtype
            // "x101" gives "catx101". A frame without categories gives an empty string.
            return cat.Type.ToLower() + cat.Subtype;
        }

        protected ObjectStyle GetOrCreateCategorySpecificImageGroupObjectStyle(IllustrationInfo info, string baseStyleName, Func<ObjectStyle, ObjectStyle> configure)
        {
            var objStyleName = CalculateCategorySpecificImageGroupStyleName(info);
            // The subclass-computed name is fetched or created from baseStyleName. The configure
            // callback is passed along with it.
            return  Document.GetOrCreateObjectStyle(objStyleName, configure, baseStyleName);
        }

        public string CalculateSpecialFirstParagraphStyleName()
        {
            var imageAnchorParagraphStyleName = CalculateImageAnchorParagraphStyleName();
            // Skips leading anchor paragraphs so that the name comes from the first real text
            // paragraph.
            var appliedStyleName = Paragraphs.IDToEnumerable().FirstOrDefault(p => p.IDAppliedParagraphStyle().Name != imageAnchorParagraphStyleName)?.IDAppliedParagraphStyle().Name;
            // Appends FIRST_SFM_MARKER_STRING unless the name already ends with it, so repeated
            // calls don't stack the marker. With no non-anchor paragraph the name is null, and
            // null plus the marker yields just the marker.
            return appliedStyleName?.EndsWith(FIRST_SFM_MARKER_STRING, StringComparison.Ordinal) == true ? appliedStyleName : appliedStyleName + FIRST_SFM_MARKER_STRING;
        }
        protected ParagraphStyle GetOrCreateSpecialFirstParagraphStyle()
        {
            string specialStyleName = CalculateSpecialFirstParagraphStyleName();
            var paraStyle = Document.ParagraphStyles.IDItemOrNull(specialStyleName);
            // An existing style is returned unchanged; basing and zero space-before are set only
            // when the style is created.
            if (paraStyle != null) return paraStyle;
            paraStyle = Document.ParagraphStyles.Add();
            paraStyle.Name = specialStyleName;
            paraStyle.BasedOn = FirstParagraphAppliedParagraphStyle;
            paraStyle.SpaceBefore = 0;
            return paraStyle;
        }
        
        private Paragraph FindOrCreatePriorAnchorParagraph(Paragraph paragraph)
        {
            var anchorParaStyle = GetOrCreateAnchorParagraphStyle();
            // the illustrations should be anchored in an empty paragraph, or the text layout gets horrible to manage
            var previousParagraph = TextFrame.Paragraphs.IDPreviousOrNull(paragraph);
            // Reusing an anchor paragraph directly above keeps repeated anchoring from piling up
            // empty paragraphs.
            if (previousParagraph != null && previousParagraph.IDAppliedParagraphStyle().Name == anchorParaStyle.Name)
                return previousParagraph;

            var imageAnchorParagraph = InsertParagraphBefore(paragraph);
            imageAnchorParagraph.AppliedParagraphStyle = anchorParaStyle;
            return imageAnchorParagraph;
        }

        public bool IsAnchorParagraph(Paragraph paragraph)
        {
            return paragraph.IDAppliedParagraphStyle().Name == CalculateImageAnchorParagraphStyleName();
        }

        public bool IsFirstAnchorParagraph(Paragraph paragraph)
        {
            return paragraph.Index == FirstParagraph.Index && IsAnchorParagraph(paragraph);
        }

        protected Paragraph GetOrCreateFrameInitialAnchorParagraph()
        {
            var paras = Paragraphs.IDToEnumerable().ToArray();
            var p = paras.FirstOrDefault();
            // If the frame already starts with an anchor paragraph, it is reused. With no
            // paragraphs at all, p is null, the comparison is false, and the code goes on to
            // create one.
            if (p?.IDAppliedParagraphStyle().Name == CalculateImageAnchorParagraphStyleName())
            {
                return Paragraphs.IDFirst();
            }
            // The special style has to be created before the first paragraph is restyled, because
            // its BasedOn reads the first paragraph's current style.
            var paraStyle = GetOrCreateSpecialFirstParagraphStyle();
            FirstParagraph.AppliedParagraphStyle = paraStyle;
            // The restyled text paragraph has no space before, so the new anchor paragraph above
            // it adds no gap at the top of the frame.
            return FindOrCreatePriorAnchorParagraph(FirstParagraph);
        }

        protected IllustrationGroupInStudyNote AnchorGroupBeforeParagraph(IllustrationGroup group, Paragraph paragraph, OperationOptions options)
        {
            var anchorParagraph = FindOrCreatePriorAnchorParagraph(paragraph);
            return AnchorGroupToParagraphStart(group, anchorParagraph, options);
        }

        protected IllustrationGroupInStudyNote AnchorGroupToParagraphStart(IllustrationGroup group, Paragraph anchorParagraph, OperationOptions options)
        {
            // Anchors at the very start of the anchor paragraph. The cast that follows requires
            // the group to be an IllustrationGroupInStudyNote.
            group.Group.AnchoredObjectSettings.InsertAnchoredObject(anchorParagraph.InsertionPoints.IDFirst());
            var igsn = (IllustrationGroupInStudyNote)group;
            igsn.ResetLocationFromAnchor(options);
            return igsn;
        }

        protected IllustrationGroupInStudyNote AnchorGroupToParagraphEnd(IllustrationGroup group, Paragraph paragraph, OperationOptions options)
        {
            // Anchors at the first insertion point of the paragraph's last line. For a one-line
            // paragraph this is the paragraph start.
            var line = paragraph.Lines.IDLast();
            var igsn = (IllustrationGroupInStudyNote)group;
            return InsertGroupAfterLine(igsn, line, options);
        }

        public IllustrationGroupInStudyNote AnchorGroupToFrameStart(IllustrationGroup group, OperationOptions options)
        {
            var anchorParagraph = GetOrCreateFrameInitialAnchorParagraph();
            return AnchorGroupToParagraphStart(group, anchorParagraph, options);
        }

        protected IllustrationGroup AnchorGroup(IllustrationGroup group, InsertionPoint ip, AnchorProps? anchorProps)
        {
            group.Group.AnchoredObjectSettings.InsertAnchoredObject(ip);
            // When no AnchorProps is given, the group's existing anchor properties are left as
            // they are.
            if (anchorProps != null)
                group.AnchorProps = anchorProps.Value;
            return group;
        }

        protected ParagraphStyle GetOrCreateAnchorParagraphStyle()
        {
            string anchorName = CalculateImageAnchorParagraphStyleName();
            var paraStyle = Document.ParagraphStyles.IDItemOrNull(anchorName);
            // The style is configured only when created. An existing style of this name keeps its
            // settings.
            if (paraStyle == null)
            {
                paraStyle = Document.ParagraphStyles.Add();
                // A 0.1 pt size and leading, with no rules, spacing or fill, make the anchor
                // paragraph take up almost no room. KeepWithNext holds it with the paragraph that
                // follows.
                paraStyle.Leading = .1;
                paraStyle.PointSize = .1;
                paraStyle.RuleAbove = false;
                paraStyle.RuleBelow = false;
                paraStyle.SpaceAfter = 0;
                paraStyle.SpaceBefore = 0;
                paraStyle.KeepWithNext = 1;
                paraStyle.HorizontalScale = 1;
                paraStyle.VerticalScale = 1;
                paraStyle.FillColor = "None";
                paraStyle.Name = anchorName;
            }
            return paraStyle;
        }

        protected Paragraph InsertParagraphAtFrameStart()
        {
            return InsertParagraphBefore(FirstParagraph);
        }

        protected Paragraph InsertParagraphBefore(Paragraph paragraph)
        {
            // Typing a carriage return at the paragraph start splits off an empty paragraph in
            // front of it. PreviousItem then returns that new paragraph.
            paragraph.InsertionPoints.IDFirst().Contents = "\r";
            return (Paragraph)TextFrame.Paragraphs.PreviousItem(paragraph);
        }

        protected IllustrationGroupInStudyNote InsertGroupAfterLine(IllustrationGroupInStudyNote group, Line line, OperationOptions options)
        {
            // Because the group anchor is the first character of the SECOND line, the group will be positioned within the first line.
            // Since in normal operations in this application, the first line contains the verseMarker as the first character,
            // the group gets nestled alongside the verse number.
            var secondLineInsertionPoint = line.InsertionPoints.IDFirst();
            AnchorGroup(group, secondLineInsertionPoint, null);
            // The group's stored location is refreshed after anchoring, so it matches the new
            // anchor.
            group.ResetLocationFromAnchor(options);
            return group;
        }

        protected InvalidPADataException TargetParagraphNotFoundInNoteException(string fullLinkID)
        {
            var debugMsg = $"Note paragraph for {fullLinkID} is not found in the EF note frame on the active page.";
            // The localized lookup text must match the debug template word for word. Otherwise the
            // two messages drift apart.
            var notMsg = string.Format(Localizer.Str("Note paragraph for {0} is not found in the EF note frame on the active page."), fullLinkID);
            return new InvalidPADataException(debugMsg, notMsg);
        }

        #endregion

        public InvalidPADataException FigFieldNotFoundException(string fullLinkID)
        {
            var debugMsg = $"Information relating to {fullLinkID} cannot be found in the EF note frame on the active page.";
            var notMsg = string.Format(Localizer.Str("Information relating to {0} cannot be found in the EF note frame on the active page."), fullLinkID);
            return new InvalidPADataException(debugMsg, notMsg);
        }

    }
}
