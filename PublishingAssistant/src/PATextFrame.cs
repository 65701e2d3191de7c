using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using PublishingAssistant.PAForms;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using InDesign;
using NetLoc;
using static PublishingAssistant.Utilities.MathUtilities;

namespace PublishingAssistant
{
	public class PATextFrame
	{
		private List<TextColumnsSet> textColumnSets;
		private readonly AdjustmentProperties adjustmentProperties;
		private SpannedPara firstSpannedParagraph;
		private int textColumnsCount;
		private bool ignoreRefresh;
		private bool firstParagraphContainsNotes;
		private readonly PADocPreferences docPreferences;
		private SBPage previousSBPage;
		private readonly SBPage parentSBPage;
		// The VB program's study Bible pages (its ClsSBPage), which reach the frame through their interface
		private readonly Interfaces.ISBPage parentVbPage;
		private Interfaces.ISBPage previousVbPage;
		private readonly bool createAsPreviousPage;
		private List<PAParagraph> paragraphs;
		private bool frameTypeIsRefreshable;
		private IReadOnlyCollection<Interfaces.ISBFrame> framesGluedToMeAsExistingFrame;
		private BreakingChanges breakingChanges;

		public Document IdDoc { get; }

		public IDTextFrame IdTextFrame { get; }

		public Interfaces.ISBFrame ParentSbFrame { get; }

		public string Label { get { return IdTextFrame.Label; } }

		public bool OverFlows { get { return IdTextFrame.Overflows; } }

		public TextColumnsSet LastColSet { get { return textColumnSets[textColumnSets.Count - 1]; } }


		private Line LastIdLine { get { return IdTextFrame.Lines.IDLast(); } }

		public PATextFrame(IDTextFrame tf, AdjustmentProperties adjProps, Document idDoc, PADocPreferences docPrefs, SBPage parentSbPage,
			bool createAsPrevPage, Interfaces.ISBFrame parentSbFrame, BreakingChanges breakingChanges)
			: this(tf, adjProps, idDoc, docPrefs, createAsPrevPage, parentSbFrame, breakingChanges)
		{
			parentSBPage = parentSbPage;
			Init();
		}

		/// <summary>A frame of the VB program's study Bible pages (ClsSBPage, ClsSBFrame); the document's breaking changes unless given.</summary>
		public PATextFrame(IDTextFrame tf, AdjustmentProperties adjProps, Document idDoc, PADocPreferences docPrefs, Interfaces.ISBPage parentSbPage,
			bool createAsPrevPage, Interfaces.ISBFrame parentSbFrame, BreakingChanges breakingChanges = null)
			: this(tf, adjProps, idDoc, docPrefs, createAsPrevPage, parentSbFrame, breakingChanges ?? new BreakingChanges(docPrefs))
		{
			parentVbPage = parentSbPage;
			Init();
		}

		private PATextFrame(IDTextFrame tf, AdjustmentProperties adjProps, Document idDoc, PADocPreferences docPrefs,
			bool createAsPrevPage, Interfaces.ISBFrame parentSbFrame, BreakingChanges breakingChanges)
		{
			ParentSbFrame = parentSbFrame;
			IdTextFrame = tf;
			adjustmentProperties = adjProps;
			IdDoc = idDoc;
			docPreferences = docPrefs;
			createAsPreviousPage = createAsPrevPage;
			this.breakingChanges = breakingChanges;
		}

		public void SetFramesGluedToMeAsExisting(IReadOnlyCollection<Interfaces.ISBFrame> framesGluedToMeAsExistingFrame)
		{
			this.framesGluedToMeAsExistingFrame = framesGluedToMeAsExistingFrame;
		}

		public PAParagraph Para(int index)
		{
			return paragraphs.FirstOrDefault(p => p.Par.Index == index);
		}

		/// <summary>
		/// True only for a body frame whose first paragraph started above this frame's first line,
		/// that is, one carried on from an earlier frame. A first line of "\x0016" is treated as
		/// not spanning.
		/// </summary>
		private bool FirstParaSpansCol()
		{
			if (IdTextFrame.Label != "body")
				return false;

			if (!paragraphs.Any() || paragraphs[0].Par.Lines.IDFirst().IDContents() == "\x0016")
				return false;

			return paragraphs[0].Par.Lines.IDFirst().Index != IdTextFrame.Lines.IDFirst().Index;
		}

