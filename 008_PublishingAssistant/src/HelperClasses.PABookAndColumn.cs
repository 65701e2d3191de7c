using System;
using System.Linq;
using System.Collections.Generic;

using InDesign;

using NetLoc;

using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

using SIL.Scripture;

namespace PublishingAssistant
{
	public class ListItem
	{
		public object Key { get; }
		private readonly string text;

		public ListItem(string text, object key)
		{
			this.text = text;
			this.Key = key;
		}

		public override string ToString()
		{
			return text;
		}
	}

#if false // repeats: 011 holds the newer ManualInsertionItem, PABook, PAColumn and Utilities.IDClassUtilities
	// Class that holds one of the various types of 'manual insertions' - ie, notes or figures.
	public class ManualInsertionItem
	{
		public enum ManualInsertionItemTypes
		{
			SidebarNote = 1,
			Figure = 2
		}

		public ManualInsertionItemTypes ItemType;
		public Figure FigureItem;
		public PANote NoteItem;
		public int BBBCCCVVV;
		public string HiddenChapText = "";

		public void ParseRef(string hiddenChapText, ScrVers versification, string docName)
		{
			var verseRef = ReferenceUtilities.HiddenChapterToVerseRef(ref hiddenChapText, versification, docName);
			HiddenChapText = hiddenChapText;
			BBBCCCVVV = verseRef.BBBCCCVVV;
		}
	}

	// Similar to the InDesign Book class, but keeps the list of Document objects instead of BookContents.
	public class PABook
	{
		// Private
		readonly List<Interfaces.IDocument> documents;

		// Public
		public InDesign.Book IdBook;

		public InDesign.BookContents BookContents => IdBook.BookContents;

		public PABook(InDesign.Book idBook)
		{
			IdBook = idBook;
			documents = new List<Interfaces.IDocument>();
		}

		private static int GetBookContentValue(InDesign.BookContent bookContent)
		{
			// The canonical value is the leading two characters of the file name parsed as an
			// integer; for "41MAT..." this gives 41. A name whose first two characters are not
			// digits gives whatever SafeParseInteger returns on failure, which the caller only
			// acts on when it is above zero.
			return ParseUtilities.SafeParseInteger(StringUtilities.Left(System.IO.Path.GetFileName(bookContent.FullName), 2));
		}

		private static bool IsCanonical(InDesign.BookContent bookContent)
		{
			var fileName = System.IO.Path.GetFileName(bookContent.FullName);
			// Characters 2 to 4 of the file name are taken as the book code, so "41MAT..." is
			// checked as "MAT". A file name shorter than five characters makes Substring throw.
			return Canon.IsCanonical(fileName.Substring(2, 3));
		}

		public void Add(Interfaces.IDocument doc)
		{
			System.Windows.Forms.Application.DoEvents();
			// Re-adding a document already held is a no-op, which keeps the list free of
			// duplicates.
			if (documents.Contains(doc))
				return;

			// A document already in the InDesign book is only recorded here; it is not re-added,
			// moved or saved.
			if (DocExistsInBook(doc.Fullname))
			{
				documents.Add(doc);
				System.Windows.Forms.Application.DoEvents();
				return;
			}

			System.Windows.Forms.Application.DoEvents();
			var newBookContent = IdBook.BookContents.Add(doc.Fullname, -1);
			if (IsCanonical(newBookContent))
			{
				// This book is canonical, we need to put it into its correct place in canonical order in the book.
				var newBookContentValue = GetBookContentValue(newBookContent);
				if (newBookContentValue > 0) // Otherwise just leave it where it is.
				{
					InDesign.BookContent previousContent = null;
					var prevContentValue = -1;
					// The last entry is skipped because BookContents.Add with -1 appended the new
					// content at the end, so that entry is the new content itself.
					foreach (var bookContent in IdBook.BookContents.IDToList().Take(IdBook.BookContents.Count - 1))
					{
						if (!IsCanonical(bookContent)) continue;

						int value = GetBookContentValue(bookContent);
						if (value > newBookContentValue)
						{
							// We've found the first book with a higher value, put it in front of that one.
							newBookContent.Move(InDesign.idLocationOptions.idBefore, bookContent);
							// Reset so the move after previousContent below is not also done; the
							// new content has already been placed.
							prevContentValue = -1;
							break;
						}

						// We need the one with the highest value that is lower than this one.
						// At the end of the search, if prevContentValue is > 0, we will move the book after previousContent.
						if (value <= prevContentValue) continue;

						prevContentValue = value;
						previousContent = bookContent;
					}

					// A value of zero or less means no canonical content with a lower positive
					// value was found, so the new content stays at the end.
					if (prevContentValue > 0)
						// We have not inserted the book before some other one of higher value, so put
						// it after the one of highest value lower than this one.
						newBookContent.Move(InDesign.idLocationOptions.idAfter, previousContent);
				}
			}

			// I have brand new book contents, so I should wait for it to finish any updating it needs to do
			// on a background thread before saving it or closing it.
			IDUtilities.WaitForDocToSettle(doc.IdDoc);
			this.Save();
			documents.Add(doc);
			System.Windows.Forms.Application.DoEvents();
		}

