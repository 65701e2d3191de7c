using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	// class to manage and record changes made inside the textframe
	//  a textframe may have more than one column
	public class PATextColumn
	{
		public enum ShrinkOrExpandAction
		{
			DoShrink = 1,
			DoExpand = 2
		}

		public PATextColumn(TextColumn tc, AdjustmentProperties adjProps, PATextFrame owningTextFrame)
		{
			IdTextColumn = tc;
			adjustmentProperties = adjProps;
			this.owningTextFrame = owningTextFrame; // keep a reference for refreshing, is not 'one-to-many'
			InitParas();
		}
		public double LaseBaseline
		{
			get
			{
				return IDUtilities.GetBaseline(IdTextColumn.Lines.IDLast());
			}
		}

		public TextColumn IdTextColumn { get; set; }
		private readonly AdjustmentProperties adjustmentProperties;

		private List<PAParagraph> paragraphs = new List<PAParagraph>();
		private readonly PATextFrame owningTextFrame;
		/// <summary>
		/// Throws if the column holds no tracked paragraphs.
		/// </summary>
		public PAParagraph FirstPara { get { return paragraphs[0]; } }

		private void InitParas()
		{
			paragraphs = new List<PAParagraph>();
			for (var pLocal = 1; pLocal <= IdTextColumn.Paragraphs.Count; pLocal++)
			{
				Application.DoEvents();
				var para = owningTextFrame.Para(IdTextColumn.Paragraphs.IDItem(pLocal).Index);
				if (para != null)
				{
					paragraphs.Add(para);
				}
			}
		}

		public void RefreshParas()
		{
			// is CHEAP for identical paragraphs
			// EXPENSIVE when deleting para1-2k_para
			if (paragraphs.Count == IdTextColumn.Paragraphs.Count)
			{
				// Equal count plus matching first and last paragraph indices is taken as an
				// unchanged column; a change only in the middle is not detected here.
				if (paragraphs.First().Par.Index == IdTextColumn.Paragraphs.IDFirst().Index
					&& paragraphs.Last().Par.Index == IdTextColumn.Paragraphs.IDLast().Index)
				{
					// then attributes are same and no point in regenerating
					return;
				}
			}


			var oldParas = paragraphs;
			paragraphs = new List<PAParagraph>();
			for (var pLocal = 1; pLocal <= IdTextColumn.Paragraphs.Count; pLocal++)
			{
				var idParagraph = IdTextColumn.Paragraphs.IDItem(pLocal);
				// Existing PAParagraph objects are reused by paragraph index so their recorded
				// initial values survive the refresh.
				var newPaParagraph = oldParas.FirstOrDefault(para => para.Par.Index == idParagraph.Index);
				if (newPaParagraph == null)
				{
					// para has been reassigned to this column, catch the case where it exists already in the owning textframe first.
					newPaParagraph = owningTextFrame.Para(idParagraph.Index) ??
						new PAParagraph(idParagraph, adjustmentProperties);
					paragraphs.Add(newPaParagraph);
				}
				else
				{
					// copy the current data
					paragraphs.Add(newPaParagraph);
					oldParas.Remove(newPaParagraph);
				}
			}
			var itemsRemoved = false;
			// what's left over in old paras are not members of the textcolumns
			foreach (var para in oldParas)
			{
				// Paragraphs that left this column are returned to their initial values before the
				// frame rebuilds its columns.
				para.ResetToInitialValues();
				itemsRemoved = true;
			}

			// just a simple check to do some bookkeeping with our own data structures, namely col and frame
			if (itemsRemoved)
			{
				owningTextFrame.RefreshTextColumns();
			}
		}

		public bool IsParaInCol(PAParagraph p)
		{
			return paragraphs.Exists(paragraph => paragraph.Par.Index == p.Par.Index);
		}

		public bool ShrinkOrExpandOneLine(ShrinkOrExpandAction action, bool onlyOneLine, bool skipFirstPara, bool failAndUndoIfOverflow = true, bool skipLastLineComparison = false, bool skipSingleLineParas = true)
		{
			var result = false;
			// Captured before any change so a moved last line can be detected after a column
			// refresh.
			var origLastLineBaseLine = LaseBaseline;
			var rollback = false;
			InsertionPoint lastInsertionPoint = null;
			// With skipSingleLineParas, paragraphs of one line or fewer are left alone; otherwise
			// only empty paragraphs are skipped.
			var SkipLines = skipSingleLineParas ? 1 : 0;
			// With the frame already overflowing before any change, undo-on-overflow would undo
			// edits this method never made, so it is switched off for this call.
			if (failAndUndoIfOverflow && owningTextFrame.OverFlows)
			{
				// if we're already overflowing, don't expect sensible results
				failAndUndoIfOverflow = false;
			}

			// The marker is taken before any change; the loops below detect success by the marker
			// moving out of the column (expand) or off the last line (shrink).
			if (action == ShrinkOrExpandAction.DoExpand)
			{
				// from the end of column you can only 'see' the correct first-n lines
				// compare m from the first inspt of column, n from last. When they have changed
				// that's indicative that increasing the leading has had effect
				lastInsertionPoint = IdTextColumn.Lines.IDLast().InsertionPoints.IDFirst();
			}
			else if (action == ShrinkOrExpandAction.DoShrink)
			{
				// if we're shrinking, push the loops as far onward as possible
				// skipping page-numbers, and more importantly, text preceeding
				// page numbers, and expecting that the text won't change
				// if the deletion did not occur on that line
				lastInsertionPoint = IdTextColumn.Lines.IDLast().InsertionPoints.IDLast();
			}
			var doc = (Document)IdTextColumn.ParentStory.Parent;

			// loop until we've successfully expanded this column by one line, or we've tried everything
			// IF we've been told to we also give up if the result has resulted in not shrinking the last-line
			// we also give up if we're left overflowing the text frame
			while ((!result) && (!rollback))
			{
				// Each pass starts pessimistic; any paragraph that changes spacing without meeting
				// an exit condition clears this, so the outer loop ends only after a full pass in
				// which no exit condition was met and the last paragraph examined changed nothing.
				rollback = true; // once per outer while loop, assume nothing is possible
				// Walks from the last paragraph backwards, so later paragraphs are adjusted first
				// and the first paragraph last.
				for (var i = paragraphs.Count - 1; i >= 0; i--)
				{
					PAGlobal.CheckCancel();
					if (i == 0 && skipFirstPara)
					{
						//  do not make the first paragraph larger
						continue;
					}
					// cheap check
					var paParagraph = paragraphs[i];
					if (!ParaIsInThisColumn(paParagraph))
					{
						continue;
					}
					// Lines.Count is read live, so it reflects edits made earlier in this pass.
					if (paParagraph.Par.Lines.Count <= SkipLines)
					{
						// do not shrink or expand single line paras when we're told to skip them
						continue;
					}
					ResizeResult resizeResult;
					if (action == ShrinkOrExpandAction.DoShrink)
					{
						resizeResult = paParagraph.ShrinkOnce();
					}
					else
					{
						resizeResult = paParagraph.ExpandOneIncrement();
					}
					// The overflow check runs before the SpacingChanged check, so an overflow is
					// undone even when this paragraph reported no spacing change; Undo repeats
					// until the frame stops overflowing, which can step back past more than this
					// one edit.
					if (failAndUndoIfOverflow && owningTextFrame.OverFlows)
					{
						while (owningTextFrame.OverFlows)
						{
							doc.Undo();
							owningTextFrame.WaitForFrameToSettle();
						}
						owningTextFrame.RefreshTextColumns();
						return false; // caller should tell us to quit if we're overflowing and we're not allowed to fix
					}
					if (!resizeResult.SpacingChanged)
					{
						// try different paragraph
						continue;
					}
					// make sure collection enumeration is pristine
					owningTextFrame.RefreshTextColumns();
					if (onlyOneLine && resizeResult.LinesChanged)
					{
						// refreshing textcols should have reset last line-baseline calc
						if (skipLastLineComparison
							|| !MathUtilities.PrettyDarnClose(origLastLineBaseLine, this.LaseBaseline))
						{
							// the last line has changed
							result = true;
							break;
						}
					}
					if (action == ShrinkOrExpandAction.DoExpand && !InsertionPointIsInThisColumn(lastInsertionPoint))
					{
						// Expanding pushed the first insertion point of the former last line into
						// the next column, so the column gained a line.
						result = true; // this needs to be true, even though we are told to fail
						break;
					}

					if (action == ShrinkOrExpandAction.DoShrink && !InsertionPointIsInLine(lastInsertionPoint, IdTextColumn.Lines.IDLast()))
					{
						// Shrinking pulled text up so the former last insertion point is no longer
						// on the last line.
						result = true; // this needs to be true, even though we are told to fail
						break;
					}
					rollback = false;
				}
				// try to rollback, or fail
			}
			return result;
		}

		private static bool InsertionPointIsInLine(InsertionPoint ip, Line line)
		{
			for (int i = 1; i <= line.InsertionPoints.Count; i++)
			{
				if (line.InsertionPoints.IDItem(i).Index == ip.Index)
				{
					return true;
				}
			}
			return false;
		}

		public void ResetUnchangedParas()
		{
			for (var pIndex = paragraphs.Count - 1; pIndex >= 0; pIndex--)
			{
				// paragraphs are in the same order as the textcolumn
				PAGlobal.CheckCancel();
				var idParagraph = paragraphs[pIndex];
				// Paragraphs whose change was kept are excluded; only attempted but unkept changes
				// are reset.
				if (idParagraph.SuccessHappened)
				{
					// do not undo things that we've applied
					continue;
				}
				if (idParagraph.ChangeHappened)
				{
					var changeHappened = idParagraph.ResetToInitialValues();
					if (changeHappened)
					{
						owningTextFrame.RefreshTextColumns();
						//IDParagraph wasn't pristine. may have some leftover edits done
						//by the constructor calls. Reset it to our initial values.
					}
				}
			}
		}

		private bool ParaIsInThisColumn(PAParagraph para)
		{
			for (var paraLocal = 1; paraLocal <= IdTextColumn.Paragraphs.Count; paraLocal++)
			{
				// paragraphs are in the same order as the textcolumn
				var paragraph = IdTextColumn.Paragraphs.IDItem(paraLocal);
				// Indices are compared as strings, so two indices match only when their text forms
				// are equal.
				if (Convert.ToString(para.Par.Index) == Convert.ToString(paragraph.Index))
				{
					return true;
				}
			}
			return false;
		}

		private bool InsertionPointIsInThisColumn(InsertionPoint ip)
		{
			// Searches from the end because the marker is normally near the column's end.
			for (var pLocal = IdTextColumn.InsertionPoints.Count; pLocal >= 1; pLocal--)
			{
				if (ip.Index == IdTextColumn.InsertionPoints.IDItem(pLocal).Index)
				{
					return true;
				}
			}
			return false;
		}

		public void ResetToInitialValues()
		{
			// Iterates a copy because RefreshTextColumns may cause this list to be replaced while
			// resetting.
			foreach (var pLocal in paragraphs.ToArray())
			{
				if (pLocal.ResetToInitialValues())
				{
					owningTextFrame.RefreshTextColumns();
				}
			}
		}
		public void ResetToDefaultValues(bool skipFirstPara)
		{
			foreach (var pLocal in paragraphs.ToArray())
			{
				// The first paragraph is identified by its index in the live column, not by
				// position in the cached list.
				if (skipFirstPara && pLocal.Par.Index == IdTextColumn.Paragraphs.IDFirst().Index)
				{
					continue;
				}
				if (pLocal.ResetToDefaultValues())
				{
					owningTextFrame.RefreshTextColumns();
				}
			}
		}
		public bool LastLineIsAtBottomOfTextFrame()
		{
			var tfBounds = owningTextFrame.IdTextFrame.IDGeometricBounds();
			var lsDefault = owningTextFrame.ParentSbFrame.DefaultLeadingInRulerUnits;
			// default leading might be a reasonable measure of fudge-factor
			return tfBounds[2].DoubleEquals(LaseBaseline, lsDefault / 4);
		}
	}
}