		public void Init()
		{
			// A single-column frame that is not "body" gets no paragraphs or column sets and is
			// never refreshable. The shrink, expand and balance calls then have nothing to act on.
			if (IdTextFrame.TextFramePreferences.TextColumnCount == 1 && Label != "body")
			{
				// FS doesn't try to adjust spacing for a one column frame
				paragraphs = new List<PAParagraph>();
				textColumnsCount = 0;
				textColumnSets = new List<TextColumnsSet>();
				frameTypeIsRefreshable = false;
				return;
			}

			frameTypeIsRefreshable = ParentSbFrame.ThisFrameGetsBalanced && PAGlobal.AppSettings.AutoColumnBalance;

			paragraphs = new List<PAParagraph>();

			// this is essential, so we can adjust each paragraph in the doc when we have too many lines
			for (int i = 1; i <= IdTextFrame.Paragraphs.Count; i++)
			{
				PAParagraph paragraph = new PAParagraph(IdTextFrame.Paragraphs.IDItem(i), adjustmentProperties, docPreferences.IsCJKJob);
				paragraphs.Add(paragraph);
			}

			// The first spanned paragraph and the previous page are set up only for a body frame
			// on a page not created as a previous page, and only when the frame has text.
			var isFirstPageOfSetWithTextContent = !createAsPreviousPage && IdTextFrame.Label == "body" &&
										FirstParaSpansCol() &&          // BT-1981 - don't set for subsequent pages created that already have text.
										IdTextFrame.IDContents() != "";
			if (isFirstPageOfSetWithTextContent)
			{
				// BT-1059: Package the first spannedParagraph here.
				firstSpannedParagraph = new SpannedPara(paragraphs[0], IdDoc, breakingChanges, docPreferences, false);
				firstParagraphContainsNotes = ParaContainsNotes(paragraphs[0].Par);
				// No previous page is built for the document's first page. So previousSBPage stays
				// null there.
				if (parentSBPage != null && parentSBPage.Page.Id != IdDoc.Pages.IDFirst().Id)
					previousSBPage = SBPage.Create(parentSBPage.SBDocument, IdDoc.Pages.IDPrevious(parentSBPage.Page), true, false, new OperationOptions());
				else if (parentVbPage != null && parentVbPage.Page.Id != IdDoc.Pages.IDFirst().Id)
				{
					// The VB program's previous page is made by its own factory, as a previous page
					previousVbPage = Utilities.YYYUtilities.CreateSBPage();
					previousVbPage.InitSbClass(IdDoc, IdDoc.Pages.IDPrevious(parentVbPage.Page), parentVbPage.CommonDoc.DocPrefs, parentVbPage.SBPageDefs,
						adjustmentProperties, parentVbPage.Scr, parentVbPage.ParentSbDoc, parentVbPage.CommonDoc, true);
				}
			}

			textColumnsCount = IdTextFrame.TextColumns.Count;
			textColumnSets = new List<TextColumnsSet>();
			for (int textColIndex = 1; textColIndex <= textColumnsCount;)
			{
				TextColumnsSet textColumnsSet = AddLikeColumnsToANewColumnSet(IdTextFrame.TextColumns, ref textColIndex);
				if (textColumnsSet != null)
					textColumnSets.Add(textColumnsSet);
			}
		}

		private bool ParaContainsNotes(Paragraph p)
		{
			if (p.IDContents().Length == 0)
				return false;		// Saves some processing if no characters, such as a brand new page or blank text box.

			// A paragraph holds notes when it carries at least one HiddenNote metadata mark.
			var ptb = TextMetadataUtilities.ExtractTextMetadata(p, "HiddenNote", breakingChanges);
			return ptb.Count > 0;
		}

		public void WaitForFrameToSettle()
		{
			IDUtilities.WaitForFrameToSettle(IdTextFrame);
		}