		/// <summary>
		/// COM failures during saving are checked for a closed book or closed InDesign and
		/// otherwise logged, not rethrown; with saveDocs, a failure on one document stops the
		/// remaining documents from being saved.
		/// </summary>
		public void Save(bool saveDocs = false)
		{
			try
			{
				IdBook.Save();
				if (saveDocs)
				{
					documents.ForEach(doc => doc.Save());
				}
			}
			catch (System.Runtime.InteropServices.COMException c)
			{
				InvalidPADataException.CheckAndScoldForClosingBook(c);
				InvalidPADataException.CheckAndScoldForClosingInDesign(c);
				PtxUtils.ErrorUtils.LogException(c);
			}
		}

		public bool AutomaticPagination
		{
			get
			{
				return IdBook.AutomaticPagination;
			}
			set
			{
				if (IdBook.AutomaticPagination != value)
				{
					// Only changes the setting when it differs, avoiding a needless COM call.
					System.Threading.Thread.Sleep(10);
					try
					{
						IdBook.AutomaticPagination = value;
					}
					catch (System.Runtime.InteropServices.COMException ex)
					{
						// This HRESULT (0x80010105) is turned into a message saying InDesign
						// appears to have crashed; any other COM error is rethrown unchanged.
						if (ex.ErrorCode == -2147417851)
						{
							throw new InvalidPADataException("It appears that InDesign crashed. If this happens repeatedly, one of the other InDesign documents in this InDesign book might be corrupted.",
								Localizer.Str("It appears that InDesign crashed. If this happens repeatedly, one of the other InDesign documents in this InDesign book might be corrupted."));
						}

						throw;
					}
				}
			}
		}

		// Gets the filename (including suffix, but not path) of the book. (Includes the .indb suffix).
		public string Name()
		{
			return IdBook.Name;
		}

		// Gets the filename (not including suffix or path) of the book. (Removes the .indb suffix).
		public string NameNoSuffix()
		{
			// Every occurrence of ".indb" is removed, not only a trailing one, and the match is
			// case sensitive.
			return Name().Replace(".indb", "");
		}

		public void RemoveDocument(string fullName)
		{
			foreach (BookContent bookContent in IdBook.BookContents.IDToList())
			{
				// Paths are compared ignoring case under the current culture; only the first match
				// is deleted.
				if (bookContent.FullName.Equals(fullName, StringComparison.CurrentCultureIgnoreCase))
				{
					bookContent.Delete();
					Save();
					return;
				}
			}
		}

		public int BookIndex(string fullName)
		{
			// InDesign collections are 1-based, so the result is 1 to Count when found and 0 means
			// the path is not in the book.
			for (int i = 1; i <= IdBook.BookContents.Count; ++i)
			{
				if (IdBook.BookContents.IDItem(i).FullName.Equals(fullName, StringComparison.CurrentCultureIgnoreCase))
				{
					return i;
				}
			}

			return 0;
		}

