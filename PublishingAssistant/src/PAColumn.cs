using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using JetBrains.Annotations;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using SIL.Extensions;

namespace PublishingAssistant
{
	/// <summary>
	///     This class is a helper class which could be used to keep track of state info about a column,
	///     and its component paragraphs. Each <see cref="PAColumn" /> object owns an array of <see cref="PAParagraph" /> objects
	///     which hold the adjustment records for each paragraph in the column. There is no requirement that the
	///     <see cref="PAColumn" />  objects all exist at once; all the needed info is stored by the InDesign paragraphs.
	/// </summary>
	public class PAColumn
	{
		private readonly IDTextFrame idCol;
		private readonly AdjustmentProperties adjustmentProps;
		private readonly int paragraphCount;
		private readonly bool isCJKJob;

		private readonly List<PAParagraph> paParagraphs;

		public PAColumn([NotNull] IDTextFrame idCol, [NotNull] AdjustmentProperties adjustmentProperties, bool isCJKJob)
		{
			this.idCol = idCol;
			this.isCJKJob = isCJKJob;
			adjustmentProps = adjustmentProperties;
			paParagraphs = new List<PAParagraph>();
			foreach (Paragraph paragraph in idCol.Paragraphs.IDToEnumerable())
				paParagraphs.Add(new PAParagraph(paragraph, adjustmentProps, this.isCJKJob ));
			
			paragraphCount = paParagraphs.Count;
		}

		public List<PAParagraph> ParasInColumn()
		{
			return paParagraphs;
		}

		/// <summary>
		/// Returns true only when an adjustment changed the line count; justOneLine is not
		/// consulted because the loop stops at the first change anyway.
		/// </summary>
		public bool Shrink(bool skip1StParaIfItSpans, bool justOneLine, bool resetUnsuccessfulWhenDone = true)
		{
			// No shrinking if doing Asian language versions.
			if (isCJKJob)
				return false;

			var allProspects = new List<AdjustmentPossibility>();
			// The first paragraph is skipped only when skip1StParaIfItSpans is set and it starts
			// in another frame.
			for (var i = 0; i < paragraphCount; i++)
				if (!(i == 0 && skip1StParaIfItSpans) ||
				     IDUtilities.MyParentTextFrame(FirstParagraph().Lines.IDFirst()).Id == idCol.Id)
					if (IDUtilities.ParaMayBeModified(paParagraphs[i].Par,
							IDUtilities.ParaModificationTypes.PmtShrink))
						allProspects.AddRange(paParagraphs[i].ShrinkPossibilities());

			if (!allProspects.Any())
				return false;
			var success = false;
			AdjustmentResult result;
			do
			{
				CancelUtilities.CheckCancel();
				// The least strained adjustment is tried first; among ties the highest Index wins.
				// A strain at or near 1 means every option has used up its allowance.
				var leastStrain = allProspects.Min(a => a.Strain);
				if (leastStrain.PrettyDarnClose(1) || leastStrain > 1) // no adjustment left within the allowed strain, quit
					goto exitAll;
				var target = allProspects.Where(a => a.Strain == leastStrain).MaxBy(a => a.Index);
				result = target.Adjust();
				// Updating the strain after each attempt lets an adjustment with no effect be
				// passed over for cheaper ones until it reaches the limit.
				target.Strain = target.CurrentStrain();
			} while (!result.LinesChanged); // if target has no effect, toss it aside and continue

			success = true;
		exitAll:
			if (resetUnsuccessfulWhenDone)
				ResetToSuccessfulValues();
			return success;
		}