		/// <summary>
		/// Groups consecutive InDesign text columns into one set, starting at textColIndex. On
		/// return, textColIndex points at the first column that was not taken, so the caller's loop
		/// advances without its own increment. A set always holds at least one column.
		/// </summary>
		private TextColumnsSet AddLikeColumnsToANewColumnSet(TextColumns textCols, ref int textColIndex)
		{
			var currentTextCol = textCols.IDItem(textColIndex);
			var textColumnSet = new TextColumnsSet(currentTextCol.SpanColumnType, this);

			while (true)
			{
				var textColumn = new PATextColumn(currentTextCol, adjustmentProperties, this, docPreferences.IsCJKJob, breakingChanges);
				textColumnSet.Add(textColumn);
				textColIndex++;
				if (textColIndex > textCols.Count)
					break;
				// BT-2509 - can't use just the SpanColumnType here. FS has gotten some docs where the SpanColumnType was 'sSingleColumn' but the column layout was different.
				var baseLine = currentTextCol.InsertionPoints.IDLast().IDBaseline();
				var horizOffset = currentTextCol.InsertionPoints.IDLast().IDHorizontalOffset();
				currentTextCol = textCols.IDItem(textColIndex);
				if (currentTextCol.SpanColumnType != textColumnSet.SpanColumnType)
					break;

				// For spanned columns, matching span types are not enough to join columns. The
				// next column starts a new set when its first baseline lies below the last
				// baseline of the previous column. It also starts one when both the baseline and
				// the horizontal offset are practically the same as there.
				if (textColumnSet.SpanColumnType == InDesign.idSpanColumnTypeOptions.idSpanColumns)
				{
					double currTextColBaseline = currentTextCol.InsertionPoints.IDFirst().IDBaseline();
					if (baseLine < currTextColBaseline || 
					    (PrettyDarnClose(baseLine, currTextColBaseline) &&
					     PrettyDarnClose(horizOffset, currentTextCol.InsertionPoints.IDFirst().IDHorizontalOffset())))
						break;		// Two different sections - each needs to be adjusted separately!
				}
			}
			return textColumnSet;
		}

		public void ResetToDefaults()
		{
			foreach (var textColumnSet in textColumnSets)
				textColumnSet.ResetToDefaultValues(NeedToSkipFirstParaInColSet(textColumnSet));
			RefreshTextColumns();
		}

		public void ResetLastColumnSetToDefaultValues()
		{
			if (textColumnSets.Count > 0)
			{
				var colSet = textColumnSets[textColumnSets.Count - 1];
				colSet.ResetToDefaultValues(NeedToSkipFirstParaInColSet(colSet));

				RefreshTextColumns();
			}
		}

		public void ResetLastColumnSetToInitialValues()
		{
			if (textColumnSets.Count > 0)
			{
				textColumnSets[textColumnSets.Count - 1].ResetToInitialValues();
				RefreshTextColumns();
			}
		}

		private bool IsEmpty()
		{
			return (IdTextFrame.IDContents().Length == 0);
		}

		// BT-2545 This is a combination of two part routine. This initial one will rebuild anything if there is so much 
		// as a paragraph change, or any change at all in the overall structure of the page (so that if an example is added, 
		// for example, some spacing is attempted to be inserted by this app.
		// Once we know that 'something' has changed, we then copy the initial part of FS to then determine what column/paragraph adjustments are needed.
		// FS uses .IDName where the name represents the internal buffer that was established for the original
		// "document structure".  (pageCount (2), textFrameCount (33), columnsCount (10) etc.) 
		// Accessing an individual item in a collection such as IdTextFrame.Paragraphs or IdTextFram.TExtColumns can raise error
		// because the previously read document structure "changes".
		// But the error seems to be more serious if IDContents() is not called but row 590 returns before IDContents is called.
		// This means IDName will be running against .TextFrames                                
		// gets textFrame.TextFramePreferences.TextColumnFixedWidth error in ExpandAllParas routine of PATextFrame.
		