		public void UpdateNumbers()
		{
			IdBook.UpdateAllNumbers();
		}

		public bool DocExistsInBook(string fullName)
		{
			return IdBook.BookContents.IDToList().Any(bookContent => bookContent.FullName.Equals(fullName, StringComparison.CurrentCultureIgnoreCase));
		}

		public override string ToString()
		{
			return IdBook.Name;
		}
	}

	public class PAColumn
	{
		// Private
		readonly IDTextFrame idCol;
		readonly AdjustmentProperties adjustmentProps;
		readonly int paragraphCount;
		readonly List<PAParagraph> paParagraphs;

		public PAColumn(IDTextFrame idCol, AdjustmentProperties adjustmentProperties)
		{
			this.idCol = idCol;
			adjustmentProps = adjustmentProperties;
			// The frame must settle before paragraphs are counted, because paragraphCount and the
			// PAParagraph list are fixed here and not refreshed later.
			IDUtilities.WaitForFrameToSettle(idCol);
			paragraphCount = idCol.Paragraphs.Count;
			paParagraphs = new List<PAParagraph>();
			for (int i = 1; i <= paragraphCount; ++i)
			{
				paParagraphs.Add(new PAParagraph(idCol.Paragraphs.IDItem(i), adjustmentProps));
			}
		}

		public List<PAParagraph> ParasInColumn()
		{
			return paParagraphs;
		}

		/// <summary>
		/// Shrinks paragraphs from last to first, one step each pass, until one step changes the
		/// line count in a way that pulls text back into this column, or none can shrink further.
		/// </summary>
		public bool Shrink(bool skip1StParaIfItSpans, bool justOneLine, bool resetUnsuccessfulWhenDone = true)
		{
			var nextParaNum = -1;
			return Shrink(skip1StParaIfItSpans, justOneLine, ref nextParaNum, resetUnsuccessfulWhenDone);
		}

		// nextParaNum is input/output: the paragraph to start with, and on return the one to continue with.
		public bool Shrink(bool skip1StParaIfItSpans, bool justOneLine, ref int nextParaNum, bool resetUnsuccessfulWhenDone = true)
		{
			InDesign.InsertionPoint refPoint = null;
			var shrinkResult = false;
			var n = 0;

			// nextParaNum is clamped to -1 up to paragraphCount - 1; -1 means start from the last
			// paragraph.
			if (nextParaNum < -1)
				nextParaNum = -1;

			if (nextParaNum >= paragraphCount)
				nextParaNum = paragraphCount - 1;

			// Note: linesBeforeChange counts the number of lines on the current column.
			var linesBeforeChange = idCol.Lines.Count;

			// Without a usable first line in the next frame there is no reference point to watch,
			// so success falls back to detecting any line change in this column.
			if (justOneLine == false)
			{
				if (idCol.NextTextFrame == null)
					justOneLine = true;
				else if (idCol.IDNextTextFrame(false).Lines.Count == 0)
					justOneLine = true;
				else
				{
					refPoint = idCol.IDNextTextFrame(false).Lines.IDFirst().InsertionPoints.IDFirst();
					if (refPoint == null)
						justOneLine = true;
					else
					{
						var tempParent = IDUtilities.MyParentTextFrame(refPoint);
						if (tempParent == null)
							justOneLine = true;
						else if (string.IsNullOrWhiteSpace(tempParent.IDContents()))
							justOneLine = true;
					}
				}
			}

			var leave = false;
			while (!leave)
			{
				PAGlobal.CheckCancel();

				var completed = true;
				for (n = paragraphCount - 1; n >= 0; n--)
				{
					if (nextParaNum > -1)
					{
						// The start paragraph applies only once; later passes begin again from the
						// last paragraph.
						n = nextParaNum;
						nextParaNum = -1;
						completed = false;
					}
					PAGlobal.CheckCancel();

					var skip = false;
					// A first paragraph whose first line sits in an earlier frame is skipped so
					// text outside this column is not altered.
					if (0 == n && skip1StParaIfItSpans &&
						IDUtilities.MyParentTextFrame(paParagraphs[n].Par.Lines.FirstItem()).Id != idCol.Id)
						skip = true;

					if (!skip)
						skip = !IDUtilities.ParaMayBeModified(paParagraphs[n].Par, IDUtilities.ParaModificationTypes.PmtShrink);

					if (!skip && paParagraphs[n].ShrinkOnce().LinesChanged &&
					    (justOneLine || IDUtilities.MyParentTextFrame(refPoint)?.Id == idCol.Id))
					{
						shrinkResult = true;
						leave = true;
						break;
					}

					// A changed line count in this column also counts as success even when this
					// paragraph's own lines did not change.
					if (linesBeforeChange != idCol.Lines.Count &&
					    (justOneLine || IDUtilities.MyParentTextFrame(refPoint)?.Id == idCol.Id))
					{
						// Moved a line to the other column.
						shrinkResult = true;
						leave = true;
						break;
					}

					if (!skip && !paParagraphs[n].AtMinShrink())
						completed = false;

				} // end of for loop iterating from last to first paragraph.

				// Stops only after a full pass in which every paragraph that may be modified is at
				// its minimum, so the loop cannot spin forever.
				if (!leave && completed)
					// Really, none of them can shrink.
					break;
			} // end of outer loop: while(!leave)

			if (resetUnsuccessfulWhenDone)
				ResetToSuccessfulValues();
			// After a successful break this points to the paragraph before the one that worked;
			// after a full pass n is -1, so this gives -2, which the clamp turns into -1 on the
			// next call.
			nextParaNum = n - 1; // So next iteration can start where we left off.
			return shrinkResult;
		}