		public bool Expand(bool skip1StParaIfItSpans, bool justOneLine, bool skipLastParaIfItSpans,
			bool resetUnsuccessfulWhenDone = true)
		{
			// No expanding if doing Asian language version for now.
			if (isCJKJob)
				return false;

			var allProspects = new List<AdjustmentPossibility>();
			for (var i = 0; i < paragraphCount; i++)
				if (!(i == 0 && skip1StParaIfItSpans) ||
				     IDUtilities.MyParentTextFrame(FirstParagraph().Lines.IDFirst()).Id == idCol.Id)
				{
					// The last paragraph is skipped when requested and it ends outside this frame
					// or in no frame.
					if (i == paragraphCount - 1 && skipLastParaIfItSpans)
					{
						var pFrame = IDUtilities.MyParentTextFrame(LastParagraph().Lines.IDLast());
						if (pFrame == null || pFrame.Id != idCol.Id)
							continue;
					}

					if (IDUtilities.ParaMayBeModified(paParagraphs[i].Par,
						IDUtilities.ParaModificationTypes.PmtExpand))
						allProspects.AddRange(paParagraphs[i].ExpandPossibilities());
				}

			var success = false;
			if (allProspects.Count == 0)
				return false;
			AdjustmentResult result;
			do
			{
				CancelUtilities.CheckCancel();
				var leastStrain = allProspects.Min(a => a.Strain);
				if (leastStrain.PrettyDarnClose(1) || leastStrain > 1) // no adjustment left within the allowed strain, quit
					goto exitAll;
				var target = allProspects.Where(a => a.Strain == leastStrain).MaxBy(a => a.Index);
				result = target.Adjust();
				target.Strain = target.CurrentStrain();
			} while (!result.LinesChanged || !justOneLine); // if target has no effect, toss it aside and continue

			success = true;
		exitAll:
			if (resetUnsuccessfulWhenDone)
				ResetToSuccessfulValues();
			return success;
		}

		public bool ResetToDefaultValues()
		{
			foreach (PAParagraph paragraph in paParagraphs)
				paragraph.ResetToDefaultValues();
			return true;
		}

		public void ResetToSuccessfulValues(bool skipFirstPara = false, bool skipLastPara = false)
		{
			foreach (PAParagraph paragraph in paParagraphs)
				if (paragraph.Par.Index != paParagraphs.First().Par.Index || !skipFirstPara)
					if (paragraph.Par.Index != paParagraphs.Last().Par.Index || !skipLastPara)
						paragraph.ResetToSuccessfulValues();
		}

		public void ResetToInitialValues()
		{
			foreach (PAParagraph paragraph in paParagraphs)
			{
				paragraph.ResetToInitialValues();
			}
		}

		public int ParagraphCount()
		{
			return paParagraphs.Count;
		}

		public bool FirstParagraphChanged()
		{
			return ParagraphChanged(FirstParagraph());
		}

		private static bool ParagraphChanged(Paragraph par)
		{
			// Check to see if properties are different from the defaults the paragraph style has.
			return
				!IDUtilities.GetTracking(par).PrettyDarnClose(par.IDAppliedParagraphStyle().Tracking) ||
				!par.DesiredWordSpacing.PrettyDarnClose(par.IDAppliedParagraphStyle().DesiredWordSpacing) ||
				!par.DesiredGlyphScaling.PrettyDarnClose(par.IDAppliedParagraphStyle().DesiredGlyphScaling)
				;
		}

		public bool LastParagraphChanged()
		{
			return ParagraphChanged(LastParagraph());
		}

		/// <summary>
		/// This routine would return false if the columns are being numbered across.
		/// </summary>
		/// <returns></returns>
		public bool FirstParagraphStillInColumn()
		{
			if (paParagraphs.Count == 0) // Paragraph list may be empty.
				return false;
			var par = FirstParagraph();
			var lastLine = par.Lines.IDLast();
			// A single paragraph in the frame may start before and end after it, so its own last
			// line can lie in another frame; each line is checked instead.
			if (idCol.Paragraphs.Count == 1)
			{
				// Really all we want to know is if the column contains any lines of this para.
				for (var i = 1; i <= par.Lines.Count; i++)
				{
					lastLine = par.Lines.IDItem(i);
					var pFrame = IDUtilities.MyParentTextFrame(lastLine);
					if (pFrame == null)
						return false;
					if (pFrame.Index == idCol.Index)
						return true;
				}
				return false;
			}
			return IDUtilities.MyParentTextFrame(lastLine) != null
				&& IDUtilities.MyParentTextFrame(lastLine).TextFrameIndex == idCol.TextFrameIndex;
		}