		// Interestingly, in ValidateAllFrames one can access textFrame.IDLabel without an Change in document structure error, but if you access
		// TextRange.ParagraphStyle then you get the error.
		public void RefreshTextColumns()
		{
			// too bad really, just returning here removes some nice features (e.g. minimumspace & contribalance)
			if (!frameTypeIsRefreshable || ignoreRefresh)
				return;

			bool frameTypeChanged = false;

			// An empty frame drops all tracked state. A later refresh finds the paragraph list
			// empty and runs Init again.
			if (IsEmpty())
			{
				paragraphs = new List<PAParagraph>();
				textColumnSets = new List<TextColumnsSet>();
				textColumnsCount = 0;
				firstSpannedParagraph = null;		// Now a first column over a multi-column second base -- needs to be removed.
				firstParagraphContainsNotes = false;
				return;		// causes a crash later if file is left open
			}

			// The update has three stages. Paragraphs are re-matched by their InDesign index
			// first. Then the column layout is compared with the stored sets. Only if something
			// differs are the sets rebuilt, reusing existing set and column objects where they
			// still line up.
			TextColumnsSet currTextColumnsSet = null;
			IDUtilities.WaitForFrameToSettle(IdTextFrame);

			// check if all the paragraphs are still the same
			if (!paragraphs.Any() && IdTextFrame.Paragraphs.Count > 0)
			{
				Init();
			}
			else if (paragraphs.Count != IdTextFrame.Paragraphs.Count ||
					paragraphs.First().Par.Index != IdTextFrame.Paragraphs.IDFirst().Index ||
					paragraphs.Last().Par.Index != IdTextFrame.Paragraphs.IDLast().Index)
			{
				// BT-2545
				frameTypeChanged = true;
				// compare and update now
				var oldItems = paragraphs;
				paragraphs = new List<PAParagraph>();
				for (int i = 1; i <= IdTextFrame.Paragraphs.Count; i++)
				{
					var idParagraph = IdTextFrame.Paragraphs.IDItem(i);
					// Paragraphs are matched by InDesign index. The ones left over in oldItems
					// have gone from this frame, so their spacing is put back to initial values.
					var paragraph = oldItems.FirstOrDefault(p => p.Par.Index == idParagraph.Index);

					if (paragraph == null)
					{
						paragraph = new PAParagraph(idParagraph, adjustmentProperties, docPreferences.IsCJKJob);
						paragraphs.Add(paragraph);
					}
					else
					{
						paragraphs.Add(paragraph);
						oldItems.Remove(paragraph);
					}
				}

				foreach (var paragraph in oldItems)
					paragraph.ResetToInitialValues();
			}

			// Now see if the column linking structure changed.
			if (!frameTypeChanged)
			{
				if (IdTextFrame.TextColumns.Count != textColumnsCount)
				{
					frameTypeChanged = true;
				}
				else
				{
					// Walks the stored sets in parallel with the live columns. colIndex wraps to 0
					// and colSetIndex moves on at the end of each set. The bounds check comes
					// before any indexing so that a shorter stored layout marks a change instead
					// of throwing.
					for (int textColIndex = 1, colSetIndex = 0, colIndex = 0; textColIndex <= IdTextFrame.TextColumns.Count; textColIndex++)
					{
						var ipF = IdTextFrame.TextColumns.IDItem(textColIndex).Lines.IDFirst();
						var ipL = IdTextFrame.TextColumns.IDItem(textColIndex).Lines.IDLast();

						// BT-2545 don't rely on .Count. If the document was saved in the vast majority of case every "count" will match,
						// but every once and a while one of the arrays was incorrectly sized, and this will cause a crash.
						if (textColumnSets.Count <= colSetIndex || textColumnSets[colSetIndex].Count <= colIndex)
						{
							frameTypeChanged = true;
							break;
						}

						if (ipF.Index != textColumnSets[colSetIndex].TextColumn(colIndex).IdTextColumn.Lines.IDFirst().Index ||
						   ipL.Index != textColumnSets[colSetIndex].TextColumn(colIndex).IdTextColumn.Lines.IDLast().Index)
						{
							frameTypeChanged = true;
							break;
						}

						if (colIndex == textColumnSets[colSetIndex].Count - 1)
						{
							colIndex = 0;
							colSetIndex++;
						}
						else
						{
							colIndex++;
						}
					}
				}
			}

			// BT-2134
			// do a bit of voodoo here
			// check that the textFrames.TextColumn hasn't changed or
			// if one of the columns are placed closer than normal (description of a TOC sometimes breaks), and fix it
			if (frameTypeChanged)
			{
				int colSetIndex = 0;
				int colIndex = 0;

				var prevSpanType = idSpanColumnTypeOptions.idSingleColumn; // sSingleColumn is default

				// double.MaxValue as the previous baseline means the first spanned column can
				// never count as lying below its predecessor.
				double prevCol_Baseline = double.MaxValue;
				double prevCol_HorizontalOffset = 0;

				if (colSetIndex < textColumnSets.Count)
				{
					currTextColumnsSet = textColumnSets[colSetIndex];
					prevSpanType = currTextColumnsSet.SpanColumnType;
					colSetIndex++;
				}

				// Always add a new text column, and then delete any at the end that aren't need.
				for (int textColIndex = 1; textColIndex <= IdTextFrame.TextColumns.Count; textColIndex++)
				{
					CancelUtilities.CheckCancel();
					TextColumn currTextCol = IdTextFrame.TextColumns.IDItem(textColIndex);

					// BT-2134 if the sticky note info is stuck to one of the paragraphs it precisely breaks the script.
					// the colSpan of the stickynote can be either an end on or the "false" side breaker, 1937007470, whereas the main doc (left side) is either 1936745326 or 1937007470
					// NOTE that even with the colSpanType the same it doesn't necessarily mean that the columns run parallel to each other.
					// See BT-2509 for an example that provoked this issue where the colSpan 'seems' to be of the same type 1936745326, but after the break they no
					// longer are parallel.
					bool separateSet = false;
					if (currTextCol.SpanColumnType == idSpanColumnTypeOptions.idSpanColumns)
					{
						double colBaseline = currTextCol.InsertionPoints.IDFirst().IDBaseline();
						if (prevCol_Baseline < colBaseline)
						{
							separateSet = true;
						}
						else if (PrettyDarnClose(prevCol_Baseline, colBaseline) && PrettyDarnClose(prevCol_HorizontalOffset, currTextCol.InsertionPoints.IDFirst().IDHorizontalOffset()))
						{
							separateSet = true;
						}
					}

					// setup the next textColumnSet
					if (currTextCol.SpanColumnType != prevSpanType || separateSet)
					{
						if (currTextColumnsSet != null)
						{
							// remove the columns that are left
							while (currTextColumnsSet.Count > colIndex)
								currTextColumnsSet.RemoveLastColumn();

							currTextColumnsSet.RefreshParasInTextColumns();

							// Existing sets are reused in order, and new ones are appended only
							// when the stored list runs out. Any surplus is trimmed after the
							// loop.
							if (colSetIndex >= textColumnSets.Count)
							{
								// if the setIndex is equal or greater then the textColumnSets.Count then
								// create a new textColumnsSet
								currTextColumnsSet = new TextColumnsSet(currTextCol.SpanColumnType, this);
								textColumnSets.Add(currTextColumnsSet);
							}
							else
							{
								currTextColumnsSet = textColumnSets[colSetIndex];
							}
						}
						else
						{
							// create a new textColumnsSet
							currTextColumnsSet = new TextColumnsSet(currTextCol.SpanColumnType, this);
							textColumnSets.Add(currTextColumnsSet);
						}

						colSetIndex++;
						colIndex = 0;
						Trace.Assert(currTextColumnsSet.SpanColumnType == currTextCol.SpanColumnType, "ClsTextFrame 381");
					}

					PATextColumn textColumn;
					// add the textColumn in the textColumnSet
					if (colIndex >= currTextColumnsSet.Count)
					{
						textColumn = new PATextColumn(currTextCol, adjustmentProperties, this, docPreferences.IsCJKJob, breakingChanges);
						currTextColumnsSet.Add(textColumn);
					}
					else
					{
						textColumn = currTextColumnsSet.TextColumn(colIndex);
					}
					// and set the textColumn.IDTextColumn
					textColumn.IdTextColumn = currTextCol;

					colIndex++;

					// setup next
					prevSpanType = currTextCol.SpanColumnType;

					// BT-2545 The check for overflow is because subsequent paragraphs are created from the first one, and when it is
					// created the properties for the old first para are retained, which trigger IDBaseline and IDHorizontalOffset to both be 
					// Nan. If FS encounters Nan values in joinSpanCols it crashes.
					if (IDUtilities.InOverflow(currTextCol.InsertionPoints.IDLast()))
					{
						prevCol_Baseline = double.MaxValue;
						prevCol_HorizontalOffset = 0;
					}
					else
					{
						var lastInsertionPoint = currTextCol.InsertionPoints.IDLast();
						prevCol_Baseline = lastInsertionPoint.IDBaseline();
						prevCol_HorizontalOffset = lastInsertionPoint.IDHorizontalOffset();
					}
				}

				if (currTextColumnsSet != null)
				{
					// remove the columns that are left
					while (currTextColumnsSet.Count > colIndex)
						currTextColumnsSet.RemoveLastColumn();
				}

				if (currTextColumnsSet != null)
				{
					currTextColumnsSet.RefreshParasInTextColumns();					
				}

				// remove the textColumnSets that are left
				while (colSetIndex < textColumnSets.Count)
				{
					textColumnSets.RemoveAt(textColumnSets.Count - 1);
				}

                IDUtilities.WaitForFrameToSettle(IdTextFrame);
				textColumnsCount = IdTextFrame.TextColumns.Count;
			}
		}

