#define TRACE
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	public class PATextFrame
	{
		#region Private Variables

		private List<TextColumnsSet> textColumnSets;
		private readonly AdjustmentProperties adjustmentProperties;
		private SpannedPara firstSpannedParagraph; // Might be null
		private int textColumnsCount;
		private bool ignoreRefresh;
		private bool firstParagraphContainsNotes;
		private readonly IDocPreferences docPreferences;
		private ISBPage previousSBPage;
		private readonly ISBPage parentSBPage;
		private readonly bool createAsPreviousPage;
		private List<PAParagraph> paragraphs;
		private bool frameTypeIsRefreshable;
		private List<ISBFrame> framesGluedToMeAsExistingFrame;
		#endregion
		#region Constructors

		public PATextFrame(IDTextFrame tf, AdjustmentProperties adjProps, Document idDoc, 
			IDocPreferences docPrefs, ISBPage parentSbPage, bool createAsPrevPage, ISBFrame parentSbFrame)
		{
			parentSBPage = parentSbPage;
			ParentSbFrame = parentSbFrame;
			IdTextFrame = tf;
			adjustmentProperties = adjProps;
			IdDoc = idDoc;
			this.docPreferences = docPrefs;
			createAsPreviousPage = createAsPrevPage;
			Init();
		}

		public void SetFramesGluedToMeAsExisting(List<ISBFrame> framesGluedToMeAsExistingFrame)
		{
			this.framesGluedToMeAsExistingFrame = framesGluedToMeAsExistingFrame;
		}
		#endregion

		#region Properties
		public Document IdDoc { get; }
		public IDTextFrame IdTextFrame { get; }
		public ISBFrame ParentSbFrame { get; }
		public string Label => IdTextFrame.Label;
		public bool OverFlows => IdTextFrame.Overflows;

        public TextColumnsSet LastColSet => textColumnSets[textColumnSets.Count - 1];

        private InDesign.Line LastIdLine => IdTextFrame.Lines.IDLast();

		#endregion

		#region Public Methods

		/// <summary>
		/// find the paragraph with the given index
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public PAParagraph Para(int index)
		{
			return paragraphs.FirstOrDefault(p => p.Par.Index == index);
		}

		/// <summary>
		/// Return true if the first paragraph has been spanned
		/// </summary>
		/// <returns></returns>
		private bool FirstParaSpansCol()
		{
			if (IdTextFrame.Label != "body")
				return false;
			if (!paragraphs.Any())
				return false;
			// A first line containing only this marker character counts as an empty one-word
			// paragraph, so it is not treated as spanning.
			if (paragraphs[0].Par.Lines.IDFirst().IDContents() == "\u0016") // marker that this is an empty paragraph wuth one word
				return false;
			// A spanned first paragraph does not start on the frame's first line, because its
			// first line belongs to the previous page.
			return paragraphs[0].Par.Lines.IDFirst().Index != IdTextFrame.Lines.IDFirst().Index;
		}

		/// <summary>
		/// Do this initialization after the ColumnSets and Paragraph arrays are set up.
		/// </summary>
		public void Init()
		{
			// only important textframes
			if (IdTextFrame.TextFramePreferences.TextColumnCount == 1 && Label != "body")
			{
				paragraphs = new List<PAParagraph>();
				textColumnsCount = 0;
				textColumnSets = new List<TextColumnsSet>();
				frameTypeIsRefreshable = false;
				return;
			}
			frameTypeIsRefreshable = ParentSbFrame.ThisFrameGetsBalanced && PAGlobal.AppSettings.AutoColumnBalance;

			#region set up paragraphs
			paragraphs = new List<PAParagraph>();
			for (var j = 1; j <= IdTextFrame.Paragraphs.Count; j++)
			{
				var par = new PAParagraph(IdTextFrame.Paragraphs.IDItem(j), adjustmentProperties);
				paragraphs.Add(par);
			}
			#endregion

			#region Check for SpannedParagraph if this is a body frame
			if (!createAsPreviousPage && IdTextFrame.Label == "body")
			{
				if (FirstParaSpansCol() && IdTextFrame.IDContents() != "")
				{
					firstSpannedParagraph = new SpannedPara(paragraphs[0], IdDoc);
					firstParagraphContainsNotes = (ParaContainsNotes(paragraphs[0].Par) || docPreferences.HeaderIncludeVerseNumber);
					// If the first paragraph of this spanned frame is not on the same page as the spanned paragraph,
					// create a PreviousSBPage object, so we know where to put the Header.
					if (parentSBPage != null && parentSBPage.Page.Name != IdDoc.Pages.IDFirst().Name)
					{
						previousSBPage = YYYUtilities.CreateSBPage();
						previousSBPage.InitSbClass(IdDoc, IdDoc.Pages.IDPrevious(parentSBPage.Page), docPreferences, parentSBPage.SBPageDefs,
							adjustmentProperties, parentSBPage.Scr, parentSBPage.ParentSbDoc, parentSBPage.CommonDoc, true);
					}
				}
			}
			#endregion

			#region Create ColumnSets
			textColumnsCount = IdTextFrame.TextColumns.Count;
			// create containers for text columns which will have the same span type and insertion positions
			textColumnSets = new List<TextColumnsSet>();
			var i = 1;
			// AddLikeColumnsToANewColumnSet advances i past every column it groups, so each column
			// lands in exactly one set.
			while (i <= textColumnsCount)
			{
				// this call will up-date the index i to the new text column after creating a TextColumnsSet
				var tsa = AddLikeColumnsToANewColumnSet(IdTextFrame.TextColumns, ref i);
				if (tsa != null)
					textColumnSets.Add(tsa);
			}
			#endregion
		}

		private bool ParaContainsNotes(InDesign.Paragraph p)
		{
			if (p.IDContents().Length == 0)
				return false;
			var l = IDUtilities.MyInDesignSearchForTextStyleRanges(p, "noteText", IdDoc);
			return l.Count > 0;
		}

		public void WaitForFrameToSettle()
		{
			IDUtilities.WaitForFrameToSettle(IdTextFrame);
		}

		/// <summary>
		/// Finds all textcolumns that have the same spanColumnType, starting with the given textCol subscript, and updates it. Returns
		/// the new TextColumnSet
		/// </summary>
		/// <param name="textCols"></param>
		/// <param name="textColIndex"></param>
		/// <returns></returns>
		private TextColumnsSet AddLikeColumnsToANewColumnSet(TextColumns textCols, ref int textColIndex)
		{
			var startingTextColumn = textCols.IDItem(textColIndex);
			var tcs = new TextColumnsSet(startingTextColumn.SpanColumnType, this);
			while (true)
			{
                var tc = new PATextColumn(startingTextColumn, adjustmentProperties, this);
                tcs.Add(tc);
				// update the index to the new text column
				textColIndex++;
				// Stop once every column is used. The end position of the current column is read
				// before moving on, to compare with where the next column starts.
				if (textColIndex > textCols.Count)
					break;
				double baseline = startingTextColumn.InsertionPoints.IDLast().IDBaseline();
				double hOffset = startingTextColumn.InsertionPoints.IDLast().IDHorizontalOffset();
				startingTextColumn = textCols.IDItem(textColIndex);
				if (startingTextColumn.SpanColumnType != tcs.SpanColumnType)
					break;
				if (tcs.SpanColumnType == idSpanColumnTypeOptions.idSpanBalance)
				{
					// if this text column starts above the end of the last text column, it is a new set.
					double baselineNow = startingTextColumn.InsertionPoints.IDFirst().IDBaseline();
					// A balanced column starting lower than the previous one ended continues the
					// set; one starting higher or at the same point starts a new set, using the
					// same rule as RefreshTextColumns.
					if (baseline < baselineNow)
						break;
					// If they are on the same baseline and at the same starting position, it is a new set.
					if (baseline.PrettyDarnClose(baselineNow) &&
						hOffset.PrettyDarnClose(startingTextColumn.InsertionPoints.IDFirst().IDHorizontalOffset()))
						break;
				}
			}
			return tcs;
		}

		/// <summary>
		/// putting this in its own method simplifies debugging, but am sure it could be shortened.
		/// </summary>
		public void ResetToDefaults()
		{
			foreach (var tcSet in textColumnSets)
				tcSet.ResetToDefaultValues(NeedToSkipFirstParaInColSet(tcSet));
			RefreshTextColumns();
		}

		public void ResetLastColumnSetToDefaultValues()
		{
			if (textColumnSets.Count <= 0)
				return;
			TextColumnsSet lastColTextSet = textColumnSets[textColumnSets.Count - 1];
			lastColTextSet.ResetToDefaultValues(NeedToSkipFirstParaInColSet(lastColTextSet));
			RefreshTextColumns();
		}

		public void ResetLastColumnSetToInitialValues()
		{
			if (textColumnSets.Count <= 0)
				return;
			TextColumnsSet lastColTextSet = textColumnSets[textColumnSets.Count - 1];
			lastColTextSet.ResetToInitialValues();
			RefreshTextColumns();
		}

		private bool IsEmpty()
		{
			return (IdTextFrame.IDContents().Length == 0);
		}

		public void RefreshTextColumns()
		{
			// ignoreRefresh is set by the paragraph-wide shrink, expand and reset loops so that
			// each paragraph change does not rebuild the column sets.
			if (!frameTypeIsRefreshable || ignoreRefresh)
				return;

			bool newColumnSetNeeded = false;

			// An empty frame drops all state, including the spanned paragraph, so balancing has
			// nothing stale to act on.
			if (IsEmpty())
			{
				paragraphs = new List<PAParagraph>();
				textColumnSets = new List<TextColumnsSet>();
				textColumnsCount = 0;
				firstSpannedParagraph = null;
				firstParagraphContainsNotes = false;
				return;
			}
			TextColumnsSet currentTextColumnSet = null;

			IDUtilities.WaitForFrameToSettle(IdTextFrame);

			#region Update Paragraphs array
			// An empty paragraph list with text present means the frame was set up while empty, so
			// the full Init is run instead of matching paragraphs.
			if (paragraphs.Count == 0 && IdTextFrame.Paragraphs.Count > 0)
			{
				// This should only happen when we are creating an existing page, such as the FirstVerseIndicator,
				// or  the second part of a separated frame (CaBL), or when we have a split header.
				Init();
			}
			else if (paragraphs.Count != IdTextFrame.Paragraphs.Count ||
				paragraphs.First().Par.Index != IdTextFrame.Paragraphs.IDFirst().Index ||
				paragraphs.Last().Par.Index != IdTextFrame.Paragraphs.IDLast().Index)
			{
				// if the paragraphs have changed (due to a split or merge)
				// we need to try to match them back up.
				newColumnSetNeeded = true;
				List<PAParagraph> oldParas = paragraphs;
				paragraphs = new List<PAParagraph>();
				for (var i = 1; i <= IdTextFrame.Paragraphs.Count; i++)
				{
					var par = IdTextFrame.Paragraphs.IDItem(i);
					// A paragraph still in the frame keeps its PAParagraph and its adjustments;
					// new ones start fresh. Whatever stays in oldParas has left the frame and is
					// reset to initial values.
					var p = oldParas.FirstOrDefault(pp => pp.Par.Index == par.Index);
					if (p == null)
					{
						p = new PAParagraph(par, adjustmentProperties);
						paragraphs.Add(p);
					}
					else
					{
						paragraphs.Add(p);
						oldParas.Remove(p);
					}
				}
                foreach (var p in oldParas) // reset paragraphs removed from frame
                    p.ResetToInitialValues();
			}
			#endregion

			#region Find out if the the number of columns or their contents changed.
			if (!newColumnSetNeeded)
			{
				if (IdTextFrame.TextColumns.Count != textColumnsCount)
				{
					newColumnSetNeeded = true;
				}
				else
				{
					// same number of text columns, but do they contain the same contents?
					var colSetIndex = 0;
					var textColIndexInColSet = 0;
					for (var i = 1; i <= IdTextFrame.TextColumns.Count; i++)
					{
						var textCol = IdTextFrame.TextColumns.IDItem(i);
                        var idBegin = textCol.Lines.IDFirst();
						var idEnd = textCol.Lines.IDLast();
						{
							// Walk the InDesign columns in step with the stored sets; running past
							// the stored sets or past a set's column count means the grouping
							// changed.
							if (textColumnSets.Count <= colSetIndex || textColumnSets[colSetIndex].Count <= textColIndexInColSet)
							{
								newColumnSetNeeded = true;
								break;
							}
							// Same column count but different first or last line means the text
							// reflowed, so the sets must be rebuilt.
							if (idBegin.Index != textColumnSets[colSetIndex].TextColumn(textColIndexInColSet).IdTextColumn.Lines.IDFirst().Index ||
                                idEnd.Index != textColumnSets[colSetIndex].TextColumn(textColIndexInColSet).IdTextColumn.Lines.IDLast().Index)
							{
								newColumnSetNeeded = true;
								break;
							}
						}
						// update the ColSet and TextColIndexes for the next round.
						if (textColIndexInColSet == textColumnSets[colSetIndex].Count - 1)
						{
							textColIndexInColSet = 0;
							colSetIndex++;
						}
						else
							textColIndexInColSet++;
					}
				}
			}
			#endregion

			if (newColumnSetNeeded)
			{
				#region Create new text column sets
				// Need to re-evaluate all the existing text columns
				// Keep track of the old columnSets for reference (and re-use when we can)

				var setIndex = 0;
				var colIndex = 0;
				var lastSpanType = idSpanColumnTypeOptions.idUnspanned; // Unspanned is no-op, safe to start with
				double lastBaseline = double.MaxValue; // indicate no previous textCol
				double lastHOffset = 0;
				// Existing column sets are reused in order and truncated or extended rather than
				// rebuilt, so the adjustment state kept in each PATextColumn survives a refresh
				// whenever the layout still lines up.
				if (setIndex < textColumnSets.Count)
				{
					currentTextColumnSet = textColumnSets[setIndex];
					lastSpanType = currentTextColumnSet.SpanColumnType;
					setIndex++;
				}
				for (var i = 1; i <= IdTextFrame.TextColumns.Count; i++)
				{
					PAGlobal.CheckCancel(); // in case user hits Cancel while this goes on.
					var idCurrentTextColumn = IdTextFrame.TextColumns.IDItem(i);
					bool forceNewSet = false;
					// if this text column starts above the end of the last text column, it is a new set.
					if (idCurrentTextColumn.SpanColumnType == idSpanColumnTypeOptions.idSpanBalance)
					{
						double baseline = idCurrentTextColumn.InsertionPoints.IDFirst().IDBaseline();
						// A column that starts lower than the previous column ended belongs to the
						// same balanced set; one starting higher (smaller baseline value) or at
						// the same baseline and horizontal offset starts a new set. lastBaseline
						// of double.MaxValue means no previous column, so no new set is forced
						// from position alone.
						if (lastBaseline < baseline)
						{
							forceNewSet = true;
						}
						// If they are on the same baseline and at the same starting position, it is a new set.
						else if ((lastBaseline.PrettyDarnClose(baseline) &&
							 lastHOffset.PrettyDarnClose(idCurrentTextColumn.InsertionPoints.IDFirst().IDHorizontalOffset())))
						{
							forceNewSet = true;
						}
					}
					if (idCurrentTextColumn.SpanColumnType != lastSpanType || forceNewSet)
					{
						if (currentTextColumnSet != null)
						{
							// Need to truncate this set
							while (currentTextColumnSet.Count > colIndex)
								currentTextColumnSet.RemoveLastColumn();

							// now refresh the deletion state of the paragraphs in this Set.
							currentTextColumnSet.RefreshParasInTextColumns();
							// Reuse the next old set only when one is left; otherwise append a new
							// one. The assert below checks that a reused set has the same span
							// type as the column it now receives.
							if (setIndex >= textColumnSets.Count)
							{
								currentTextColumnSet = new TextColumnsSet(idCurrentTextColumn.SpanColumnType, this);
								textColumnSets.Add(currentTextColumnSet);
							}
							else
							{
								currentTextColumnSet = textColumnSets[setIndex];
							}
						}
						else
						{
							currentTextColumnSet = new TextColumnsSet(idCurrentTextColumn.SpanColumnType, this);
							textColumnSets.Add(currentTextColumnSet);
						}

						setIndex++;
						colIndex = 0;
						Trace.Assert(currentTextColumnSet.SpanColumnType == idCurrentTextColumn.SpanColumnType, "ClsTextFrame 381");
					}
					PATextColumn tc;
					if (colIndex >= currentTextColumnSet.Count)
					{
						// we didn't have a column for this, create one
						tc = new PATextColumn(idCurrentTextColumn, adjustmentProperties, this);
						currentTextColumnSet.Add(tc);
					}
					else
					{
						tc = currentTextColumnSet.TextColumn(colIndex);
					}
					// A reused PATextColumn is pointed at the current InDesign column, because the
					// old reference may now stand for different text.
					tc.IdTextColumn = idCurrentTextColumn;
					colIndex++;
					lastSpanType = idCurrentTextColumn.SpanColumnType;
					// When the previous column's last insertion point is in overflow its position
					// is meaningless, so the baseline is reset to double.MaxValue to keep the next
					// column from being split off by a stale position.
					if (IDUtilities.InOverflow(idCurrentTextColumn.InsertionPoints.IDLast()))
					{
						lastBaseline = double.MaxValue;
						lastHOffset = 0;
					}
					else
					{
						var ip = idCurrentTextColumn.InsertionPoints.IDLast();
						lastBaseline = ip.IDBaseline();
						lastHOffset = ip.IDHorizontalOffset();
					}
				}
				if (currentTextColumnSet != null)
				{
					// Need to truncate this set, there were more textcolsIndexes than the textcols
					while (currentTextColumnSet.Count > colIndex)
						currentTextColumnSet.RemoveLastColumn();
				}
				if (currentTextColumnSet != null)
					currentTextColumnSet.RefreshParasInTextColumns();

				// finally remove any extra columnSets
				while (setIndex < textColumnSets.Count)
				{
					textColumnSets.RemoveAt(textColumnSets.Count - 1);
				}
				#endregion
				// textColumnsCount is read after the frame settles, so the next refresh compares
				// against the final column count.
				IDUtilities.WaitForFrameToSettle(IdTextFrame);
				textColumnsCount = IdTextFrame.TextColumns.Count;
			}
		}

		private bool NeedToSkipFirstParaInColSet(TextColumnsSet colSet)
		{
			// In a body frame whose first paragraph holds notes, or whose header shows verse
			// numbers, the set starting with that paragraph skips it when reset to defaults.
			return (Label == "body" && firstParagraphContainsNotes &&
				colSet.Count > 0 &&
				colSet.FirstPara().Par.Index == paragraphs[0].Par.Index);
		}

		public bool ColumnsAreBalanced()
		{
			for (var i = 0; i <= textColumnSets.Count - 1; i++)
            {
                if (!textColumnSets[i].TextColsAreBalanced())
                {
                    // An unbalanced last set is tolerated when other frames are glued to this one,
                    // since its text continues in them.
                    if (i != textColumnSets.Count - 1 || framesGluedToMeAsExistingFrame == null || framesGluedToMeAsExistingFrame.Count <= 0)
                        return false;
                }
			}
			return true;
		}

		/// <summary>
		/// Assumes columns are not balanced!
		/// </summary>
		public bool BalanceCols()
		{
			bool result = true;

			// Don't waste time if we don't want this frame balanced
            if (!PAGlobal.AppSettings.AutoColumnBalance || !ParentSbFrame.ThisFrameGetsBalanced || string.IsNullOrWhiteSpace(IdTextFrame.IDContents()) ||
				IdTextFrame.TextFramePreferences.TextColumnCount == 1)
                return true;

            if (ColumnsAreBalanced())
                return true;

            for (var i = 0; i <= textColumnSets.Count - 1; i++)
            {
                PAGlobal.CheckCancel();
                var tcSet = textColumnSets[i];
                var bal1 = tcSet.BalanceCols();
                PAGlobal.CheckCancel();

                // See if the last line of the last paragraph of the previous page has changed due to our op.
                // Only a spanned paragraph should cause us a problem.
                if (bal1 && i == 0 && firstSpannedParagraph != null)
                {
                    string ignoreErr = "";
                    if (firstSpannedParagraph.PrevPgColBottomHasChanged())
                    {
                        firstSpannedParagraph.ResetToInitialValues();
                        RefreshTextColumns();
                        bal1 = tcSet.BalanceCols(true);
                    }
                    else if (firstParagraphContainsNotes && previousSBPage != null && !previousSBPage.ValidateAllFrames(ref ignoreErr, false))
                    {
                        firstSpannedParagraph.ResetToInitialValues();
                        RefreshTextColumns();
                        previousSBPage.ValidateAllFrames(ref ignoreErr, false);
                        bal1 = tcSet.BalanceCols(true);
                    }
                    else
                        previousSBPage?.UpdateSBHeader();
                }
                result &= bal1;
                PAGlobal.CheckCancel();
            }
            return result;
        }

        public bool ShrinkAllParas()
        {
            InDesign.Line lastIdLine = LastIdLine;
            ignoreRefresh = true;
            // Paragraphs are shrunk from last to first. The loop stops at the first change that
            // moves the frame's last line. On that early return ignoreRefresh is cleared and the
            // columns are refreshed before returning.
            for (int i = paragraphs.Count - 1; i >= 0; i--)
            {
                PAGlobal.CheckCancel();
                if (paragraphs[i].ShrinkOnce().SpacingChanged && lastIdLine.Index != LastIdLine.Index)
                {
                    ignoreRefresh = false;
                    RefreshTextColumns();
                    return true;
                }
            }
            ignoreRefresh = false;
            RefreshTextColumns();
            return false;
        }

        public bool ExpandAllParas()
        {
            InDesign.Line lastIdLine = LastIdLine;
            ignoreRefresh = true;
            for (int i = paragraphs.Count - 1; i >= 0; i--)
            {
                PAGlobal.CheckCancel();
                // Same last-to-first order and early exit as ShrinkAllParas, with the same effect
                // on ignoreRefresh on early return.
                if (paragraphs[i].ExpandOneIncrement().SpacingChanged && lastIdLine.Index != LastIdLine.Index)
                {
                    ignoreRefresh = false;
                    RefreshTextColumns();
                    return true;
                }
            }
            ignoreRefresh = false;
            RefreshTextColumns();
            return false;
        }

        public bool ResetAllParas()
        {
            ignoreRefresh = true;
            for (int i = paragraphs.Count - 1; i >= 0; i--)
            {
                PAGlobal.CheckCancel();
                paragraphs[i].ResetToDefaultValues();
            }
            ignoreRefresh = false;
            RefreshTextColumns();
            return true;
        }

        /// <summary>
        /// Shrinks the given idTextColumn
        /// </summary>
        /// <param name="idTextColumn"></param>
        /// <param name="onlyOneLine">True to shrink the column only to the point where it loses the first.</param>
        /// <returns>True if a shrink happened, otherwise false.</returns>
        public bool ShrinkColumn(InDesign.TextColumn idTextColumn, bool onlyOneLine)
        {
            bool ret = false;
            for (var i = 0; i <= textColumnSets.Count - 1; i++)
            {
                PAGlobal.CheckCancel();
                var thisTextCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);
                if (thisTextCol != null)
                {
                    // The third argument marks the frame's first column when the first paragraph
                    // holds notes, and the fourth marks non-body frames. On success only untouched
                    // paragraphs are reset; on failure the whole column returns to initial values.
                    ret = thisTextCol.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoShrink, onlyOneLine,
                        firstParagraphContainsNotes && thisTextCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index,
                        Label != "body");
                    if (ret)
                        thisTextCol.ResetUnchangedParas();
                    else
                        thisTextCol.ResetToInitialValues();
                }
            }
            return ret;
        }

        /// <summary>
        /// Expands the given idTextColumn
        /// </summary>
        /// <param name="idTextColumn"></param>
        /// <param name="onlyOneLine">True to expand the column only to the point where it gets the first line of addt'l text</param>
        /// <returns>True if an expand happened, otherwise false.</returns>
        public bool ExpandColumn(InDesign.TextColumn idTextColumn, bool onlyOneLine, bool skipSingleLineParas = true)
        {
            bool ret = false;
            for (var i = 0; i <= textColumnSets.Count - 1; i++)
            {
                PAGlobal.CheckCancel();
                var thisTextCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);
                if (thisTextCol != null)
                {
                    ret = thisTextCol.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoExpand, onlyOneLine,
                        firstParagraphContainsNotes && thisTextCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index,
                        Label != "body", false, skipSingleLineParas);
                    if (ret)
                        thisTextCol.ResetUnchangedParas();
                    else
                        thisTextCol.ResetToInitialValues();
                }
            }
            return ret;
        }

        /// <summary>
        /// Reset the given idTextColumn to default values
        /// </summary>
        /// <param name="idTextColumn"></param>
        /// <returns>True if the column was found and reset was done, otherwise false.</returns>
        public bool ResetColumn(InDesign.TextColumn idTextColumn)
        {
            for (var i = 0; i <= textColumnSets.Count - 1; i++)
            {
                PAGlobal.CheckCancel();
                var thisTextCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);
                if (thisTextCol != null)
                {
                    thisTextCol.ResetToDefaultValues(firstParagraphContainsNotes && thisTextCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Select the entire note that contains (or follows) the TextSelection and return it.
        /// </summary>
        /// <param name="idSelection"></param>
        /// <param name="noteId">The id of the found note, or null if there is no note</param>
        /// <param name="docName">Name of parent SbDoc of this SbFrame</param>
        /// <returns>selected Text or null</returns>
        public InDesign.Text SelectEntireNote(InDesign.InsertionPoint idSelection, out string noteId, string docName)
        {
            InDesign.Text thisText = GetSelectedNote(idSelection, out noteId, docName);
            thisText.Select(idSelectionOptions.idReplaceWith);
            return thisText;
        }

        /// <summary>
        /// Select the entire note that contains (or follows) the TextSelection and return it.
        /// </summary>
        /// <param name="idSelection"></param>
        /// <param name="noteId">The id of the found note, or null if there is no note</param>
        /// <returns>selected Text or null</returns>
        private InDesign.Text GetSelectedNote(InDesign.InsertionPoint idSelection, out string noteId, string docName)
        {
            InDesign.Story story = IdTextFrame.ParentStory;
            TextStyleRange tsrNoteBegin = story.TextStyleRanges.IDFirst();
            List<TextStyleRange> ranges = story.TextStyleRanges.IDToList();
            int numRanges = ranges.Count;
            PAForms.ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            PAGlobal.ProgressForm.ProgressSetMax(numRanges, docName + ": " + Localizer.Str("Selecting Note"));
            try
            {
                int i = 0;
                for ( ; i < numRanges; i++)
                {
                    TextStyleRange tsr = ranges[i];
                    PAGlobal.ProgressForm.ProgressSetValue(i);
                    // Scan ranges up to the one where the selection starts, remembering the last
                    // "noteid" range before it as the note's start. With none, the story's first
                    // range is used.
                    if (tsr.Index >= idSelection.TextStyleRanges.IDFirst().Index)
                        break;
                    if (tsr.IDAppliedCharacterStyle().Name.Equals("noteid", StringComparison.OrdinalIgnoreCase))
                        tsrNoteBegin = tsr;
                    PAGlobal.CheckCancel();
                }
                noteId = tsrNoteBegin.IDContents();
                // The note id is the text after the first underscore; with no underscore, IndexOf
                // gives -1 and the whole text is kept.
                noteId = noteId.Substring(noteId.IndexOf("_", StringComparison.Ordinal) + 1);
                // i is the index into the ranges after the textSelection starts
                if (i == numRanges)
                    i--;
                TextStyleRange tsrNow = ranges[i];
                string charStyle = tsrNow.IDAppliedCharacterStyle().Name.ToLowerInvariant();
                // Scan forward to the next "noteid" or "notesend" range and end the note on the
                // range just before it. A "noteid" range at i 0 starts the note, so the scan moves
                // past it.
                while (i < numRanges - 1 && ((i == 0 && charStyle == "noteid") || (charStyle != "noteid" && charStyle != "notesend")))
                {
                    PAGlobal.ProgressForm.ProgressSetValue(i);
                    PAGlobal.CheckCancel();
                    i++;
                    tsrNow = ranges[i];
                    charStyle = tsrNow.IDAppliedCharacterStyle().Name.ToLowerInvariant();
                }
                if ((charStyle == "noteid" || charStyle == "notesend") && i > 0)
                    tsrNow = ranges[i - 1];

                return story.Texts.IDItemByRange(tsrNoteBegin, tsrNow).First();
            }
            finally
            {
                // The progress form is closed in finally, so a CancelException from CheckCancel
                // still closes it.
                PAGlobal.ProgressForm.Close(); // reset colors, in case of CancelException
            }
        }

		#endregion
    }
}
