using InDesign;
using JetBrains.Annotations;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant
{
    /// <summary>
    /// Collects the paragraphs on one laid-out page and shrinks or expands their spacing to move a
    /// line to or from the next page.
    /// </summary>
    public class PageParas
    {
        private readonly Page idPage;
        private readonly List<IDTextFrame> bodyFrames;
        private readonly IDTextFrame introFrame;
        public readonly List<PAParagraph> ParasOnPage;
        private bool workingInIntro;
        /// <summary>
        /// When only the intro frame had text, shrinking and expanding work on it instead of the
        /// body frames.
        /// </summary>
        private IDTextFrame LastWorkingTextFrame => workingInIntro ? introFrame : bodyFrames.Last(); 
        private IDTextFrame FirstWorkingTextFrame => workingInIntro ? introFrame : bodyFrames.First();

        public PageParas(Page idPage, AdjustmentProperties adjustmentProps, bool onlyAppendedParas)
        {
            // A body frame with no column digit in its label fills slot 2, then 1, and so on
            // counting down.
            int missingFrameCount = 2;
            this.idPage = idPage;
            bodyFrames = new List<IDTextFrame>();
            foreach (IDTextFrame tf in idPage.TextFrames.IDToList())
            {
                if (tf.Label.StartsWith("body", StringComparison.Ordinal))
                {
                    // Keeps only this frame; the other body frames on the page are dropped because
                    // they may be damaged.
                    if (onlyAppendedParas && tf.Label.Length > 6
                                          // if on a body1 frame a paragraph was added at the start, then the other
                                          // body frames can be damaged, so we don't look at them.
                                          && tf.Label.Substring(6).StartsWith("underintro", StringComparison.InvariantCultureIgnoreCase))
                    {
                        bodyFrames = new List<IDTextFrame>();
                        bodyFrames.Add(tf);
                        break;

                    }
                    // Column n is kept at index n-1, e.g. "body2" goes to index 1.
                    int columnNumber = ColumnNumber(tf);
                    if (columnNumber == 0)  
                    {
                        // if user deletes body frame, we want something in that position of the array
                        columnNumber = missingFrameCount--;
                    }
                    while (bodyFrames.Count < columnNumber)
                        bodyFrames.Add(null);   // fill with nulls to ensure proper size, so that we can access with index
                    bodyFrames[columnNumber - 1] = tf;
                }
                else if (tf.Label.StartsWith("intro", StringComparison.Ordinal))
                {
                    if (introFrame == null)
                        introFrame = tf;
                    else
                    {
                        // set introFrame to widest one on Column 2 (Basic Book templates)
                        double[] oldFrame = introFrame.IDGeometricBounds();
                        double[] newFrame = tf.IDGeometricBounds();
                        // The sums of bounds 0 and 2 are compared; the frame with the larger sum
                        // becomes the intro frame.
                        if (oldFrame[0] + oldFrame[2] < newFrame[0] + newFrame[2])
                            introFrame = tf;
                    }
                }
            }

            ParasOnPage = new List<PAParagraph>();
            int firstPara = 1;

            for (int i = 0; i < bodyFrames.Count; i++)
            {
                IDTextFrame tf = bodyFrames[i];
                // A slot left null means a numbered column had no frame, and the page cannot be
                // processed.
                if (tf == null)
                {
                    string eMsg = String.Format(
                        "A body frame is missing on page {0}. You may need to create the document again.",
                        idPage.Name);
                    string eUMsg = String.Format(
                        Localizer.Str("A body frame is missing on page {0}. You may need to create the document again."),
                        idPage.Name);
                    throw new InvalidPADataException(eMsg, eUMsg);
                }
                int paraCount = tf.Paragraphs.Count; // if it is nothing, then count is zero.
                if (paraCount <= 0 || tf.IDContents().Length <= 0)
                    continue;
                firstPara = 1;
                // A paragraph running across a column break shows up in both frames; it is added
                // only once, from the earlier frame.
                if (i > 0 && tf.Paragraphs.IDFirst().Index == bodyFrames[i - 1].Paragraphs.IDLast().Index
                    && bodyFrames[i - 1].IDContents().Length > 0)
                {
                    firstPara = 2;  // means that the first paragraph has already been processed at the end of previous frame.
                }

                for (int j = firstPara; j <= paraCount; j++)
                    ParasOnPage.Add(new PAParagraph(tf.Paragraphs.IDItem(j), adjustmentProps));
            }

            // The intro frame is read only when no body frame gave any paragraph.
            if (ParasOnPage.Count == 0 && introFrame != null)
            {
                // if we didn't find any normal text on the page, look in the intro frame.
                int paraCount = introFrame.Paragraphs.Count; // if it is nothing, then count is zero.
                if (paraCount > 0 && introFrame.IDContents().Length > 0)
                {
                    for (int j = 1; j <= paraCount; j++)
                        ParasOnPage.Add(new PAParagraph(introFrame.Paragraphs.IDItem(j), adjustmentProps));
                }
                workingInIntro = ParasOnPage.Count > 0;
            }
        }

        /// <summary>
        /// The column number is the fifth character of the label, e.g. "body3" gives 3; a missing
        /// or non-digit character gives 0.
        /// </summary>
        private static int ColumnNumber(IDTextFrame tf)
        {
            if (tf.Label.Length < 5)
                return 0;

            string s = tf.Label.Substring(4, 1);
            if (s[0] >= '1' && s[0] <= '9')
                return Convert.ToInt32(s);

            return 0;
        }

        public bool Shrink(bool skipFirstPara, bool resetUnsuccessfulWhenDone = true)
        {
            // -1 means start with the last paragraph on the page.
            int indexOfParaToStartShrinking = -1;
            return Shrink(skipFirstPara, resetUnsuccessfulWhenDone, ref indexOfParaToStartShrinking);
        }
        
        /// <summary>
        /// return true if a line can be moved from the first column on the next page
        /// </summary>
        public bool Shrink(bool skipFirstPara, bool resetUnsuccessfulWhenDone, ref int nextParaNum)
        {
            // Shrinks paragraphs one step at a time from the last one up until a line could be
            // pulled back from the next page or nothing more will shrink. nextParaNum resumes from
            // a given paragraph and on return holds the one to try next.
            bool shrinkLineCouldMoveToNextPage = false;
            int i = 0;
            if (LastWorkingTextFrame.Lines.Count == 0)
                return false;

            // This point marks the start of the last character on the page; if a shrink moves it
            // onto a new last line, a line has come free.
            InsertionPoint lastWorkingFrameLastInsertionPoint = LastWorkingTextFrame.Lines.IDLast().Characters.IDLast().InsertionPoints.IDFirst();

            if (lastWorkingFrameLastInsertionPoint == null)
            {
                // if the last line of the page just went through the column break as we were shrinking,
                // then we need to stop. Otherwise, we get an exception.
                return false;
            }

            bool overshrunk = false;
            while (!overshrunk)
            {
                PAGlobal.CheckCancel();
                bool shrankAll;
                if (nextParaNum > -1)
                {
                    // A resumed pass does not count as shrinking everything, so one more full pass
                    // always follows it.
                    i = nextParaNum;
                    nextParaNum = -1;
                    shrankAll = false;
                }
                else
                {
                    shrankAll = true;
                    i = ParasOnPage.Count - 1;
                }

                for (; i >= 0; i--)
                {
                    // skipFirstPara stops the pass before paragraph 0, so it is never shrunk.
                    if (i == 0 && skipFirstPara)
                        break;
                    PAGlobal.CheckCancel();
                    if (IDUtilities.ParaMayBeModified(ParasOnPage[i].Par, IDUtilities.ParaModificationTypes.PmtShrink))
                    {
                        if (ParasOnPage[i].ShrinkOnce().LinesChanged)
                        {
                            if (LastWorkingTextFrame.Lines.Count == 0)
                            {
                                // nothing left in the main text frame(s), and we had success, so we
                                // need to stop.
                                overshrunk = true;
                                break;
                            }
                            // see if the shrink we just did gave us a new line on the next frame:
                            IDTextFrame tf = IDUtilities.MyParentTextFrame(lastWorkingFrameLastInsertionPoint);
                            if (tf == null)
                            {
                                // if the last thing on the page was changed shrinking to [30%, 100%], it
                                // is possible for lastLine to be null.
                                overshrunk = true;
                                break;
                            }
                            // Success once the marker is no longer on the last line of the last
                            // frame, including when it moved into an earlier frame.
                            if (lastWorkingFrameLastInsertionPoint.Lines.IDFirst().Index != LastWorkingTextFrame.Lines.IDLast().Index 
                                || tf.Id != LastWorkingTextFrame.Id)
                            {
                                overshrunk = true;
                                shrinkLineCouldMoveToNextPage = true;
                                break;
                            }
                        }
                        if (!ParasOnPage[i].AtMinShrink())
                            shrankAll = false;
                    }
                }

                // Stops once every paragraph that may be modified is at its minimum, so the loop
                // cannot run forever.
                if (shrankAll)
                    break;
            }

            if (resetUnsuccessfulWhenDone)
                ResetUnsuccessfulToInitialValues();

            // Points at the paragraph just above the one where the loop stopped.
            nextParaNum = i - 1;
            return shrinkLineCouldMoveToNextPage;
        }

        public bool Expand(bool resetAtEnd, int secondsBeforeGivingUp)
        {
            int indexOfParaToStartExpanding = -1;
            return Expand(resetAtEnd, secondsBeforeGivingUp, ref indexOfParaToStartExpanding);
        }
        
        /// <summary>
        /// return true if a line has been moved onto the next page
        /// </summary>
        public bool Expand(bool resetAtEnd, int secondsBeforeGivingUp, ref int nextParaNum)
        {
            bool lineHasMovedToNextPage = false;
            int i = 0;
            // 1.159e-05 is about one second as a fraction of a day, since OLE dates count in days;
            // with no limit given, one full day is used.
            double secondsToAdd = secondsBeforeGivingUp > 0 ? (secondsBeforeGivingUp * 1.159e-05) : 1d;
            DateTime giveUpTime = DateTime.FromOADate(DateTime.Now.ToOADate() + secondsToAdd);
            if (LastWorkingTextFrame.Lines.Count == 0)
            {
                // if there are no lines in the last frame on the page, then they can't really
                // expand.  Users don't know what frames are, so this message is a little confusing,
                // but I don't think this case is likely to come up.
                throw new InvalidPADataException(
                    "Page Adjust attempts to move one line of text to the next page. Since the last column on this page " +
                    "is empty, there is nothing to move to the next page. Maybe you should use Paragraph Expand.",
                    Localizer.Str("Page Adjust attempts to move one line of text to the next page. Since the " +
                        "last column on this page is empty, there is nothing to move to the next page. Maybe you " +
                        "should use Paragraph Expand."));
            }

            // Expanding is judged by this character: once its page changes, a line has left the
            // page.
            InsertionPoint firstCharOfFrame =
                LastWorkingTextFrame.Lines.IDLast().Characters.IDFirst().InsertionPoints.IDFirst();

            bool allDone = false;
            while (!allDone)
            {
                PAGlobal.CheckCancel();
                bool allExpanded = true;
                for (i = ParasOnPage.Count - 1; i >= 0; i--)
                {
                    // The resume index is used once, on the first pass only; after that passes
                    // start again from the last paragraph.
                    if (nextParaNum > -1)
                    {
                        i = nextParaNum;
                        nextParaNum = -1;
                    }
                    PAGlobal.CheckCancel();
                    if (IDUtilities.ParaMayBeModified(ParasOnPage[i].Par, IDUtilities.ParaModificationTypes.PmtExpand))
                    {
                        // A first paragraph that began in an earlier column is left alone.
                        if (i == 0 && StartOfParaInDifferentColumn(ParasOnPage[0].Par))
                        {
                            // we don't want to expand the start of a column.
                            continue;
                        }
                        ParasOnPage[i].ExpandOneIncrement();
                        Page pgParent = IDUtilities.MyParentPage(firstCharOfFrame);
                        if (pgParent == null || pgParent.Name != idPage.Name)
                        {
                            // if the first letter of the last column has moved to the next page, then we need to stop, and
                            // undo the last bit of expanding.
                            allDone = true;
                            lineHasMovedToNextPage = true;
                            break;
                        }
                        if (!ParasOnPage[i].AtMaxExpansion())
                            allExpanded = false;
                        PAGlobal.CheckCancel();
                        // Ends only this pass; the check after the loop ends the whole run.
                        if (DateTime.Now > giveUpTime)
                            break;
                    }
                }
                PAGlobal.CheckCancel();
                if (allExpanded || DateTime.Now > giveUpTime)
                    break;
            }

            if (resetAtEnd)
                ResetUnsuccessfulToInitialValues();

            nextParaNum = i - 1;
            return lineHasMovedToNextPage;
        }

        /// <summary>
        /// Undoes changes only on paragraphs whose change did not succeed.
        /// </summary>
        public void ResetUnsuccessfulToInitialValues()
        {
            for (int i = ParasOnPage.Count - 1; i >= 0; i--)
            {
                if (ParasOnPage[i].SuccessHappened == false)
                    ParasOnPage[i].ResetToInitialValues();
            }
        }

        public void ResetToInitialValues()
        {
            for (int i = ParasOnPage.Count - 1; i >= 0; i--)
                ParasOnPage[i].ResetToInitialValues();
        }

        /// <summary>
        /// When beCarefulWithFirstParagraph is set and the first paragraph starts in an earlier
        /// column, a reset that changes how it spans the column is undone. Always returns true.
        /// </summary>
        public bool ResetToDefaultValues(bool beCarefulWithFirstParagraph)
        {
            for (int i = 0; i < ParasOnPage.Count; i++)
            {
                Tuple<int, string> spanningInfo = null;
                if (i == 0 && beCarefulWithFirstParagraph &&
                    StartOfParaInDifferentColumn(ParasOnPage[0].Par))
                {
                    // For the first paragraph, we need to compare with the state before
                    // reset, so we save the spanning info.
                    spanningInfo = GetSpanningInfo(ParasOnPage[0]);
                }

                ParasOnPage[i].ResetToDefaultValues();

                if (spanningInfo != null)
                {
                    Tuple<int, string> afterInfo = GetSpanningInfo(ParasOnPage[0]);
                    if (spanningInfo.Item1 != afterInfo.Item1 || spanningInfo.Item2 != afterInfo.Item2)
                        ParasOnPage[0].ResetToInitialValues();
                }
            }
            return true;
        }

        /// <summary>
        /// Gives how many of the paragraph's lines come before and including the frame's first
        /// line, and the text of the frame's first footnote, or null if none.
        /// </summary>
        private Tuple<int, string> GetSpanningInfo(PAParagraph paParagraph)
        {
            int linesInMainFrame = 0;
            string firstLineOfFrame = FirstWorkingTextFrame.Lines.IDFirst().IDContents();

            foreach (Line l in paParagraph.Par.Lines.IDToList())
            {
                linesInMainFrame++;
                // Lines are matched by text, so an earlier line with the same text ends the count
                // early.
                if (l.IDContents() == firstLineOfFrame)
                    break;
            }
            List<TextStyleRange> textStyleRanges = IDUtilities.MyInDesignSearchForTextStyleRanges(
                FirstWorkingTextFrame, "noteText", idPage.IDParent().Parent);
            string firstFn = textStyleRanges.Any() 
                ? textStyleRanges.First().IDContents() : null;
            return new Tuple<int, string>(linesInMainFrame, firstFn);
        }

        /// <summary>
        /// True when the working frame ends in a paragraph other than the last one collected.
        /// </summary>
        public bool LastParaIsDiff()
        {
            return LastWorkingTextFrame?.Paragraphs.IDLast()?.Index
                   != ParasOnPage.Last().Par.Index;
        }

        private bool StartOfParaInDifferentColumn(Paragraph p)
        {
            // Compares line text: the paragraph starts elsewhere if its first line is not the
            // frame's first line.
            return p.Lines.IDFirst().IDContents() != FirstWorkingTextFrame.Lines.IDFirst().IDContents();
        }
    }
}