		/// <summary>
		/// The first paragraph is skipped only in a body frame whose first paragraph holds notes,
		/// and only for the set that begins with that paragraph.
		/// </summary>
		private bool NeedToSkipFirstParaInColSet(TextColumnsSet colSet)
		{
			if (Label != "body")
				return false;

			if (!firstParagraphContainsNotes)
				return false;

			if (colSet.Count == 0)
				return false;

			return colSet.FirstPara().Par.Index == paragraphs[0].Par.Index;
		}

		// See if the columns in this frame is balanced
		public bool ColumnsAreBalanced()
		{
			for (int i = 0; i <= textColumnSets.Count - 1; i++)
			{
				if (!textColumnSets[i].TextColsAreBalanced())
				{
					// BT-2106 For files with a 'continued' text at the bottom of the first page, the check returns false because the continued text is NOT balanced between columns.
					// also, if the script has to read the frame differently, such as 'ivl', we will return that the check fails when clearly the balance check SHOULD suceed.
					// Big test is Revelation Personal Size Bible - BT-2106.indd. There are two instances where the checkbox isn't checked, on page 530 and page 845.
					if (!(i == textColumnSets.Count - 1 && framesGluedToMeAsExistingFrame != null && framesGluedToMeAsExistingFrame.Count > 0))
						return false;
				}
			}
			return true;
		}