		public bool Expand(bool skip1StParaIfItSpans, bool justOneLine, bool skipLastParaIfItSpans, bool resetUnsuccessfulWhenDone = true)
		{
			int nextParaNum = -1;
			return Expand(skip1StParaIfItSpans, justOneLine, skipLastParaIfItSpans, ref nextParaNum, resetUnsuccessfulWhenDone);
		}

		/// <summary>
		/// Expands paragraphs from last to first until the start of this column's last line moves
		/// to another frame, or, with justOneLine, until any paragraph's line count changes.
		/// </summary>
		public bool Expand(bool skip1StParaIfItSpans, bool justOneLine, bool skipLastParaIfItSpans, ref int nextParaNum, bool resetUnsuccessfulWhenDone = true)
		{
			int n = 0;

			if (nextParaNum < -1)
				nextParaNum = -1;

			if (nextParaNum >= paragraphCount)
				nextParaNum = paragraphCount - 1;

			if (idCol.Lines.Count == 0)
			{
				return false;
			}

			// Pulling from the start of the last line.
			InDesign.InsertionPoint refPoint = idCol.Lines.IDLast().InsertionPoints.IDFirst();

			var leave = false;
			while (!leave)
			{
				PAGlobal.CheckCancel();

				var completed = true;
				for (n = paragraphCount - 1; n >= 0; n--)
				{
					if (nextParaNum >= 0)
					{
						n = nextParaNum;
						nextParaNum = -1;
						// A pass that started part-way is not treated as complete, so one more
						// full pass runs before giving up.
						completed = false;
					}
					PAGlobal.CheckCancel();

					var skip = false;
					if (0 == n && skip1StParaIfItSpans &&
						IDUtilities.MyParentTextFrame(FirstParagraph().Lines.FirstItem()).Id != idCol.Id)
						skip = true;

					if (n == paragraphCount - 1 && skipLastParaIfItSpans &&
						IDUtilities.MyParentTextFrame(LastParagraph().Lines.LastItem()).Id != idCol.Id)
						skip = true;

					if (!skip)
						skip = !IDUtilities.ParaMayBeModified(paParagraphs[n].Par, IDUtilities.ParaModificationTypes.PmtExpand);

					if (!skip && paParagraphs[n].ExpandOneIncrement().LinesChanged)
					{
						if (justOneLine)
						{
							leave = true;
							completed = false;
							break;
						}
					}

					// The reference point leaving this frame or ending in overset text means a
					// line was pushed out, which is the success condition.
					if (IDUtilities.MyParentTextFrame(refPoint) == null)
					{
						leave = true;
						completed = false;
						break;
					}

					if (IDUtilities.MyParentTextFrame(refPoint).Index != idCol.Index)
					{
						leave = true;
						completed = false;
						break;
					}

					if (!skip && !paParagraphs[n].AtMaxExpansion())
						// This paragraph could still expand.
						completed = false;
				}

				if (!leave && completed)
					// Really, none of them can expand
					break;
			} // end of loop while (!leave)

			if (resetUnsuccessfulWhenDone)
				ResetToSuccessfulValues();
			nextParaNum = n - 1;
			// Success is reported as leaving early, so it is false only when no paragraph could
			// expand further.
			return leave;
		}

