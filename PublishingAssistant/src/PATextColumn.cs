/*
 * Wraps one InDesign text column together with the PAParagraph objects of its owning PATextFrame
 * whose paragraphs fall in it, and changes paragraph spacing to move text by about one line.
 * ShrinkOrExpandOneLine walks those paragraphs from last to first and asks each to shrink or
 * expand one step. It refreshes the frame's columns after every spacing change and stops once the
 * column's end has moved far enough. When overflow occurs, it can undo changes through the
 * document's Undo. RefreshParas resyncs the list after reflow, and the reset methods restore
 * paragraph values, refreshing columns after each reset that reports a change. CJK jobs are never
 * adjusted.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    public class PATextColumn
    {
        public enum ShrinkOrExpandAction
        {
            DoShrink = 1,
            DoExpand
        }

        readonly AdjustmentProperties adjustmentProperties;
        readonly PATextFrame owningTextFrame;
        readonly bool isCJKJob;
        BreakingChanges breakingChanges;

        /// <summary>
        /// Visual baseline of the column's last line; compared before and after adjustments to tell
        /// whether the column's end moved.
        /// </summary>
        public double LaseBaseline => IDUtilities.GetVisualBaseline(IdTextColumn.Lines.IDLast());

        List<PAParagraph> paragraphs = new List<PAParagraph>();
        /// <summary>
        /// Throws if no tracked paragraph lies in this column.
        /// </summary>
        public PAParagraph FirstPara{get {return paragraphs[0];}}

        public TextColumn IdTextColumn { get; set; }

        public PATextColumn(TextColumn tc, AdjustmentProperties adjProps, PATextFrame owningTextFrame, bool isCJKJob, BreakingChanges breakingChanges)
        {
            IdTextColumn = tc;
            adjustmentProperties = adjProps;
            this.owningTextFrame = owningTextFrame;
            this.isCJKJob = isCJKJob;
            this.breakingChanges = breakingChanges;
            InitParas();
        }

        /// <summary>
        /// InDesign collections are 1-based, so i runs from 1 through Count. Only paragraphs the
        /// owning frame already tracks are kept.
        /// </summary>
        void InitParas()
        {
            paragraphs = new List<PAParagraph>();
            for (var i = 1; i <= IdTextColumn.Paragraphs.Count; i++)
            {
                var par = (Paragraph)IdTextColumn.Paragraphs.IDItem(i);
                var para = owningTextFrame.Para(par.Index);
                if (para != null)
                    paragraphs.Add(para);
            } 
        }

        public void RefreshParas()
        {
            // Same count plus the same first and last paragraph index is taken to mean the list is
            // current, and nothing is rebuilt.
            if (paragraphs.Count == IdTextColumn.Paragraphs.Count
                && paragraphs.First().Par.Index == ((Paragraph)IdTextColumn.Paragraphs.IDFirst()).Index
                && paragraphs.Last().Par.Index == ((Paragraph)IdTextColumn.Paragraphs.IDLast()).Index)
                    return;

            var parasToGo = paragraphs;
            paragraphs = new List<PAParagraph>();
            for (var i = 1; i <= IdTextColumn.Paragraphs.Count; i++)
            {
                var idParagraph = (Paragraph)IdTextColumn.Paragraphs.IDItem(i);
                // An existing object for the same paragraph index is reused, so whatever
                // adjustment state it holds carries over.
                var para = parasToGo.FirstOrDefault(p => p.Par.Index == idParagraph.Index);
                if (para == null)  // add it
                {
                    // Prefers the frame's object and creates a new PAParagraph only when the frame
                    // has none for that index.
                    para = owningTextFrame.Para(idParagraph.Index) ?? new PAParagraph(idParagraph, adjustmentProperties, isCJKJob );
                    paragraphs.Add(para);
                }
                else  // keep the old and remove it from the old list
                {
                    paragraphs.Add(para);
                    parasToGo.Remove(para);
                }
            }

            // The ones left in parasToGo were removed from the text frame so the paraghraph objects are stale - don't try to use them.
        }

        public bool IsParaInCol(PAParagraph p)
        {
            return paragraphs.Exists(paragraph => paragraph.Par.Index == p.Par.Index);
        }
        /// <summary>
        /// Returns true once a single step has moved the column's end. It returns false for CJK
        /// jobs, when undoing after overflow, and when a full pass over the paragraphs changes no
        /// spacing. onlyOneLine also accepts a step that changed line count and moved the last
        /// baseline.
        /// </summary>
        public bool ShrinkOrExpandOneLine(ShrinkOrExpandAction action, bool onlyOneLine,
            bool skipFirstPara, bool failAndUndoIfOverflow = true, bool skipLastLineComparison = false, bool skipSingleLineParas = true)
        {
            if (isCJKJob)
                return false;

            var success = false;
            var lastBaseLine = LaseBaseline;
            var noParaShrank = false;
            InsertionPoint limitInsertionPoint = null;
            // Paragraphs with at most this many lines are skipped: with the default true,
            // single-line paragraphs are left alone.
            var singleLineHandling = skipSingleLineParas ? 1 : 0;

            // If the frame overflows already, the overflow check would undo the very first step,
            // so undo-on-overflow is switched off.
            if (failAndUndoIfOverflow && owningTextFrame.OverFlows)
            {
                failAndUndoIfOverflow = false;
            }

            // Expand watches the first insertion point of the last line and succeeds when it is
            // pushed out of the column. Shrink watches the last one and succeeds when it is no
            // longer in the column's last line.
            if (action == ShrinkOrExpandAction.DoExpand)
            {
                limitInsertionPoint = IdTextColumn.Lines.IDLast().InsertionPoints.IDFirst();
            }
            else if (action == ShrinkOrExpandAction.DoShrink)
            {
                limitInsertionPoint = IdTextColumn.Lines.IDLast().InsertionPoints.IDLast();
            }

            var doc = (Document) IdTextColumn.ParentStory.Parent;
            
            // A pass tries each eligible paragraph once. Passes repeat as long as some paragraph
            // changed spacing without reaching success.
            while (!success && !noParaShrank)      // outer
            {
                noParaShrank = true;
                
                for (var i = paragraphs.Count-1; i >= 0; --i)  //reverse so we aren't overflowing columns if we can avoid it
                {
                    CancelUtilities.CheckCancel();

                    if ((i == 0) && skipFirstPara)
                        continue;

                    var para = paragraphs[i];
                    if (!ParaIsInThisColumn(para) || para.Par.Lines.Count <= singleLineHandling) continue;

                    AdjustmentResult result;
                    if (action == ShrinkOrExpandAction.DoShrink)
                        result = para.ShrinkOnce();
                    else
                        result = para.ExpandOneIncrement();
                    
                    // Undo is repeated until the frame no longer overflows, waiting for reflow
                    // after each step. The columns are then refreshed and the call fails.
                    if (failAndUndoIfOverflow && owningTextFrame.OverFlows)
                    {
                        while(owningTextFrame.OverFlows)
                        {
                            doc.Undo();
                            owningTextFrame.WaitForFrameToSettle();
                        }

                        owningTextFrame.RefreshTextColumns();          // getting crashes, try a full refresh
                        return false;
                    }

                    // No spacing change means this paragraph is at its limit, so the next one is
                    // tried without counting it as progress.
                    if (!result.SpacingChanged) continue;
                    
                    owningTextFrame.RefreshTextColumns();

                    if (onlyOneLine && result.LinesChanged)
                    {
                        // lastBaseLine was captured once before any step. Success needs the
                        // current last baseline to differ beyond PrettyDarnClose tolerance, unless
                        // that comparison is skipped.
                        if (skipLastLineComparison || !MathUtilities.PrettyDarnClose(lastBaseLine, LaseBaseline))
                        {
                            success = true;
                            break;
                        }
                    }                    

                    if (action == ShrinkOrExpandAction.DoExpand && !InsertionPointIsInThisColumn(limitInsertionPoint))
                    {
                        success = true;
                        break;
                    }
                    if (action == ShrinkOrExpandAction.DoShrink && !InsertionPointIsInLine(limitInsertionPoint, IdTextColumn.Lines.IDLast()))
                    {
                        success = true;
                        break;
                    }
                    noParaShrank = false;
                }
            }
            return success;
        }

        /// <summary>
        /// Linear scan comparing insertion point indexes; true on the first match.
        /// </summary>
        static bool InsertionPointIsInLine(InsertionPoint ip, Line line)
        {
            for (var i = 1; i <= line.InsertionPoints.Count; i++)
            {
                if (((InsertionPoint) line.InsertionPoints.IDItem(i)).Index == ip.Index)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Reverts, from last to first, paragraphs that were changed but never marked successful,
        /// refreshing columns only when a reset reports a change.
        /// </summary>
        public void ResetUnchangedParas()
        {
            for (var i = paragraphs.Count-1; i >= 0; --i)
            {
                CancelUtilities.CheckCancel();
                PAParagraph para = paragraphs[i];
                if (!para.SuccessHappened && para.ChangeHappened)
                {
                    if (para.ResetToInitialValues())
                        owningTextFrame.RefreshTextColumns();
                }
            }
        }

        private bool ParaIsInThisColumn(PAParagraph para)
        {
            for (var i = 1; i <= IdTextColumn.Paragraphs.Count; i++)
            {
                var otherPar = (Paragraph) IdTextColumn.Paragraphs.IDItem(i);
                if (Convert.ToString(para.Par.Index) == Convert.ToString(otherPar.Index))
                {
                    return true;
                }
            }
            return false;
        }

        private bool InsertionPointIsInThisColumn(InsertionPoint ip)
        {
            // The watched point comes from the column's last line, so the search runs from the
            // end.
            for (var i = IdTextColumn.InsertionPoints.Count; i >= 1; i--)
            {
                if (ip.Index == ((InsertionPoint) IdTextColumn.InsertionPoints.IDItem(i)).Index)
                    return true;
            }
            return false;
        }

        public void ResetToInitialValues()
        {
            foreach (var paragraph in paragraphs.ToArray())
            {
                if (paragraph.ResetToInitialValues())
                    owningTextFrame.RefreshTextColumns();
            }
        }
        /// <summary>
        /// The first paragraph is identified by comparing against the column's current first
        /// paragraph index, not by list position.
        /// </summary>
        public void ResetToDefaultValues(bool skipFirstPara)
        {
            foreach (var paragraph in paragraphs.ToArray())
            {
                if (skipFirstPara && (paragraph.Par.Index == ((Paragraph)IdTextColumn.Paragraphs.IDFirst()).Index))
                    continue;

                if (paragraph.ResetToDefaultValues())
                    owningTextFrame.RefreshTextColumns();
            }
        }

        /// <summary>
        /// Index 2 of InDesign geometric bounds is the bottom edge. The last baseline counts as at
        /// the bottom within a quarter of the default leading, e.g. 3 units for a leading of 12.
        /// </summary>
        public bool LastLineIsAtBottomOfTextFrame()
        {
            var bounds = owningTextFrame.IdTextFrame.IDGeometricBounds();
            var leading = owningTextFrame.ParentSbFrame.DefaultLeadingInRulerUnits;
            return MathUtilities.DoubleEquals(bounds[2], LaseBaseline, leading / 4.0);
        }

    }
}