		/// <summary>Validates the previous page's frames (the program's page, or the VB program's); with none (the document's first page) there is nothing to validate.</summary>
		private bool PreviousPageIsValid(OperationOptions options)
		{
			if (previousVbPage == null)
				return previousSBPage?.ValidateAllFrames(null, false, false, options) ?? true;
			string errors = "";
			return previousVbPage.ValidateAllFrames(ref errors, false, false);
		}

		public bool BalanceCols(OperationOptions options)
		{
			bool frameColIsBalanced = true;
			// Frames that are not balanced report success straight away, so callers treat them as
			// done.
			if (!PAGlobal.AppSettings.AutoColumnBalance || 
				!ParentSbFrame.ThisFrameGetsBalanced ||
				String.IsNullOrWhiteSpace(IdTextFrame.IDContents()) ||
				IdTextFrame.TextFramePreferences.TextColumnCount == 1)
				return true;

			// First try to brute force -- if the checksum is okay, we are done.
			if (ColumnsAreBalanced())
				return true;

			for (int i = 0; i <= textColumnSets.Count - 1; i++)
			{
				CancelUtilities.CheckCancel();

				var textColumnSet = textColumnSets[i];

				// BT-1981
				// ****** Here is the key to prevent text box frame synchronization crashes or real glue that doesn't need to be ripped apart:
				// ****** We cannot tweak the first column to get balance unless it is from a spanned column!
				// ****** But we MUST do a refresh in case we are a synchronized text frame wrt line numbers!!!
				bool colsAreAlreadyBal = textColumnSet.BalanceCols(false);

				CancelUtilities.CheckCancel();

				// BT-1059
				// If you add a bunch of quotes four one column and three on the next, then when you press the "balance together" button, the four char column is messed up.
				// Before was spanning on top or below.
				// OVER TIME
				// This should not happen when the first paragraph does not span columns. 
				// If the first paragraph does not span columns there should not be any issue with balancing.
				// The issue had only occurred when the first paragraph spanned columns.
				// Balancing together involves shortening spanned paragraphs and expanding non-spanned paragraphs by one line. 
				// Because there is not enough space in the first column there is a need to include the first paragraph with the one in the first column.
				// This means that the line which had one more line above now has one less line below. 
				// The result is an unsynchronized on the line which the spanned paragraph is.
				// **Bug 1438** Also has bad row synchronization 
				if (colsAreAlreadyBal && i == 0 && firstSpannedParagraph != null)
				{
					if (firstSpannedParagraph.PrevPgColBottomHasChanged())
					{
						firstSpannedParagraph.ResetToInitialValues();				// ******* THIS IS CORRECT HERE! Needed and works.
						RefreshTextColumns();
						// redo if there are more changes now
						colsAreAlreadyBal = textColumnSet.BalanceCols(true);		// BT-1981 Synchronize shouldn't be needed.
					}
					else if (firstParagraphContainsNotes && 
							!PreviousPageIsValid(options))		// BT-2918 previously applied for only first pass.
					{
						firstSpannedParagraph.ResetToInitialValues();				// ******* THIS IS CORRECT HERE! Needed and works.
						RefreshTextColumns();
						PreviousPageIsValid(options);
						// redo it because the text columns are changed
						colsAreAlreadyBal = textColumnSet.BalanceCols(true);		// BT-1981 Synchronize shouldn't be needed.
					}
					else
					{
						// Save the overflow row and line positions on the prev page
						if (previousVbPage == null) previousSBPage?.UpdateSBHeader(options); else previousVbPage.UpdateSBHeader();
					}
				}

				// This is not unlikely, have to try next colset
				frameColIsBalanced &= colsAreAlreadyBal;

				CancelUtilities.CheckCancel();
			}

			return frameColIsBalanced;
		}