		public bool ResetToDefaultValues()
		{
			foreach (var par in paParagraphs)
				par.ResetToDefaultValues();
			return true;
		}

		public void ResetToSuccessfulValues(bool skipFirstPara = false, bool skipLastPara = false)
		{
			foreach (var par in paParagraphs)
			{
				// Paragraphs are matched by their Index in the story, not by reference.
				if (par.Par.Index == paParagraphs.First().Par.Index && skipFirstPara)
					continue;
				if (par.Par.Index == paParagraphs.Last().Par.Index && skipLastPara)
					continue;
				par.ResetToSuccessfulValues();
			}
		}

		public void ResetToInitialValues()
		{
			foreach (var par in paParagraphs)
				par.ResetToInitialValues();
		}

		public int ParagraphCount()
		{
			return paParagraphs.Count;
		}

		public bool FirstParagraphChanged()
		{
			return ParagraphChanged(FirstParagraph());
		}

		static bool ParagraphChanged(InDesign.Paragraph par)
		{
			// A paragraph counts as changed when tracking, word spacing or glyph scaling differs
			// from its applied style beyond the PrettyDarnClose tolerance.
			return (!MathUtilities.PrettyDarnClose(IDUtilities.GetTracking(par), par.IDAppliedParagraphStyle().Tracking)
				|| !MathUtilities.PrettyDarnClose(par.DesiredWordSpacing, par.IDAppliedParagraphStyle().DesiredWordSpacing)
				|| !MathUtilities.PrettyDarnClose(par.DesiredGlyphScaling, par.IDAppliedParagraphStyle().DesiredGlyphScaling));
		}

		public bool LastParagraphChanged()
		{
			return ParagraphChanged(LastParagraph());
		}

		public bool FirstParagraphStillInColumn()
		{
			if (paParagraphs.Count == 0)
			{
				return false;
			}

			var stillInCol = false;
			var par = FirstParagraph();
			InDesign.Line firstPLine = par.Lines.IDLast();

			// With a single paragraph, any of its lines lying in this frame counts; otherwise only
			// the last line of the first paragraph is checked.
			if (idCol.Paragraphs.Count == 1)
			{
				for (var ind = 1; ind <= par.Lines.Count; ++ind)
				{
					firstPLine = par.Lines.IDItem(ind);
					var firstPLineTextFrame = IDUtilities.MyParentTextFrame(firstPLine);
					if (firstPLineTextFrame == null)
					{
						return false;
					}
					if (firstPLineTextFrame.Index == idCol.Index)
					{
						stillInCol = true;
						break;
					}
				}
			}
			else
				stillInCol = IDUtilities.MyParentTextFrame(firstPLine) != null && IDUtilities.MyParentTextFrame(firstPLine).TextFrameIndex == idCol.TextFrameIndex;
			return stillInCol;
		}

		public bool LastParagraphStillInColumn()
		{
			if (paParagraphs.Count == 0)
			{
				return false;
			}

			var stillInCol = false;
			var par = LastParagraph();
			InDesign.Line lastPLine = par.Lines.IDFirst();

			if (idCol.Paragraphs.Count == 1)
			{
				for (var ind = 1; ind <= par.Lines.Count; ++ind)
				{
					lastPLine = par.Lines.IDItem(ind);
					if (IDUtilities.MyParentTextFrame(lastPLine) != null && IDUtilities.MyParentTextFrame(lastPLine).Index == idCol.Index)
					{
						stillInCol = true;
						break;
					}
				}
			}
			else if (((InDesign.Objects)lastPLine.ParentTextFrames).Count > 0)
				stillInCol = IDUtilities.MyParentTextFrame(lastPLine) != null && IDUtilities.MyParentTextFrame(lastPLine).TextFrameIndex == idCol.TextFrameIndex;
			return stillInCol;
		}

