using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using InDesign;
using JetBrains.Annotations;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>Class that represents a set of text columns with the same width.</summary>
	public class TextColumnsSet
	{
		/// <summary>The text columns that belong to this set</summary>
		private readonly List<PATextColumn> paTextColumns;
		/// <summary>The text frame that owns this colmnset</summary>
		private readonly PATextFrame owningTextFrame;
		/// <summary>
		/// Set once a balance attempt on the body frame has failed. Later calls then give up at
		/// once, unless this is the last column set of the body frame.
		/// </summary>
		private bool balancedAttempted;

		/// <summary>
		/// Constructor
		/// </summary>
		public TextColumnsSet(idSpanColumnTypeOptions spanColType, PATextFrame owningTextFrame)
		{
			paTextColumns = new List<PATextColumn>();
			SpanColumnType = spanColType;
			this.owningTextFrame = owningTextFrame;
			balancedAttempted = false;
			// A unique value identifies this set, so IsLastTextColSetInBodyTextFrame can tell
			// whether LastColSet is this very set.
			Hash = System.Threading.Interlocked.Increment(ref nextHash);
		}

		private static int nextHash;

		private int Hash { get; }

		/// <summary>
		/// Add
		/// </summary>
		/// <param name="tc"></param>
		public void Add(PATextColumn tc)
		{
			paTextColumns.Add(tc);
		}

		/// <summary>
		/// The type of spanning done by this column set
		/// </summary>
		public idSpanColumnTypeOptions SpanColumnType { get; }

		/// <summary>
		/// Count
		/// </summary>
		public int Count => paTextColumns.Count;

		/// <summary>Gets the text column at the given index</summary>
		public PATextColumn TextColumn(int index)
		{
			return paTextColumns[index];
		}

		/// <summary>
		/// Determines if we're in the last tc set of the body text frame
		/// </summary>
		private bool IsLastTextColSetInBodyTextFrame()
		{
			return owningTextFrame.Label == "body" && owningTextFrame.LastColSet.Hash == Hash;
		}

		private bool NothingToBalance()
		{
			// A single column is always treated as balanced.
			if (paTextColumns.Count == 1)
				return true;

			if (paTextColumns.Count == 2)
			{
				PATextColumn tc1 = paTextColumns[0];
				PATextColumn tc2 = paTextColumns[1];
				// Two columns of at most one line each, with one of them blank, cannot be balanced
				// any further.
				if (tc1.IdTextColumn.Lines.Count < 2 && tc2.IdTextColumn.Lines.Count < 2)
				{
					if (string.IsNullOrWhiteSpace(tc1.IdTextColumn.IDContents()) ||
						string.IsNullOrWhiteSpace(tc2.IdTextColumn.IDContents()))
					{
						return true;
					}
				}

				return false;
			}

			// Balancing supports only one or two columns. Three or more always throws.
			string engMsg = $"The \"{owningTextFrame.Label}\" frame has more than two columns. Publishing Assistant cannot balance frames with more than two columns.";
			string locMsg = string.Format(Localizer.Str("The \"{0}\" frame has more than two columns. Publishing Assistant cannot balance frames with more than two columns."), owningTextFrame.Label);
			throw new InvalidPADataException(engMsg, locMsg);
		}

		/// <summary>Removes the last text column from this set</summary>
		public void RemoveLastColumn()
		{
			paTextColumns.RemoveAt(paTextColumns.Count - 1);
		}

		/// <summary>
		/// Determines if this is the last text column set in the scripture text frame (of a
		/// page) and if so, tries to balance it.
		/// </summary>
		/// <param name="skipFirstPara">The first column may contain a single paragraph that goes
		/// beyond the bottom of the frame by up to a few lines (through the gutter). If that is
		/// shrinked, it makes more lines available as empty space at the bottom of the frame when
		/// what we are looking for is a shorter paragraph that ends within the frame.</param>
		public bool BalanceCols(bool skipFirstPara)
		{
			bool frameIsBody = owningTextFrame.Label == "body";

			if (!PAGlobal.AppSettings.AutoColumnBalance ||
				!owningTextFrame.ParentSbFrame.ThisFrameGetsBalanced ||
				NothingToBalance() || TextColsAreBalanced())
			{
				return true;
			}

			// Don't try to adjust (already been tried and column is not last one)
			if (balancedAttempted && !IsLastTextColSetInBodyTextFrame())
				return false;

			if (frameIsBody)
			{
				// Try shrinking first.
				if (PAGlobal.AppSettings.PreferShrinkFirst)
				{
					if (BalanceColumnsByShrinking(skipFirstPara))
						return true;
				}

				PAGlobal.CheckCancel();

				// Expanding is accomplished by adding lines of content to columns until there
				// is a fit or the columns cease to be able to accept more lines.
				if (BalanceColumnsByExpanding(skipFirstPara, false))
					return true;

				PAGlobal.CheckCancel();

				if (!PAGlobal.AppSettings.PreferShrinkFirst)
				{
					if (BalanceColumnsByShrinking(skipFirstPara))
						return true;
				}
				// The flag is not set on the last column set of the body, so that set is tried
				// again on the next call.
				balancedAttempted = !IsLastTextColSetInBodyTextFrame();
			}
			else
			{
				if (BalanceColumnsByExpanding(skipFirstPara, true))
					return true;
			}

			PAGlobal.CheckCancel();
			return false;
		}

		/// <summary>
		/// Adds lines to columns until either they fit or all the lines are used
		/// </summary>
		/// <param name="skipFirstPara">TRUE to not shrink/expand the first para in the text frame on the first page</param>
		/// <param name="frameIsBody">TRUE if this is the body text frame, FALSE if it is intro</param>
		private bool BalanceColumnsByExpanding(bool skipFirstPara, bool frameIsBody)
		{
			PATextColumn tc = ShortestColumn();
			while (true)
			{
				PAGlobal.CheckCancel();
				if (tc.ShrinkOrExpandOneLine(
					PATextColumn.ShrinkOrExpandAction.DoExpand,
					true,
					!frameIsBody & skipFirstPara && tc.IdTextColumn.Index == paTextColumns[0].IdTextColumn.Index, !frameIsBody, false, false))
				{
					if (TextColsAreBalanced())
					{
						tc.ResetUnchangedParas();
						return true;
					}
				}
				else
					break;
			}
			tc.ResetUnchangedParas();

			PAGlobal.CheckCancel();

			if (!TextColsAreBalanced())
			{
				// Expanding the shortest column did not balance the set, so the lowest column is
				// expanded instead.
				PATextColumn notShortestCol = LowestColumn();

				// Only expand the lowest column if this is not the last column set of the body frame
				if (!IsLastTextColSetInBodyTextFrame())
				{
					while (true)
					{
						PAGlobal.CheckCancel();
						if (!notShortestCol.ShrinkOrExpandOneLine(
							PATextColumn.ShrinkOrExpandAction.DoExpand,
							true,
							!frameIsBody & skipFirstPara && notShortestCol.IdTextColumn.Index ==
							paTextColumns[0].IdTextColumn.Index, frameIsBody, true, true))
						{
							break;
						}

						// Then we're done, unless ...
						if (TextColsAreBalanced())
						{
							notShortestCol.ResetUnchangedParas();
							return true;
						}

						// The last column's last line is changed, so let's balance it.
						PAGlobal.CheckCancel();
						if (notShortestCol.ShrinkOrExpandOneLine(
							PATextColumn.ShrinkOrExpandAction.DoExpand,
							true,
							!frameIsBody & skipFirstPara && notShortestCol.IdTextColumn.Index == paTextColumns[0].IdTextColumn.Index,
							frameIsBody, false, false))
						{
							if (TextColsAreBalanced())
							{
								notShortestCol.ResetUnchangedParas();
								return true;
							}
						}
						else
							break;
					}

					notShortestCol.ResetUnchangedParas();
				}
			}

			// Each failed attempt restores all columns, so a failed pass never leaves partial
			// changes behind.
			ResetToInitialValues();
			return false;
		}

		/// <summary>
		/// Reduces number of lines in columns until either the first column fits or no more
		/// lines can be removed.
		/// </summary>
		/// <param name="skipFirstPara">on the first page, the first paragraph in the body can
		/// run under the bottom margin. This makes the bottom blank because of the hypenation zone,
		/// so we need a way to tell ShrinkOrExpandOneLine to delentype the first paragraph.
		/// In this case pass true.
		/// </param>
		/// <returns>true if balanced</returns>
		/// ------------------------------------------------------------------------------------
		private bool BalanceColumnsByShrinking(bool skipFirstPara)
		{
			bool blnDone = false;
			bool blnBlankFixedTried = false;
			bool blnFirstTried = false;
			PATextColumn tColumn = null;
			for (int i = 0; i < paTextColumns.Count; i++)
			{
				PAGlobal.CheckCancel();
				// Before moving to the next column, the previous one is restored unless it stopped
				// filled to the bottom.
				if (i > 0 & !blnDone)
					tColumn?.ResetToInitialValues();

				tColumn = paTextColumns[i];
				blnDone = false;

				for (; ; )
				{

					PAGlobal.CheckCancel();
					/*
					** PA-899 Sometimes, especially with the Bible backgrounder style, the columns
					** can't be balanced without creating a page that ends in the middle of the
					** second column. This is against our own style for backmatter, so we give up.
					*/
					if (!blnBlankFixedTried && i == 0 && IsLastTextColSetInBodyTextFrame() &&
						tColumn.IdTextColumn.Index != ShortestColumn().IdTextColumn.Index)
					{
						blnBlankFixedTried = true;
						i++;
						tColumn = paTextColumns[i];
						continue;
					}

					if (i == 0)
						blnFirstTried = true;

					// The shortest column is never shrunk, except the second column on the last
					// body set.
					if ((i != 0 && tColumn.IdTextColumn.Index == ShortestColumn().IdTextColumn.Index &&
						 (i <= 0 || !IsLastTextColSetInBodyTextFrame())) || // Semi-Fix for PA-899
						!tColumn.ShrinkOrExpandOneLine(
						PATextColumn.ShrinkOrExpandAction.DoShrink,
						true,
						i == 0 & skipFirstPara, false, true, true))
					{
						break;
					}

					if (TextColsAreBalanced())
					{
						tColumn.ResetUnchangedParas();
						return true;
					}

					PAGlobal.CheckCancel();

					if (i == 0 && IsLastTextColSetInBodyTextFrame() && tColumn.LastLineIsAtBottomOfTextFrame())
					{
						blnDone = true;
						break;
					}

					// Each pass shrinks twice with different flags, and checks the balance after
					// each shrink.
					if (!tColumn.ShrinkOrExpandOneLine(
						PATextColumn.ShrinkOrExpandAction.DoShrink,
						true,
						i == 0 & skipFirstPara, false, false, true))
					{
						break;
					}

					// Lets the UI repaint and handle cancel requests during the long balancing
					// loop.
					Application.DoEvents();
					if (TextColsAreBalanced())
					{
						tColumn.ResetUnchangedParas();
						return true;
					}

					if (i == 0 && IsLastTextColSetInBodyTextFrame() && tColumn.LastLineIsAtBottomOfTextFrame())
					{
						// Stop processing text column if it ends up completely filled at bottom of frame.
						blnDone = true;
						break;
					}
				}

				tColumn.ResetUnchangedParas();
				Application.DoEvents();
				// If column 0 was skipped at first, i is set to -1 so the outer loop comes back to
				// column 0 after column 1.
				if (i == 1 && blnBlankFixedTried & !blnFirstTried)
					i = -1;

				if (!blnDone)
				{
					/*
					** PA-899 The column is reset unless it is the last column set of the body
					** frame and ends up completely filled at the bottom of the frame.
					*/
					if (!IsLastTextColSetInBodyTextFrame() || !tColumn.LastLineIsAtBottomOfTextFrame())
						tColumn.ResetToInitialValues();
				}
			}

			// Nothing balanced, so every column is restored, including one that stopped filled to
			// the bottom.
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
			{
				tColumn = paTextColumns[i];
				tColumn.ResetToInitialValues();
				Application.DoEvents();
			}
			return false;
		}

		/// <summary>
		/// Resets the vertical offsets
		/// </summary>
		public void ResetToInitialValues()
		{
			foreach (var tc in paTextColumns.ToArray())
			{
				tc.ResetToInitialValues();
			}
		}

		/// <summary>
		/// Resets the vertical offsets
		/// </summary>
		/// <param name="skipFirstPara">True to not reset the first paragraph (body frame first page)</param>
		public void ResetToDefaultValues(bool skipFirstPara)
		{
			foreach (var tc in paTextColumns.ToArray())
			{
				tc.ResetToDefaultValues(skipFirstPara && tc.IdTextColumn.Index == paTextColumns[0].IdTextColumn.Index);
			}
		}

		/// <summary>Gets the pa text column by the id text column.</summary>
		public PATextColumn GetTextColumnByIdTextCol(TextColumn idtc)
		{
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
			{
				if (idtc.Index == paTextColumns[i].IdTextColumn.Index)
					return paTextColumns[i];
			}
			return null;
		}

		/// <summary>Determines whether the columns are balanced.</summary>
		public bool TextColsAreBalanced()
		{
			double dPrevVertOffset = 0;
			bool blnFirst = true;
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
			{
				PATextColumn tc = paTextColumns[i];
				// Columns count as balanced when each last baseline lies within 2 points, in ruler
				// units, of the one before it.
				if (!blnFirst && !tc.LaseBaseline.DoubleEquals(dPrevVertOffset,
					UnitUtilities.ConvertUnits(2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, MyParentIdDoc())))
				{
					return false;
				}
				dPrevVertOffset = tc.LaseBaseline;
				blnFirst = false;
			}
			return true;
		}

		/// <summary>Gets the id doc that is this frame's parent.</summary>
		private Document MyParentIdDoc()
		{
			return owningTextFrame.IdDoc;
		}

		/// <summary>Returns the PA text column whose last line is lowest on the page</summary>
		private PATextColumn LowestColumn()
		{
			PATextColumn tcLowest = null;
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
			{
				PATextColumn tc = paTextColumns[i];
				if (tcLowest == null || tcLowest.LaseBaseline < tc.LaseBaseline)
					tcLowest = tc;
			}
			return tcLowest;
		}

		/// <summary>Returns the PA text column whose last line is highest on the page</summary>
		private PATextColumn ShortestColumn()
		{
			PATextColumn tcShotest = null;
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
			{
				PATextColumn tc = paTextColumns[i];
				if (tcShotest == null || tcShotest.LaseBaseline > tc.LaseBaseline)
					tcShotest = tc;
			}
			return tcShotest;
		}

		/// <summary>Refreshes the paragraphs in all text columns</summary>
		public void RefreshParasInTextColumns()
		{
			for (int i = 0; i <= paTextColumns.Count - 1; i++)
				paTextColumns[i].RefreshParas();
		}

		/// <summary>Gets the first paragraph of the first text column</summary>
		[MustUseReturnValue]
		public PAParagraph FirstPara()
		{
			// Callers must add at least one column before asking for the first paragraph.
			Trace.Assert(paTextColumns.Count > 0, "ClsTextColumnsSet 353");
			return paTextColumns[0].FirstPara;
		}
	}
}
