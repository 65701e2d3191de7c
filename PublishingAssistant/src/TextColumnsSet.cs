using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

using NetLoc;

using static InDesign.idSpanColumnTypeOptions;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
	{
	/// <summary>
	/// A set of PATextColumns that are linked by their SpanColumnType
	/// </summary>
	public class TextColumnsSet
		{
		#region members

		/// <summary>
		/// Column order matters: index 0 is the column that skipFirstPara applies to.
		/// </summary>
		private readonly List<PATextColumn> paTextColumns;

		private readonly PATextFrame owningTextFrame;

		/// <summary>
		/// Set after a failed body balance, so later calls return false at once. The last set in
		/// the body frame is never marked and is always retried.
		/// </summary>
		private bool balancedAttempted;

		private static int hashCounter;

		#endregion members
		#region constructor

		public TextColumnsSet(idSpanColumnTypeOptions spanColType, PATextFrame owningTextFrame)
			{
			this.paTextColumns = new List<PATextColumn>();

			SpanColumnType = spanColType;
			this.owningTextFrame = owningTextFrame;
			this.balancedAttempted = false;
			// This value is unique to each set.
			// IsLastTextColSetInBodyTextFrame identifies the set by this value.
			Hash = System.Threading.Interlocked.Increment(ref hashCounter);
			}

		#endregion constructor
		#region private properties

		/// <summary>
		/// Unique hash to distinguish this set from all others
		/// </summary>
		private int Hash { get; }

		#endregion private properties
		#region private methods

		/// <summary>
		/// Add a column to this set.
		/// </summary>
		/// <param name="tc"></param>
		public void Add(PATextColumn tc)
			{
			this.paTextColumns.Add(tc);
			}

		#endregion private methods
		#region public properties

		public idSpanColumnTypeOptions SpanColumnType { get; }

		/// <summary>
		/// Number of columns in this set
		/// </summary>
		public int Count => this.paTextColumns.Count;

		#endregion public properties
		#region public methods

		/// <summary>
		/// Return the PATextColumn object for the specified column, based on its order in the final array of
		/// columns representing the text frame.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public PATextColumn TextColumn(int index) => this.paTextColumns[index];

		private bool IsLastTextColSetInBodyTextFrame()
			{
			return this.owningTextFrame.Label == "body" && this.owningTextFrame.LastColSet.Hash == this.Hash;
			}

		/// <summary>
		/// Returns true if it is futile to try and balance columns because the text is
		/// too short for that.
		/// </summary>
		/// <returns></returns>
		private bool NothingToBalance()
			{
			// A single column always counts as nothing to balance. Two columns count as futile
			// only when both have fewer than two lines and at least one is blank. More than two
			// columns throws.
			if (this.paTextColumns.Count == 1)
				return true;

			if (this.paTextColumns.Count == 2)
				{
				var tcEven = this.paTextColumns[0];
				var tcOdd = this.paTextColumns[1];

				if (tcEven.IdTextColumn.Lines.Count < 2 && tcOdd.IdTextColumn.Lines.Count < 2)
					{
					if (string.IsNullOrWhiteSpace(tcEven.IdTextColumn.IDContents())
						|| string.IsNullOrWhiteSpace(tcOdd.IdTextColumn.IDContents()))
						{
						return true;
						}
					}

				return false;
				}

			string traceMsg = $@"The ""{this.owningTextFrame.Label}"" frame has more than two columns. Publishing Assistant cannot balance frames with more than two columns.";
			string msg = Localizer.Str("The \"{0}\" frame has more than two columns. Publishing Assistant cannot balance frames with more than two columns.");
			throw new InvalidPADataException(traceMsg, string.Format(msg, this.owningTextFrame.Label));
			}

		public void RemoveLastColumn()
			{
			this.paTextColumns.RemoveAt(this.paTextColumns.Count - 1);
			}

		/// <summary>
		/// Fiddle with the line depths of each column to achieve the same column depth for each
		/// </summary>
		/// <returns></returns>
		public bool BalanceCols(bool skipFirstPara)
			{
			var frameIsBody = this.owningTextFrame.Label == "body";

			// Returns true, meaning no failure, when balancing is switched off, not wanted for
			// this frame, futile, or already achieved.
			if (!PAGlobal.AppSettings.AutoColumnBalance
				|| !this.owningTextFrame.ParentSbFrame.ThisFrameGetsBalanced
				|| this.NothingToBalance()
				|| this.TextColsAreBalanced())
				{
				return true;
				}

			if (this.balancedAttempted && !this.IsLastTextColSetInBodyTextFrame())
				return false;

			// Body frames try shrinking and expanding in an order set by PreferShrinkFirst; other
			// frames only expand.
			if (frameIsBody)
				{
				if (PAGlobal.AppSettings.PreferShrinkFirst && this.BalanceColumnsByShrinking(skipFirstPara))
					return true;

				CancelUtilities.CheckCancel();

				if (this.BalanceColumnsByExpanding(skipFirstPara, false))
					return true;

				CancelUtilities.CheckCancel();

				if (!PAGlobal.AppSettings.PreferShrinkFirst && this.BalanceColumnsByShrinking(skipFirstPara))
					return true;

				this.balancedAttempted = !this.IsLastTextColSetInBodyTextFrame();
				}
			else if (this.BalanceColumnsByExpanding(skipFirstPara, true))
				{
				return true;
				}

			CancelUtilities.CheckCancel();

			return false;
			}

		/// <summary>
		/// Expands the shortest column one line at a time until the baselines match. If that fails,
		/// it tries the longest column, except in the last set of the body frame. On failure every
		/// column is reset to its initial values.
		/// </summary>
		private bool BalanceColumnsByExpanding(bool skipFirstPara, bool frameIsBody)
			{
			var first = this.ShortestColumn();

			while (true)
				{
				CancelUtilities.CheckCancel();

				if (first.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoExpand, true,
						(!frameIsBody && skipFirstPara && first.IdTextColumn.Index == this.paTextColumns[0].IdTextColumn.Index),
						(!frameIsBody), false, false))
					{
					// dump out as soon as the columns are balanced
					if (this.TextColsAreBalanced())
						{
						first.ResetUnchangedParas();
						return true;
						}
					else
						continue;
					}

				break;
				}

			first.ResetUnchangedParas();

			CancelUtilities.CheckCancel();

			if (!this.TextColsAreBalanced())
				{
				// try the other column
				PATextColumn second = this.LowestColumn();

				if (!this.IsLastTextColSetInBodyTextFrame())
					{
					while (true)
						{
						CancelUtilities.CheckCancel();

						if (second.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoExpand, true,
								(!frameIsBody && skipFirstPara && second.IdTextColumn.Index == this.paTextColumns[0].IdTextColumn.Index), frameIsBody,
								true, true))
							{
							if (this.TextColsAreBalanced())
								{
								second.ResetUnchangedParas();
								return true;
								}

							CancelUtilities.CheckCancel();

							// This second expand passes different flags from the attempt above,
							// and it is tried only after that attempt succeeded without balancing.
							if (second.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoExpand, true,
									(!frameIsBody && skipFirstPara && second.IdTextColumn.Index == this.paTextColumns[0].IdTextColumn.Index),
									frameIsBody, false, false))
								{
								if (!this.TextColsAreBalanced())
									continue;
								second.ResetUnchangedParas();
								return true;
								}
							break;
							}
						break;
						}
					second.ResetUnchangedParas();
					}
				}

			this.ResetToInitialValues();
			return false;
			}

		/// <summary>
		/// Shrinks each column in turn. Between columns, the previous column is reset unless
		/// sentinel kept its changes. Before returning false, every column is reset.
		/// </summary>
		private bool BalanceColumnsByShrinking(bool skipFirstPara)
			{
			// attempt to reduce the number of lines at the end of each column
			bool sentinel = false;
			bool firstColSearching = false;
			bool firstDebugged = false;
			PATextColumn prev = null;

			for (int i = 0; i < this.paTextColumns.Count; i++)
				{
				CancelUtilities.CheckCancel();

				if (i > 0 && !sentinel)
					prev?.ResetToInitialValues();

				PATextColumn tc = this.paTextColumns[i];
				prev = tc;
				sentinel = false;
				bool keepShrinking = true;

				while (keepShrinking)
					{
					CancelUtilities.CheckCancel();

					// In the last body set, when column 0 is not the shortest, column 1 is handled
					// first. Afterwards, setting i to -1 sends the loop back to column 0.
					if (!firstColSearching && i == 0 && this.IsLastTextColSetInBodyTextFrame() && tc.IdTextColumn.Index != this.ShortestColumn().IdTextColumn.Index)
						{
						firstColSearching = true;
						i++; // flip over to other EvenOdd colcount set
						tc = this.paTextColumns[i];
						continue;
						}

					if (i == 0)
						firstDebugged = true;

					keepShrinking = false;

					if ((i == 0 || tc.IdTextColumn.Index != this.ShortestColumn().IdTextColumn.Index
																|| (i > 0 && this.IsLastTextColSetInBodyTextFrame()))
						&& tc.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoShrink, true, i == 0 & skipFirstPara, false, true, true))
						{
						if (this.TextColsAreBalanced())
							{
							tc.ResetUnchangedParas();
							return true;
							}
						CancelUtilities.CheckCancel();

						//try non-dodge
						if (i == 0 && this.IsLastTextColSetInBodyTextFrame() && tc.LastLineIsAtBottomOfTextFrame())
							{
							sentinel = true;
							}
						else if (tc.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoShrink, true, i == 0 & skipFirstPara, false, false, true))
							{
							if (this.TextColsAreBalanced())
								{
								tc.ResetUnchangedParas();
								return true;
								}
							if (i == 0 && this.IsLastTextColSetInBodyTextFrame() && tc.LastLineIsAtBottomOfTextFrame())
								sentinel = true;
							else
								keepShrinking = true;
							}
						}
					}

				tc.ResetUnchangedParas();
				if (i == 1 && firstColSearching && !firstDebugged)
					{
					i = -1;
					}
				if (!sentinel)
					{
					if (!this.IsLastTextColSetInBodyTextFrame() || !tc.LastLineIsAtBottomOfTextFrame())
						tc.ResetToInitialValues();
					}
				}

			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				prev = this.paTextColumns[i];
				prev.ResetToInitialValues();
				}

			return false;
			}

		/// <summary>
		/// resets all its TextColumns to initial values.
		/// </summary>
		public void ResetToInitialValues()
			{
			foreach (PATextColumn tc in this.paTextColumns.ToArray())
				{
				tc.ResetToInitialValues();
				}
			}

		/// <summary>
		/// resets all its text columns to default values
		/// </summary>
		public void ResetToDefaultValues(bool skipFirstPara)
			{
			foreach (PATextColumn tc in this.paTextColumns.ToArray())
				{
				if (skipFirstPara && tc.IdTextColumn.Index == this.paTextColumns[0].IdTextColumn.Index)
					{
					tc.ResetToDefaultValues(true);
					}
				else
					{
					tc.ResetToDefaultValues(false);
					}
				}
			}

		/// <summary>
		/// Finds the PATextColumn in this set that matches an InDesign.TextColumn
		/// </summary>
		/// <param name="idtc">InDesign.TextColumn Object</param>
		/// <returns>The matching PATextColumn, or null if there is none</returns>
		public PATextColumn GetTextColumnByIdTextCol(TextColumn idtc)
			{
			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				if (idtc.Index == this.paTextColumns[i].IdTextColumn.Index)
					{
					return this.paTextColumns[i];
					}
				}

			return null;
			}

		/// <summary>
		/// Determine whether the last baselines of the columns are within 2 points of each other
		/// </summary>
		/// <returns></returns>
		public bool TextColsAreBalanced()
			{
			double neighborBaseline = 0;
			bool first = true;

			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				PATextColumn tc = this.paTextColumns[i];

				// The tolerance is 2 points converted to ruler units. An empty set or a single
				// column counts as balanced.
				if (!first && !MathUtilities.DoubleEquals(tc.LaseBaseline, neighborBaseline,
					UnitUtilities.ConvertUnits(2, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, this.MyParentIdDoc())))
					{
					return false;
					}

				neighborBaseline = tc.LaseBaseline;
				first = false;
				}

			return true;
			}

		private Document MyParentIdDoc()
			{
			return this.owningTextFrame.IdDoc;
			}

		/// <summary>
		/// Return the longest TextColumn
		/// </summary>
		/// <returns></returns>
		private PATextColumn LowestColumn()
			{
			// Despite its name, this returns the column with the greatest last baseline. It
			// returns null when the set is empty, and on ties the earlier column is kept.
			PATextColumn longest = null;

			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				PATextColumn tc = this.paTextColumns[i];

				if (longest == null || longest.LaseBaseline < tc.LaseBaseline)
					{
					longest = tc;
					}
				}

			return longest;
			}

		/// <summary>
		/// Return the shortest TextColumn
		/// </summary>
		/// <returns></returns>
		private PATextColumn ShortestColumn()
			{
			PATextColumn shortest = null;

			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				PATextColumn tc = this.paTextColumns[i];

				if (shortest == null || shortest.LaseBaseline > tc.LaseBaseline)
					{
					shortest = tc;
					}
				}

			return shortest;
			}

		public void RefreshParasInTextColumns()
			{
			for (int i = 0; i <= this.paTextColumns.Count - 1; i++)
				{
				this.paTextColumns[i].RefreshParas();
				}
			}

		/// <summary>
		/// Retrieves the first FirstPara of this textcolumn
		/// </summary>
		/// <returns></returns>
		public PAParagraph FirstPara()
			{
			// This is only an assert; indexing still throws when the set is empty.
			Trace.Assert(this.paTextColumns.Count > 0, @"ClsTextColumnsSet 353");
			return this.paTextColumns[0].FirstPara;
			}

		#endregion public methods
		}
	}
