using System;
using System.Linq;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;

namespace PublishingAssistant
{
    /// <summary>
    /// Snapshot of a paragraph group's first column and page, used to tell when earlier text has
    /// moved and the group must be laid out again.
    /// </summary>
    public class SpannedPara
    {
        private readonly IDTextFrame beginColumn;
        private readonly int beginColumnInitialLineCount;
        private readonly double beginColumnInitialLastAnchorBaseline;
        private readonly bool verticalLayout;
        private readonly TextMetadata firstHiddenChapterOnPage;
        private readonly InDesign.Document idDoc;

        private readonly InDesign.Page currentPage;

        // First, and sometimes only, PAParagraph in the group
        public readonly PAParagraph FirstParagraph;
        private readonly PADocPreferences docPreferences;
        private BreakingChanges breakingChanges;

        /**
        * Argh! overset lines. We want them to be treated as part of the text. There doesn't seem 
        * to be a good way to construct them into a PAParagraph, so conceptually, I'm putting them
        * into the last line of the para. That means the spanned para begins on the second column.
        */
        public SpannedPara(PAParagraph firstParagraph, InDesign.Document idDoc, BreakingChanges breakingChanges, 
            PADocPreferences docPreferences, bool verticalLayout = false)
        {
            this.idDoc = idDoc;
            this.verticalLayout = verticalLayout;
            this.breakingChanges = breakingChanges;
            this.docPreferences = docPreferences;

            FirstParagraph = firstParagraph;
            var lastLineOnFirstPara = firstParagraph.Par.Lines.IDLast();
            // If the paragraph's last line is overset, the last line of its last frame stands for
            // it, per the note above.
            if (lastLineOnFirstPara.InOverflow())
            {
                lastLineOnFirstPara = firstParagraph.Par.IDParentTextFrames().Last().Lines.IDLast();
                if (lastLineOnFirstPara.InOverflow())
                {
                    // Looks for the first overset line by counting up from index 1, so the line
                    // before it gives the page for the message.
                    var lastGoodLineIndex = 1;
                    while (firstParagraph.Par.Lines.IDItem(lastGoodLineIndex).InOverflow() == false)
                        lastGoodLineIndex++;
                    string page = firstParagraph.Par.Lines.IDItem(lastGoodLineIndex - 1).MyParentPage().Name;
                    string engMsg =
                        $"This document contains an overset line around page {page}. Check it out in the story editor.";
                    string localizedMsg =
                        string.Format(NetLoc.Localizer.Str("This document contains an overset line around page {0}. Check it out in the story editor."), page);
                    throw new InvalidPADataException(engMsg, localizedMsg);
                }
            }
            // The page of the last line fixes which page the hidden chapter is tracked on.
            currentPage = lastLineOnFirstPara.MyParentPage();
            beginColumn = firstParagraph.Par.Lines.IDFirst().MyParentTextFrame();
            beginColumnInitialLineCount = beginColumn.Lines.Count;
            // In vertical layout the horizontal offset of the last line takes the place of its
            // baseline.
            beginColumnInitialLastAnchorBaseline = this.verticalLayout ? 
                (double)beginColumn.Lines.IDLast().IDHorizontalOffset() :
                beginColumn.Lines.IDLast().GetAnchorBaseline();
            // For paging purposes, we need to track the first unmanagedChapter on this page, if there is one.
            foreach (var meta in TextMetadataUtilities.ExtractTextMetadata(firstParagraph.Par, "HiddenChapter", breakingChanges))
            {
                var page = meta.StartOffset.MyParentPage();
                // Track only the first one on the page of the firstParagraph
                if (page != null && page.Id == currentPage.Id)
                {
                    // Only the first match on the page is kept; it stays null if none is found
                    // there.
                    firstHiddenChapterOnPage = meta;
                    break;
                }
            }
        }

        /// <summary>
        /// We need to track this because first unmanagedChapter number is one of the ways that spanned paragraphs are identified for paging.
        /// </summary>
        public bool FirstHiddenChapterOnPageHasChanged()
        {
            // With nothing tracked at build time, no change is ever reported.
            if (firstHiddenChapterOnPage == null) return false;
            foreach (var meta in TextMetadataUtilities.ExtractTextMetadata(FirstParagraph.Par, "HiddenChapter", breakingChanges))
            {
                var page = meta.StartOffset.MyParentPage();
                if (page != null && page.Id == currentPage.Id)
                    return firstHiddenChapterOnPage.StartOffset.Index != meta.StartOffset.Index;
            }
            return false;
        }

        /// <summary>
        /// If the body of the preceding column changed shape, we need to resize
        /// the current column return.
        /// </summary>
        public bool PrevPgColHasChanged()
        {
            double baseline = verticalLayout ?
                (double)beginColumn.Lines.IDLast().IDHorizontalOffset() :
                beginColumn.Lines.IDLast().GetAnchorBaseline();
            // A change in line count or in the last line's position counts; positions are compared
            // with tolerance, not exact equality.
            return beginColumnInitialLineCount != beginColumn.Lines.Count
                || !MathUtilities.PrettyDarnClose(beginColumnInitialLastAnchorBaseline, baseline);
        }

        /// <summary>
        /// If the body of the preceding column changed shape, we need to resize
        /// the current column return.
        /// </summary>
        public bool PrevPgColBottomHasChanged()
        {
            double baseline = verticalLayout ?
                (double)beginColumn.Lines.IDLast().IDHorizontalOffset() :
                beginColumn.Lines.IDLast().GetAnchorBaseline();
            // Unlike PrevPgColHasChanged, a change in line count alone is not reported here.
            return !MathUtilities.PrettyDarnClose(beginColumnInitialLastAnchorBaseline, baseline);
        }

        public void ResetToInitialValues()
        {
            FirstParagraph.ResetToInitialValues();
        }
    }
}