		public bool LastParagraphStillInColumn()
		{
			if (paParagraphs.Count == 0) // Paragraph list may be empty.
				return false;
			var par = LastParagraph();
			var firstLine = par.Lines.IDFirst();
			if (idCol.Paragraphs.Count == 1)
			{
				// Really all we want to know is if the column contains any lines of this para.
				for (var i = 1; i <= par.Lines.Count; i++)
				{
					firstLine = par.Lines.IDItem(i);
					if (IDUtilities.MyParentTextFrame(firstLine) != null && IDUtilities.MyParentTextFrame(firstLine).Index == idCol.Index)
						return true;
				}
				return false;
			}
			return firstLine.IDParentTextFrames().Count > 0 &&
			       IDUtilities.MyParentTextFrame(firstLine) != null &&
			       IDUtilities.MyParentTextFrame(firstLine).TextFrameIndex == idCol.TextFrameIndex;
		}

		public bool FirstParagraphSpansColumns()
		{
			var par = FirstParagraph();
			if (par == null)
				return false;
			var pFrame = IDUtilities.MyParentTextFrame(par.Lines.IDFirst());
			if (pFrame == null)
				return false;
			return pFrame.Id != idCol.Id;
		}

		public Paragraph FirstParagraph()
		{
			return paParagraphs.FirstOrDefault()?.Par;
		}

		public Paragraph LastParagraph() { return paParagraphs.Last().Par; }

		public bool LastParagraphSpansColumns()
		{
			var pFrame = IDUtilities.MyParentTextFrame(LastParagraph().Lines.IDLast());
			// A last line with no parent frame, such as overset text, is treated as spanning.
			if (pFrame == null)
				return true;
			return pFrame.Id != idCol.Id;
		}

		/// <summary>
		///     Because of the nature of PAParagraph, replacing one in the index means there are two PAParagraphs for the same
		///     InDesign Para, and the last one is the one that keeps track of the most recent changes and work
		///		done, so it may have recently modified the Spill value, for example.
		/// </summary>
		/// <param name="paragraph"></param>
		public void ReplaceParagraph(PAParagraph paragraph)
		{
			// The loop is bounded by the count taken in the constructor, which matches the list
			// because it is only ever replaced in place.
			for (var i = 0; i <= paragraphCount - 1; i++)
				if (paParagraphs[i].Par.Index == paragraph.Par.Index)
				{
					paParagraphs[i] = paragraph;
					return;
				}
		}

		/// <summary>
		/// Does this precise paragraph exist in the collection of paragraphs,
		/// presumably as a result of multiple PAParagraph objects being instantiated over time.
		/// </summary>
		/// <param name="para"></param>
		/// <returns></returns>
		public int ParagraphExistsInColumn(PAParagraph para)
		{
			for (var i = 0; i <= paragraphCount - 1; i++)
				if (paParagraphs[i].Par.Index == para.Par.Index)
					return i;
			return -1;
		}

		public bool LastParagraphIsDifferent() { return idCol.Paragraphs.IDLast().Index != LastParagraph().Index; }

		public bool ResetColHeight()
		{
			var oldBounds = idCol.IDGeometricBounds();
			// The column's top and bottom are reset to those of the frame labelled "body" on the
			// first page of the applied master; left and right are kept.
			var bodyFrame = IDUtilities.GetFrameByLabel("body", ((MasterSpread)IDUtilities.MyParentPage(idCol).AppliedMaster).Pages.IDFirst(), false);
			if (!oldBounds[2].PrettyDarnClose(bodyFrame.IDGeometricBounds()[2]))
			{
				oldBounds[2] = bodyFrame.IDGeometricBounds()[2];
				idCol.GeometricBounds = oldBounds;
			}
			if (!oldBounds[0].PrettyDarnClose(bodyFrame.IDGeometricBounds()[0]))
			{
				oldBounds[0] = bodyFrame.IDGeometricBounds()[0];
				idCol.GeometricBounds = oldBounds;
			}
			return true;
		}

		public override string ToString()
		{
			var s = "";
			if (idCol != null)
				s += "Column=" + PADebug.PrintLine(idCol.IDContents()) + "; ";
			if (adjustmentProps != null)
				s += "Adjustments=" + BoolString(adjustmentProps.AllowGlyphScale) + BoolString(adjustmentProps.AllowTracking)
				     + BoolString(adjustmentProps.AllowWordSpacing) + "; ";
			if (paParagraphs != null)
				s += "Count(ParasInColumn)=" + paParagraphs.Count + "; ";
			s += "NumParas=" + paragraphCount + "; ";
			return s;
		}

		private static string BoolString(bool b)
		{
			return b ? "T" : "F";
		}

	}
}