		public bool ShrinkAllParas()
		{
			var d = LastIdLine;
			ignoreRefresh = true;

			for (int i = paragraphs.Count - 1; i >= 0; i--)
			{
				CancelUtilities.CheckCancel();

				// Works from the last paragraph upward and stops at the first change that moves
				// the frame's last line. On that early return ignoreRefresh is cleared and the
				// columns are refreshed before returning.
				if (paragraphs[i].ShrinkOnce().SpacingChanged && d.Index != LastIdLine.Index)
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
			var d = LastIdLine;
			ignoreRefresh = true;

			for (int i = paragraphs.Count - 1; i >= 0; i--)
			{
				CancelUtilities.CheckCancel();

				// Same pattern as ShrinkAllParas, including the refresh on an early return.
				if (paragraphs[i].ExpandOneIncrement().SpacingChanged && d.Index != LastIdLine.Index)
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
			// ignoreRefresh holds off column rebuilding while each paragraph is reset. The single
			// refresh at the end then sees the final layout.
			ignoreRefresh = true;

			for (int myP = paragraphs.Count - 1; myP >= 0; myP--)
			{
				CancelUtilities.CheckCancel();

				paragraphs[myP].ResetToDefaultValues();
			}
			ignoreRefresh = false;
			RefreshTextColumns();
			return true;
		}

		public bool ShrinkColumn(TextColumn idTextColumn, bool onlyOneLine)
		{
			bool hasShrink = false;
			for (int i = 0; i <= textColumnSets.Count - 1; i++)
			{
				CancelUtilities.CheckCancel();
				PATextColumn paCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);

				if (paCol != null)
				{
					hasShrink = paCol.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoShrink, 
						onlyOneLine, 
						firstParagraphContainsNotes && paCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index,
						Label != "body",
						false,
						true);
					// When a change happened, only the paragraphs it did not touch are reset.
					// Otherwise the whole column goes back to its initial values.
					if (hasShrink)
						paCol.ResetUnchangedParas();
					else
						paCol.ResetToInitialValues();      // BT-2509
				}
			}
			return hasShrink;
		}