		public bool FirstParagraphSpansColumns()
		{
			var par = FirstParagraph();
			if (par == null)
				return false;
			var parentTextFrame = IDUtilities.MyParentTextFrame(par.Lines.FirstItem());
			if (parentTextFrame == null)
				return false;
			return !(parentTextFrame.Id == idCol.Id);
		}

		public InDesign.Paragraph FirstParagraph()
		{
			PAParagraph first = paParagraphs.FirstOrDefault();
			return first?.Par;
		}

		public InDesign.Paragraph LastParagraph()
		{
			// Throws when the column has no paragraphs, unlike FirstParagraph which returns null.
			return paParagraphs.Last().Par;
		}

		public bool LastParagraphSpansColumns()
		{
			IDTextFrame parentTextFrame = IDUtilities.MyParentTextFrame(LastParagraph().Lines.LastItem());
			// A last line with no parent frame, such as overset text, is treated as spanning.
			if (parentTextFrame == null)
				return true;
			return !(parentTextFrame.Id == idCol.Id);
		}

		public void ReplaceParagraph(PAParagraph paragraph)
		{
			for (int i = 0; i <= paragraphCount - 1; i++)
			{
				if (paParagraphs[i].Par.Index == paragraph.Par.Index)
				{
					paParagraphs[i] = paragraph;
					break;
				}
			}
		}

		public int ParagraphExistsInColumn(PAParagraph para)
		{
			for (int i = 0; i <= paragraphCount - 1; i++)
			{
				if (paParagraphs[i].Par.Index == para.Par.Index)
				{
					return i;
				}
			}
			return -1;
		}

		public bool LastParagraphIsDifferent()
		{
			// True when the frame's current last paragraph is no longer the one captured at
			// construction.
			return !(idCol.Paragraphs.IDLast().Index == LastParagraph().Index);
		}

		public bool ResetColHeight()
		{
			var bounds = idCol.IDGeometricBounds();
			// The bottom edge (index 2 of the geometric bounds) is reset to that of the frame
			// labelled "body" on the first page of the applied master; the other edges are kept.
			var bodyFrame = IDUtilities.GetFrameByLabel("body", ((InDesign.MasterSpread)IDUtilities.MyParentPage(idCol).AppliedMaster).Pages.IDFirst(), false);
			if (!MathUtilities.PrettyDarnClose(bounds[2], bodyFrame.IDGeometricBounds()[2]))
			{
				bounds[2] = bodyFrame.IDGeometricBounds()[2];
				idCol.GeometricBounds = bounds;
			}
			return true;
		}

		public override string ToString()
		{
			var dump = "";
			if (idCol != null)
				dump += "Column=" + PADebug.PrintLine(idCol.IDContents()) + "; ";
			if (adjustmentProps != null)
				dump += "Adjustments=" + BoolString(adjustmentProps.AllowGlyphScale) + BoolString(adjustmentProps.AllowTracking) + BoolString(adjustmentProps.AllowWordSpacing) + "; ";
			if (paParagraphs != null)
				dump += "Count(ParasInColumn)=" + paParagraphs.Count + "; ";
			dump += "NumParas=" + paragraphCount + "; ";
			return dump;
		}

		static string BoolString(bool b)
		{
			return b ? "T" : "F";
		}
	}

	static class IDClassUtilities
	{
		public static double[] DoubleArray(object gb)
		{
			// A value that is not an object array makes this cast throw; only null returns null.
			var boxed = (object[])gb;
			if (boxed == null)
				return null;
			return (from object o in boxed select (double)o).ToArray();
		}
	}
#endif
}
