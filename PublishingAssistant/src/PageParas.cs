using InDesign;
using NetLoc;
using PublishingAssistant;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using SIL.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant
{
	public class PageParas
	{
		private readonly Page idPage;
		private readonly List<IDTextFrame> bodyFrames;
		private readonly IDTextFrame introFrame;
		private readonly PADocPreferences docPreferences;
		public readonly List<PAParagraph> ParasOnPage;
		private bool workingInIntro = false;
		private BreakingChanges breakingChanges;

		public PageParas(Page idPage, AdjustmentProperties adjustmentProps, bool onlyAppendedParas, PADocPreferences docPreferences,
			BreakingChanges breakingChanges)
		{
			// Diglot frames with no digit in their label are numbered from 2 downward, so the
			// first such frame becomes column 2 and the next column 1.
			const int primaryCol = 2;
			var secondaryCol = primaryCol;
			this.idPage = idPage;
			this.breakingChanges = breakingChanges;
			this.docPreferences = docPreferences;
			bodyFrames = new List<IDTextFrame>();
			foreach (IDTextFrame tf in idPage.TextFrames.IDToList())
				if (tf.Label.StartsWith("body", StringComparison.Ordinal))
				{
					// Characters after index 6 of the label are checked for "underintro"; when
					// found, that frame alone is used and scanning stops.
					if (onlyAppendedParas && tf.Label.Length > 6 && tf.Label.Substring(6).StartsWith("underintro", StringComparison.InvariantCultureIgnoreCase))
					{
						// We don't need to bother looking at the other body frames since there is no intro frame on this page.
						bodyFrames = new List<IDTextFrame>();
						bodyFrames.Add(tf);
						break;
					}
					var colNum = ColumnNumber(tf);
					if (docPreferences.Diglot && colNum == 0)
					{
						colNum = secondaryCol;
						secondaryCol--;
					}
					// Custom layouts number frames in the order found, since a frame may have been
					// cut and pasted and its label number cannot be relied on.
					if (docPreferences.JobType == JobTypes.CustomLayoutExtended || docPreferences.JobType == JobTypes.CustomLayoutStandard)
                    {
						// There could be frames not in order, since the user could cut a frame and paste it in later
						colNum = bodyFrames.Count + 1;
					}
					// Pads with nulls so a frame can be placed at its column index; a gap left
					// unfilled throws below as a missing body frame.
					while (bodyFrames.Count < colNum)
						bodyFrames.Add(null);
					bodyFrames[colNum - 1] = tf; // add in the same order everytime
				}
				else if (tf.Label.StartsWith("intro", StringComparison.Ordinal))
				{
					if (introFrame == null)
						introFrame = tf; // add the first one we see
					else
					{
						var g = introFrame.IDGeometricBounds();
						var g2 = tf.IDGeometricBounds();
						// Among several intro frames, the one with the larger sum of the first and
						// third bounds wins.
						if (g[0] + g[2] < g2[0] + g2[2])
							introFrame = tf; // we have a winner, and we didn't see position zed
					}
				}
			ParasOnPage = new List<PAParagraph>();
			int j = 1;
			for (int i = 0; i <= bodyFrames.Count - 1; i++)
			{
				IDTextFrame tf = bodyFrames[i];

				if (tf == null)
				{
					var msgEnglish = string.Format("A body frame is missing on page {0}. You may need to create the document again.", idPage.Name);
					var msgLoc = string.Format(Localizer.Str("A body frame is missing on page {0}. You may need to create the document again."), idPage.Name);
					throw new InvalidPADataException(msgEnglish, msgLoc);
				}
				int len = tf.Paragraphs.Count;
				if (len > 0 && tf.IDContents().Length > 0)
				{
					j = 1;
					// When a paragraph runs across columns it would otherwise be added twice, so
					// the first paragraph of the later column is skipped.
					if (i > 0 && tf.Paragraphs.IDFirst().Index == bodyFrames[i - 1].Paragraphs.IDLast().Index && bodyFrames[i - 1].IDContents().Length > 0)
					{
						j = 2;
						// Ignore the first para of this column since it is the same as the last para of the last column.
						// This happens with footnote extenders and pictures in cojoined-text jobs since PA keeps the order of pictures on a page the same for diglots.
					}
					for (int k = j; k <= len; k++)
						ParasOnPage.Add(new PAParagraph(tf.Paragraphs.IDItem(k), adjustmentProps, docPreferences.IsCJKJob));
				}
			}
			// Intro paragraphs are used only when the body frames yield none; workingInIntro then
			// redirects the first and last working frame to the intro frame.
			if (ParasOnPage.Count == 0 && introFrame != null)
			{
				var len = introFrame.Paragraphs.Count;
				if (len > 0 && introFrame.IDContents().Length > 0)
				{
					for (int k = 1; k <= len; k++)
						ParasOnPage.Add(new PAParagraph(introFrame.Paragraphs.IDItem(k), adjustmentProps, docPreferences.IsCJKJob));
				}
				workingInIntro = ParasOnPage.Count > 0;
			}
		}

		private IDTextFrame LastWorkingTextFrame => workingInIntro ? introFrame : bodyFrames.Last();
		private IDTextFrame FirstWorkingTextFrame => workingInIntro ? introFrame : bodyFrames.First();

		private static int ColumnNumber(IDTextFrame tf)
		{
			// Label character at index 4 is the column digit, e.g. "body2" gives 2; labels shorter
			// than 5 or without a 1–9 digit give 0.
			if (tf.Label.Length < 5)
				return 0;
			string s = tf.Label.Substring(4, 1);
			if (s[0] >= '1' && s[0] <= '9')
				return Convert.ToInt32(s);
			return 0;
		}

		public bool Shrink(bool skipFirstPara, bool resetUnsuccessfulWhenDone, bool onlyOneLine)
		{
			var workingPossibilities = new List<AdjustmentPossibility>();
			for (int i = 0; i < ParasOnPage.Count; i++)
				if (!(i == 0 && skipFirstPara))
				{
					if (ParasOnPage[i].Par.ParaMayBeModified(IDUtilities.ParaModificationTypes.PmtShrink))
						workingPossibilities.AddRange(ParasOnPage[i].ShrinkPossibilities());
				}
			if (workingPossibilities.Count == 0)
				return false;

			if (LastWorkingTextFrame.Lines.Count == 0)
				// Solving a hyphenation problem opens up room in the last column of the page, and this message will be sent when attempting to move
				// a line from the next page in an attempt to get a better last column. Possible solutions are to use Paragraph Shrink in the prior
				// column, or to get the next page and do a Paragraph Expand on it.
				throw new InvalidPADataException("Since the last column on this page is empty, nothing can be shrunk from the next page. Maybe you should use Paragraph Shrink.",
					Localizer.Str("Since the last column on this page is empty, nothing can be shrunk from the next page. Maybe you should use Paragraph Shrink."));
			// A reference on the last line that was in effect before this page was changed.
			var lastLineChar = LastWorkingTextFrame.Lines.IDLast().Characters.IDLast().InsertionPoints.IDFirst();
			bool lineChanged = false;
			while (true)
			{
				CancelUtilities.CheckCancel();
				var leastStrain = workingPossibilities.Min(a => a.Strain);
				// Stops once every possibility is at or near full strain of 1, so no paragraph is
				// squeezed past its limit.
				if (MathUtilities.PrettyDarnClose(leastStrain, 1) || leastStrain > 1) // can't contract it
					break;
				// Ties on strain go to the highest index, so later candidates are adjusted first.
				var ap = workingPossibilities.Where(a => a.Strain == leastStrain).MaxBy(a => a.Index);
				var ar = ap.Adjust();
				// Strain is refreshed after each step so the next minimum reflects the change just
				// made.
				ap.Strain = ap.CurrentStrain();
				if (ar.LinesChanged && onlyOneLine)
					// Any change causing a line change will do
				{
					lineChanged = true;
					break;
				}
				if (LastWorkingTextFrame.Lines.Count == 0) // the last line moved out of the frame
					break;

				var idp = lastLineChar.MyParentTextFrame();
				if (idp != null)
				{
					// Keeps going while the captured point stays on the last line of the same
					// frame; any other outcome ends the loop.
					if (lastLineChar.Lines.IDFirst().Index == LastWorkingTextFrame.Lines.IDLast().Index && idp.Id == LastWorkingTextFrame.Id)
						continue;
					lineChanged = true;
				}
				break;
			}
			if (resetUnsuccessfulWhenDone)
				ResetUnsuccessfulToInitialValues();
			return lineChanged;
		}
		public bool Expand(bool resetUnsuccessfulWhenDone, int secondsBeforeGivingUp, bool justOneLine)
		{
			var workingPossibilities = new List<AdjustmentPossibility>();
			for (int i = 0; i < ParasOnPage.Count; i++)
				if (!(i == 0 && StartOfParaInDifferentColumn(ParasOnPage[i].Par)))
				{
					if (ParasOnPage[i].Par.ParaMayBeModified(IDUtilities.ParaModificationTypes.PmtExpand))
						workingPossibilities.AddRange(ParasOnPage[i].ExpandPossibilities());
				}
			if (workingPossibilities.Count == 0)
				return false;

			// We need some way out, because otherwise we can get into an infinite loop. Apologies if our backup calculations error out to an infinite wait time.
			// Alternatively, it could be that the user has simply specified too thin columns.
			var fullCountDown = DateTime.Now + TimeSpan.FromSeconds(secondsBeforeGivingUp > 0 ? secondsBeforeGivingUp : 60 * 60);

			if (LastWorkingTextFrame.Lines.Count == 0)
				// A challenge for a page adjust that might have created a blank last column is when an expand operation should move a line into that column.
				// But as with the potential shrink problem above, PA has no way of saying that it all happened in this last column.
				throw new InvalidPADataException("Page Adjust attempts to move one line of text to the next page. Since the last column on this page is empty, there is nothing to move to the next page. Maybe you should use Paragraph Expand.",
					Localizer.Str("Page Adjust attempts to move one line of text to the next page. Since the last column on this page is empty, there is nothing to move to the next page. Maybe you should use Paragraph Expand."));
			// A reference on the last line that was in effect before this page was changed.
			var lastLineChar = LastWorkingTextFrame.Lines.IDLast().Characters.IDFirst().InsertionPoints.IDFirst();
			bool lineChanged = false;
			do
			{
				CancelUtilities.CheckCancel();
				var leastStrain = workingPossibilities.Min(a => a.Strain);
				if (MathUtilities.PrettyDarnClose(leastStrain, 1) || leastStrain > 1) // can't expand it any farther
					break;
				var ap = workingPossibilities.Where(a => a.Strain == leastStrain).MaxBy(a => a.Index);
				var ar = ap.Adjust();
				ap.Strain = ap.CurrentStrain();
				if (ar.LinesChanged && justOneLine)
				// Any change causing a line change will do, if justOneLine is specified.
				{
					lineChanged = true;
					break;
				}

				var idp = lastLineChar.MyParentPage();
				// Success is when the captured first character of the last line is no longer on
				// this page.
				if (idp == null || idp.Id != idPage.Id) // the last line moved off the page
				{
					lineChanged = true;
					break;
				}
			} while (DateTime.Now <= fullCountDown);
			if (resetUnsuccessfulWhenDone)
				ResetUnsuccessfulToInitialValues();
			return lineChanged;
		}
		public void ResetUnsuccessfulToInitialValues()
		{
			foreach (var par in ParasOnPage)
				if (!par.SuccessHappened)
					par.ResetToInitialValues();
		}
		public void ResetToInitialValues()
		{
			// Last to first so a cancel during the reset leaves earlier paragraphs untouched.
			for (int i = ParasOnPage.Count - 1; i >= 0; i--) // Last to first so Cancel can be handled meaningfully.
				ParasOnPage[i].ResetToInitialValues();
		}

		public bool ResetToDefaultValues(bool beCarefulWithFirstParagraph)
		{
			for (int i = 0; i <= ParasOnPage.Count - 1; i++)
			{
				// A first paragraph that spans columns or pages is left as it is: its reset would move the text of the column or page before.
				if (i == 0 && beCarefulWithFirstParagraph && StartOfParaInDifferentColumn(ParasOnPage[0].Par))
					continue;
				ParasOnPage[i].ResetToDefaultValues();
			}
			return true;
		}

        public bool LastParaIsDiff()
        {
			var par = this.LastWorkingTextFrame?.Paragraphs.IDLast()?.Index;
			return par != ParasOnPage.Last().Par.Index;
        }

		private bool StartOfParaInDifferentColumn(Paragraph p)
		{
			var s1 = p.Lines.IDFirst().IDContents();
			var s2 = FirstWorkingTextFrame.Lines.IDFirst().IDContents();
			// Compares line text only, so two different lines with identical text count as the
			// same column start.
			if (s1 != s2)
				return true;
			return false;
		}
	}
}
