using System.Linq;
using InDesign;
using JetBrains.Annotations;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>A paragraph that starts at the end of one frame and extends into another frame</summary>
	public class SpannedPara
	{
		/// <summary>
		/// The column where the script paragraph begins
		/// </summary>
		private readonly IDTextFrame beginColumn;
		/// <summary>
		/// The number of lines in beginColumn
		/// </summary>
		private readonly int beginColumnInitialLineCount;
		/// <summary>
		/// The position of the last line in beginColumn
		/// </summary>
		private readonly double beginColumnInitialLastBaseline;
		private readonly bool verticalLayout;
		/// <summary>
		/// The first hidden chapter on this page
		/// </summary>
		private readonly TextStyleRange firstHiddenChapterOnPage;
		/// <summary>
		/// The InDesign document
		/// </summary>
		private readonly Document idDoc;
		/// <summary>
		/// The page containing firstHiddenChapterOnPage
		/// </summary>
		private readonly Page currentPage;

		/// <summary>
		/// The paragraph in scripture text that starts at the end of one frame (customizeable)
		/// and continues into another frame
		/// </summary>
		[NotNull]
		public readonly PAParagraph FirstParagraph;

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// ClsPaSpannedPara cTor
		/// </summary>
		/// <param name="firstParagraph">The verse in firstParagraph.Pcol that extends into the
		/// next text column.</param>
		/// ------------------------------------------------------------------------------------
		public SpannedPara([NotNull] PAParagraph firstParagraph, Document idDoc, bool verticalLayout = false)
		{
			this.idDoc = idDoc;
			this.verticalLayout = verticalLayout;
			FirstParagraph = firstParagraph;

			Line lastLine = firstParagraph.Par.Lines.IDLast();

			// A last line in overflow has no frame or page, so the last line of the last frame
			// holding the paragraph is used in its place.
			if (lastLine.InOverflow())
			{
				lastLine = firstParagraph.Par.IDParentTextFrames().Last().Lines.IDLast();
				if (lastLine.InOverflow())
				{
					// Line items are counted from 1. The loop stops at the first overset line, and
					// the line before it gives the page for the message.
					int i = 1;
					while (!firstParagraph.Par.Lines.IDItem(i).InOverflow())
						i++;
					string pageNum = firstParagraph.Par.Lines.IDItem(i - 1).MyParentPage().Name;
					string engMsg = $"This document contains an overset line around page {pageNum}. Check it out in the story editor.";
					string msg = string.Format(Localizer.Str("This document contains an overset line around page {0}. Check it out in the story editor."), pageNum);
					throw new InvalidPADataException(engMsg, msg);
				}
			}

			currentPage = lastLine.MyParentPage();
			// The frame holding the paragraph's first line is the frame whose last line is watched
			// for change.
			beginColumn = firstParagraph.Par.Lines.IDFirst().MyParentTextFrame();
			beginColumnInitialLineCount = beginColumn.Lines.Count;
			// In vertical layout the horizontal offset of the last line stands in for the
			// baseline, so it is compared the same way later.
			if (this.verticalLayout)
				beginColumnInitialLastBaseline = beginColumn.Lines.IDLast().IDHorizontalOffset();
			else
				beginColumnInitialLastBaseline = IDUtilities.GetBaseline(beginColumn.Lines.IDLast());

			// Only the first hiddenChapter range found on the page is kept. Later checks compare
			// its Index against the first one found then.
			foreach (TextStyleRange tsr in firstParagraph.Par.MyInDesignSearchForTextStyleRanges("hiddenChapter", idDoc))
			{
				Page pg = tsr.MyParentPage();
				if (pg != null && pg.Name == currentPage.Name)
				{
					firstHiddenChapterOnPage = tsr;
					break;
				}
			}
		}

		/// <summary>Determines whether the first hidden chapter on the page is no longer the same one</summary>
		public bool FirstHiddenChapterOnPageHasChanged()
		{
			// With no hidden chapter on the page when this was built, there is nothing to compare,
			// so it counts as unchanged.
			if (firstHiddenChapterOnPage == null)
				return false;

			foreach (TextStyleRange tsr in FirstParagraph.Par.MyInDesignSearchForTextStyleRanges("hiddenChapter", idDoc))
			{
				// The first range on the page decides the result. A changed Index means the text
				// before it has reflowed.
				Page pg = tsr.MyParentPage();
				if (pg != null && pg.Name == currentPage.Name)
					return firstHiddenChapterOnPage.Index != tsr.Index;
			}
			return false;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// The last line in the previous text frame has changed if the starting frame now has
		/// a different number of lines or the last line has changed
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public bool PrevPgColHasChanged()
		{
			double bl;
			if (verticalLayout)
				bl = beginColumn.Lines.IDLast().IDHorizontalOffset();
			else
				bl = IDUtilities.GetBaseline(beginColumn.Lines.IDLast());
			// A changed line count alone is enough, even when the last baseline sits in the same
			// place within tolerance.
			return beginColumnInitialLineCount != beginColumn.Lines.Count ||
				!(beginColumnInitialLastBaseline.PrettyDarnClose(bl));
		}

		/// <summary>Determines whether the last line of the starting frame has moved</summary>
		public bool PrevPgColBottomHasChanged()
		{
			double bl;
			if (verticalLayout)
				bl = beginColumn.Lines.IDLast().IDHorizontalOffset();
			else
				bl = IDUtilities.GetBaseline(beginColumn.Lines.IDLast());
			// The line count is ignored here; only the position of the last line matters.
			return !(beginColumnInitialLastBaseline.PrettyDarnClose(bl));
		}

		/// <summary>Resets the first paragraph to its initial values</summary>
		public void ResetToInitialValues()
		{
			FirstParagraph.ResetToInitialValues();
		}
	}
}