		public bool ExpandColumn(TextColumn idTextColumn, bool onlyOneLine, bool skipSingleLineParas = true)
		{
			bool hasExpanded = false;
			for (int i = 0; i <= textColumnSets.Count - 1; i++)
			{
				CancelUtilities.CheckCancel();
				PATextColumn paCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);

				if (paCol != null)
				{
					hasExpanded = paCol.ShrinkOrExpandOneLine(PATextColumn.ShrinkOrExpandAction.DoExpand, 
						onlyOneLine, 
						firstParagraphContainsNotes && paCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index,
						Label != "body",
						false,
						skipSingleLineParas);
					if (hasExpanded)
						paCol.ResetUnchangedParas();
					else
						paCol.ResetToInitialValues();		// BT-2509
				}
			}
			return hasExpanded;
		}

		public bool ResetColumn(TextColumn idTextColumn)
		{
			// Real "reset column" occurs when options.AllowRealReset -- i.e. from PA "defaults" button.
			for (int i = 0; i <= textColumnSets.Count - 1; i++)
			{
				CancelUtilities.CheckCancel();

				PATextColumn paCol = textColumnSets[i].GetTextColumnByIdTextCol(idTextColumn);
				if (paCol != null)
				{
					// The first column of a frame whose first paragraph holds notes keeps that
					// paragraph out of the reset.
					paCol.ResetToDefaultValues(firstParagraphContainsNotes && paCol.IdTextColumn.Index == IdTextFrame.TextColumns.IDFirst().Index);
					return true;
				}
			}
			return false;
		}

		public Text SelectEntireNote(InsertionPoint idSelection, out string noteId, string docName)
		{
			var noteToSelect = GetSelectedNote(idSelection, out noteId, docName);
			noteToSelect.Select(idSelectionOptions.idReplaceWith);

			return noteToSelect;
		}

		/// <summary>
		/// Finds the hidden note that holds the cursor. The story's HiddenNote metadata marks are
		/// walked in order, and the last mark that starts before the cursor opens the note. The
		/// first mark is always taken, even if it starts after the cursor. The note runs to the
		/// insertion point just before the next mark, or to the end of the story when there is no
		/// next mark. A story with no mark holds no note, and the user is told to click on one.
		/// </summary>
		private Text GetSelectedNote(InsertionPoint idSelection, out string noteId, string docName)
		{
			Story currTextStory = IdTextFrame.ParentStory;
			List<TextMetadata> tmds = TextMetadataUtilities.ExtractTextMetadata(currTextStory, "HiddenNote", breakingChanges);
			InsertionPoint start = currTextStory.InsertionPoints.IDFirst();

			// Get the number of notes in the story
			int storyParaCount = tmds.Count;
			// With no mark there is no note to select.
			if (storyParaCount == 0)
				throw new InvalidPADataException(@"Before you click on the ""Move Note"" icon you must use the text tool to click on the note in a note frame.",
					Localizer.Str(@"Before you click on the ""Move Note"" icon you must use the text tool to click on the note in a note frame."));

			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			PAGlobal.ProgressForm.ProgressSetMax(storyParaCount, docName + ": Selecting Note", docName + ": " + Localizer.Str("Selecting Note"));
			try
			{
				int i = 0;
				for (; i < storyParaCount; i++)
				{
					TextMetadata t = tmds[i];
					PAGlobal.ProgressForm.ProgressSetValue(i);

					// The i > 0 guard means the loop never stops on the first mark. So tmds[i - 1]
					// below is a real mark whenever at least one exists.
					if ((t.StartOffset.Index >= idSelection.Index) && i > 0)
						break;

					start = t.StartOffset;

					CancelUtilities.CheckCancel();
				}

				// Decide where the end will be, and whether to select the feature ID
				TextMetadata tID = tmds[i - 1];
				noteId = tID.Data.Trim();
				// Keeps the text after the first underscore. With data "x_12" the id is "12". With
				// no underscore, IndexOf returns -1, so the whole trimmed string is kept.
				noteId = noteId.Substring(noteId.IndexOf("_", StringComparison.Ordinal) + 1);

				InsertionPoint end;
				if (i == storyParaCount)
				{
					end = currTextStory.InsertionPoints.IDLast();
				}
				else
				{
					end = tmds[i].StartOffset;
					end = currTextStory.InsertionPoints.IDPrevious(end);
				}
				return currTextStory.Texts.IDItemByRange(start, end).First();
			}
			finally
			{
				PAGlobal.ProgressForm.Close();
			}
		}
	}
}
