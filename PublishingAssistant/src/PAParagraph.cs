#region Using statements
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Linq;

#endregion

namespace PublishingAssistant
{
	/// <summary>
	/// There is a reference between the paragraphs and the lines.  The lines are numbered, one-based from 1 to the number of lines.
	/// When we adjust spacing, we vary several factors, like word spacing, glyph scaling, and tracking.  We are wanting to have
	/// as few lines as possible, and to fit as well as possible.  This wrapper allows us to walk through various values of these
	/// adjustments so that we can eliminate narrow lines or extra lines. Ultimately we choose the adjustment that fits the best.
	/// </summary>
	public class PAParagraph
	{
		double initialMinimumWordSpacing;
		double initialMaximumWordSpacing;
		double initialDesiredWordSpacing;
		double initialMinimumGlyphScaling;
		double initialMaximumGlyphScaling;
		double initialDesiredGlyphScaling;
		double initialTracking;
		double successfulMinimumWordSpacing;
		double successfulMaximumWordSpacing;
		double successfulDesiredWordSpacing;
		double successfulMinimumGlyphScaling;
		double successfulMaximumGlyphScaling;
		double successfulDesiredGlyphScaling;
		double successfulTracking;
		bool isCJKJob = false;
		readonly AdjustmentProperties adjustmentProps;

		/// <summary>
		/// This is the collection of unchangeable TextStyleRange items.
		/// </summary>
		readonly List<TextStyleRange> unchangableCharacterStyleTSRs;

		/// <summary>
		/// use this to remember the paragraph
		/// </summary>
		public readonly InDesign.Paragraph Par;

		/// <summary>
		/// initializes a new instance of the paragraph wrapper
		/// </summary>
		/// <param name="idPar">the paragraph we are wrapping</param>
		/// <param name="adjustmentProps">the properties of the job adjustment</param>
		/// <param name="isCJKJob">if this is a cjk job, we want to bypass attempts to micro-adjust things.</param>
		public PAParagraph(InDesign.Paragraph idPar, AdjustmentProperties adjustmentProps, bool isCJKJob)
		{
			Par = idPar;
			this.adjustmentProps = adjustmentProps;
			this.isCJKJob = isCJKJob;

			this.initialMinimumWordSpacing = Par.MinimumWordSpacing;
			initialMaximumWordSpacing = Par.MaximumWordSpacing;
			initialDesiredWordSpacing = Par.DesiredWordSpacing;
			MakeReasonable(ref initialMinimumWordSpacing, ref initialDesiredWordSpacing, ref initialMaximumWordSpacing, 90.0, 125);
			SafeAssignWordSpacing(initialMinimumWordSpacing, initialDesiredWordSpacing, initialMaximumWordSpacing, Par);

			initialMinimumGlyphScaling = Par.MinimumGlyphScaling;
			initialMaximumGlyphScaling = Par.MaximumGlyphScaling;
			initialDesiredGlyphScaling = Par.DesiredGlyphScaling;
			MakeReasonable(ref initialMinimumGlyphScaling, ref initialDesiredGlyphScaling, ref initialMaximumGlyphScaling, 97.0, 103.0);
			SafeAssignGlyphScaling(initialMinimumGlyphScaling, initialDesiredGlyphScaling, initialMaximumGlyphScaling, Par);

			initialTracking = IDUtilities.GetTracking(Par);

			CaptureSuccessfulParameters();

			unchangableCharacterStyleTSRs = new List<TextStyleRange>();
			if (Par.IDDropCapStyle().Name.StartsWith ("cnum", StringComparison.OrdinalIgnoreCase) ||
				Par.Characters.IDFirst().IDAppliedCharacterStyle().Name.StartsWith("cnum", StringComparison.OrdinalIgnoreCase))
			{
				var pTSRs = Par.TextStyleRanges;
				for (int i = 1; i <= pTSRs.Count; i++)
				{
					var pTsr = pTSRs.IDItem(i);
					if (pTsr.IDAppliedCharacterStyle().Name.StartsWith("cnumendspace", StringComparison.OrdinalIgnoreCase))
					{
						unchangableCharacterStyleTSRs.Add(pTsr);
						return;
					}
				}
			}
		}
		#region Properties

		/// <summary>
		/// Flag showing if we were successful with a particular adjustment.
		/// </summary>
		bool successHappened;

		/// <summary>
		/// Flag showing if we change something in the last adjustment.
		/// We need a separate flag, because changes could be undone by a new adjustment.
		/// </summary>
		public bool ChangeHappened;

		/// <summary>
		/// This shows if we changed something in our adjustment that caused the number of lines to change.
		/// </summary>
		public bool SuccessHappened
		{
			get
			{
				return successHappened;
			}
			set
			{
				CaptureSuccessfulParameters();
				successHappened = value;
			}
		}
		#endregion

		#region PAParagraph Public Methods
		/// <summary>
		/// This function will shrink the paragraph until it either fits one fewer line or until all possibilities are exhausted.
		/// Start at the left margins options.
		/// Next we shrink some spaces by different amounts to compress lines.
		/// </summary>
		/// <returns><c>true</c> if successful -- we shrank the paragraph to one line fewer, or <c>false</c> if we can't shrink enough.</returns>
		public bool Shrink()
		{
			int initialLines = Par.Lines.Count;

			// In order to expand that last line, we'll retract the paragraphs margins by adjusting the spaces in the paragraphs.
			// First we try to expand the normal spaces.
			while (!AtMinShrink())
			{
				CancelUtilities.CheckCancel();

				AdjustmentResult shrinkResult = ShrinkOnce();
				if (shrinkResult.LinesChanged)
				{
					if (Par.Lines.Count < initialLines)
					{
						return true;
					}
				}
			}
			ResetToInitialValues();
			return false;
		}

		/// <summary>
		/// And various attributes by an assortment of adjustments amounts.
		/// </summary>
		public AdjustmentResult ShrinkOnce()
		{
			// if we a CJK Paragraph then don't try to wiggle anything!
			if (isCJKJob)
			{
				return new AdjustmentResult();
			}
			bool spacingChanged = false;


			int initialLines = Par.Lines.Count;

			if (initialLines <= 1)
			{
				return new AdjustmentResult();
			}

			// First we will try to adjust regular word spaces
			if (adjustmentProps.AllowWordSpacing && Par.DesiredWordSpacing > adjustmentProps.MinWordSpacing)
			{
				double wordSpacing = Par.DesiredWordSpacing - adjustmentProps.InterWordAdjustAmount;
				if (wordSpacing < adjustmentProps.MinWordSpacing)
					wordSpacing = adjustmentProps.MinWordSpacing;

				// Set the minimum before the desired so we don't run into a collision.
				if ((Par.MinimumWordSpacing > wordSpacing) && (Par.MinimumWordSpacing > initialMinimumWordSpacing))
				{
					Par.MinimumWordSpacing = initialMinimumWordSpacing;
				}
				if (Par.MinimumWordSpacing > wordSpacing)
				{
					Par.MinimumWordSpacing = adjustmentProps.MinWordSpacing;  // We may be bringing the minimum down below what the original value was.
				}
				if (Par.MaximumWordSpacing < wordSpacing)
				{
					Par.MaximumWordSpacing = initialMaximumWordSpacing;  // Don't reset the max down, it's irrelevent if we are only shrinking.
				}
				if (!MathUtilities.PrettyDarnClose(Par.DesiredWordSpacing, wordSpacing))
				{
					Par.DesiredWordSpacing = wordSpacing;
					// ReSharper disable once RedundantAssignment  // Prefer to look it in this manner
					ChangeHappened = true;
					spacingChanged = true;
				}
				if (Par.Lines.Count != initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}
			}

			CancelUtilities.CheckCancel();
			if (adjustmentProps.AllowGlyphScale && Par.Lines.Count == initialLines && Par.DesiredGlyphScaling > adjustmentProps.MinGlyphScale)
			{
				double glyphScaling = Par.DesiredGlyphScaling - adjustmentProps.TextAdjustAmount * 0.3;  // Vary the glyph scaling 30% as much as other adjustments.
				if (glyphScaling < adjustmentProps.MinGlyphScale)
					glyphScaling = adjustmentProps.MinGlyphScale;

				// Set the minimum before the desired so we don't run into a collision.
				if ((Par.MinimumGlyphScaling > glyphScaling) && (Par.MinimumGlyphScaling > initialMinimumGlyphScaling))
				{
					Par.MinimumGlyphScaling = initialMinimumGlyphScaling;
				}
				if (Par.MinimumGlyphScaling > glyphScaling)
				{
					Par.MinimumGlyphScaling = adjustmentProps.MinGlyphScale;  // We may be bringing the minimum down below what the original value was.
				}
				if (Par.MaximumGlyphScaling < glyphScaling)
				{
					Par.MaximumGlyphScaling = initialMaximumGlyphScaling;  // Don't reset the max down, it's irrelevent if we are only shrinking.
				}
				if (!MathUtilities.PrettyDarnClose(Par.DesiredGlyphScaling, glyphScaling))
				{
					Par.DesiredGlyphScaling = glyphScaling;
					// ReSharper disable once RedundantAssignment  // Prefer to look it in this manner
					ChangeHappened = true;
					spacingChanged = true;
				}
				if (Par.Lines.Count != initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}
			}

			CancelUtilities.CheckCancel();
			if (adjustmentProps.AllowTracking && Par.Lines.Count == initialLines)
			{
				double tracking = IDUtilities.GetTracking(Par);
				if (tracking > adjustmentProps.MinTracking)
				{
					double newTracking = tracking - adjustmentProps.TextAdjustAmount;
					if (newTracking < adjustmentProps.MinTracking)
						newTracking = adjustmentProps.MinTracking;

					if (!MathUtilities.PrettyDarnClose(tracking, newTracking))
					{
						Par.Tracking = newTracking;
						// ReSharper disable once RedundantAssignment  // Prefer to look it in this manner
						ChangeHappened = true;
						spacingChanged = true;
					}

					ResetUnchangeableTsrValues();
					if (Par.Lines.Count != initialLines)
					{
						// The change produced the desired effect.  We didn't drop down or up too far.
						SuccessHappened = true;
						return new AdjustmentResult(true, true);
					}
				}
			}

			// If we did anything to no avail, then we need to switch strategies.
			if (AtMinShrink())
			{
				return new AdjustmentResult();
			}
			return new AdjustmentResult(spacingChanged, false);
		}


		private void CaptureSuccessfulParameters()
		{
			successfulMinimumWordSpacing = Par.MinimumWordSpacing;
			successfulMaximumWordSpacing = Par.MaximumWordSpacing;
			successfulDesiredWordSpacing = Par.DesiredWordSpacing;
			successfulMinimumGlyphScaling = Par.MinimumGlyphScaling;
			successfulMaximumGlyphScaling = Par.MaximumGlyphScaling;
			successfulDesiredGlyphScaling = Par.DesiredGlyphScaling;
			successfulTracking = IDUtilities.GetTracking(Par);
		}

		/// <summary>
		/// <c>true</c> if this paragraph will not shrink any more.
		/// </summary>
		public bool AtMinShrink()
		{
			if (isCJKJob)
			{
				// If we are a CJK job then we are not allowing any manual text microchanges, so return True.
				return true;
			}
			if (Par.Lines.Count <= 1)
			{
				return true;
			}
			if ((Par.DesiredWordSpacing - .000001 > adjustmentProps.MinWordSpacing && adjustmentProps.AllowWordSpacing) ||
				(Par.DesiredGlyphScaling - .000001 > adjustmentProps.MinGlyphScale && adjustmentProps.AllowGlyphScale) ||
				(IDUtilities.GetTracking(Par) - .000001 > adjustmentProps.MinTracking && adjustmentProps.AllowTracking))
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// This is the basic function to help us adjust our lines.
		/// </summary>
		/// <returns>a list of adjustment possibilities</returns>
		public List<AdjustmentPossibility> ExpandPossibilities()
		{
			List<AdjustmentPossibility> possibilities = new List<AdjustmentPossibility>();
			if (adjustmentProps.AllowWordSpacing || adjustmentProps.AllowGlyphScale || adjustmentProps.AllowTracking)
			{
				possibilities.Add(new AdjustmentPossibility(ExpandStrain(), Par.Index, ExpandSpacing, ExpandStrain));
			}
			return possibilities;
		}
		private AdjustmentResult ExpandSpacing()
		{
			double wsExpStrain = adjustmentProps.AllowWordSpacing ? WordSpacingExpandStrain() : double.MaxValue;
			double gExpStrain = adjustmentProps.AllowGlyphScale ? GlyphScalingExpandStrain() : double.MaxValue;
			double tExpStrain = adjustmentProps.AllowTracking ? TrackingExpandStrain() : double.MaxValue;

			double minExpStrain = Math.Min(Math.Min(wsExpStrain, gExpStrain), tExpStrain);

			if (minExpStrain >= wsExpStrain)
			{
				return ExpandWordSpacing();
			}
			if (minExpStrain >= gExpStrain)
			{
				return ExpandGlyphScaling();
			}
			return ExpandTracking();
		}

		/// <summary>
		/// This calculates how far each of the spacing setting are from their maximum amounts.
		/// </summary>
		/// <returns>bigger numbers are closer to the max, a value of 2 means go ahead and squish</returns>
		private double ExpandStrain()
		{
			double strain = 0;
			int numStrains = 0;

			if (adjustmentProps.AllowWordSpacing)
			{
				double wsStrain = WordSpacingExpandStrain();
				if (wsStrain < 2)
				{
					strain += wsStrain;
					numStrains++;
				}
			}
			if (adjustmentProps.AllowGlyphScale)
			{
				double gsStrain = GlyphScalingExpandStrain();
				if (gsStrain < 2)
				{
					strain += gsStrain;
					numStrains++;
				}
			}
			if (adjustmentProps.AllowTracking)
			{
				double tStrain = TrackingExpandStrain();
				if (tStrain < 2)
				{
					strain += tStrain;
					numStrains++;
				}
			}
			if (numStrains <= 0)
			{
				return 2;
			}
			return strain / numStrains;
		}

		/// <summary>
		/// This is the basic function to help us adjust our lines by shrinking this paragraph.
		/// </summary>
		/// <returns>a list of adjustment possibilities</returns>
		public List<AdjustmentPossibility> ShrinkPossibilities()
		{
			List<AdjustmentPossibility> possibilities = new List<AdjustmentPossibility>();
			if (adjustmentProps.AllowWordSpacing || adjustmentProps.AllowGlyphScale || adjustmentProps.AllowTracking)
			{
				possibilities.Add(new AdjustmentPossibility(ShrinkStrain(), Par.Index, ShrinkSpacing, ShrinkStrain));
			}
			return possibilities;
		}
		private AdjustmentResult ShrinkSpacing()
		{
			double wsShrinkStrain = adjustmentProps.AllowWordSpacing ? WordSpacingShrinkStrain() : double.MaxValue;
			double gShrinkStrain = adjustmentProps.AllowGlyphScale ? GlyphScalingShrinkStrain() : double.MaxValue;
			double tShrinkStrain = adjustmentProps.AllowTracking ? TrackingShrinkStrain() : double.MaxValue;

			double minShrinkStrain = Math.Min(Math.Min(wsShrinkStrain, gShrinkStrain), tShrinkStrain);

			if (minShrinkStrain >= wsShrinkStrain)
			{
				return ShrinkWordSpacing();
			}
			if (minShrinkStrain >= gShrinkStrain)
			{
				return ShrinkGlyphScaling();
			}
			return ShrinkTracking();
		}

		/// <summary>
		/// This calculates how far each of the spacing setting are from their maximum amounts.
		/// </summary>
		/// <returns>bigger numbers are closer to the max, a value of 2 means go ahead and squish</returns>
		private double ShrinkStrain()
		{
			double strain = 0;
			int numStrains = 0;

			if (adjustmentProps.AllowWordSpacing)
			{
				double wsStrain = WordSpacingShrinkStrain();
				if (wsStrain < 2)
				{
					strain += wsStrain;
					numStrains++;
				}
			}
			if (adjustmentProps.AllowGlyphScale)
			{
				double gsStrain = GlyphScalingShrinkStrain();
				if (gsStrain < 2)
				{
					strain += gsStrain;
					numStrains++;
				}
			}
			if (adjustmentProps.AllowTracking)
			{
				double tStrain = TrackingShrinkStrain();
				if (tStrain < 2)
				{
					strain += tStrain;
					numStrains++;
				}
			}
			if (numStrains <= 0)
			{
				return 2;
			}
			return strain / numStrains;
		}

		private double TrackingExpandStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = adjustmentProps.MaxTracking - paragraphStyle.Tracking;
			if (interval > 0)
			{
				return (IDUtilities.GetTracking(Par) - paragraphStyle.Tracking) / interval;
			}
			return 2;
		}
		private double TrackingShrinkStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = paragraphStyle.Tracking - adjustmentProps.MinTracking;
			if (interval > 0)
			{
				return (paragraphStyle.Tracking - IDUtilities.GetTracking(Par)) / interval;
			}
			return 2;
		}

		private double GlyphScalingExpandStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = adjustmentProps.MaxGlyphScale - paragraphStyle.DesiredGlyphScaling;
			if (interval > 0)
			{
				return (Par.DesiredGlyphScaling - paragraphStyle.DesiredGlyphScaling) / interval;
			}
			return 2;
		}
		private double GlyphScalingShrinkStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = paragraphStyle.DesiredGlyphScaling - adjustmentProps.MinGlyphScale;
			if (interval > 0)
			{
				return (paragraphStyle.DesiredGlyphScaling - Par.DesiredGlyphScaling) / interval;
			}
			return 2;
		}

		private double WordSpacingExpandStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = adjustmentProps.MaxWordSpacing - paragraphStyle.DesiredWordSpacing;
			if (interval > 0)
			{
				return (Par.DesiredWordSpacing - paragraphStyle.DesiredWordSpacing) / interval;
			}
			return 2;
		}
		private double WordSpacingShrinkStrain()
		{
			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			double interval = paragraphStyle.DesiredWordSpacing - adjustmentProps.MinWordSpacing;
			if (interval > 0)
			{
				return (paragraphStyle.DesiredWordSpacing - Par.DesiredWordSpacing) / interval;
			}
			return 2;
		}

		/// <summary>
		/// This will attempt to increase the spacing in this paragraph to expand it by one line.
		/// This function will tighten the speaking using a succession of exanding text by different amounts
		/// until either the paragraph is expanded to one fewer line than it was, enough attempts are made to recover
		/// from occasional bad choices, or we've alread expanded all we are supposed to.
		/// </summary>
		/// <returns><c>true</c> if successful, <c>false</c> if not successful</returns>
		public bool ExpandOneLine()
		{
			// In order to expand that last line, we'll retract the paragraphs margins by adjusting the spaces in the paragraphs.
			// First we try to expand the normal spaces.
			while (!AtMaxExpansion())
			{
				// Check to see if the user has tried to Cancel.
				CancelUtilities.CheckCancel();

				if (ExpandOneIncrement().LinesChanged)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					return true;
				}
			}
			ResetToInitialValues();
			return false;
		}

		/// <summary>
		/// Changing the spacing in this paragraph by one increment in each direction.
		/// This function will tighten the speaking using a succession of exanding text by different amounts
		/// until either the paragraph is expanded to one fewer line than it was, or enough attempts are made to
		/// recover from occasional bad choices.
		/// </summary>
		/// <returns><c>true</c> if the paragraph lines changed</returns>
		public AdjustmentResult ExpandOneIncrement()
		{
			// if we a CJK Paragraph then don't try to wiggle anything!
			if (isCJKJob)
			{
				return new AdjustmentResult();
			}
			bool spacingChanged = false;

			// First we will try to adjust regular word spaces
			if (adjustmentProps.AllowWordSpacing)
			{
				AdjustmentResult result1 = ExpandWordSpacing();
				if (result1.LinesChanged)
				{
					return result1;
				}
				if (result1.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			CancelUtilities.CheckCancel();

			if (adjustmentProps.AllowGlyphScale)
			{
				AdjustmentResult result2 = ExpandGlyphScaling();
				if (result2.LinesChanged)
				{
					return result2;
				}
				if (result2.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			CancelUtilities.CheckCancel();
			if (adjustmentProps.AllowTracking)
			{
				AdjustmentResult result3 = ExpandTracking();
				if (result3.LinesChanged)
				{
					return result3;
				}
				if (result3.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			if (AtMaxExpansion())
			{
				return new AdjustmentResult();
			}
			return new AdjustmentResult(spacingChanged, false);
		}
		/// <summary>
		/// Changing the spacing in this paragraph by one increment in each direction.
		/// This function will tighten the speaking using a succession of exanding text by different amounts
		/// until either the paragraph is expanded to one fewer line than it was, or enough attempts are made to
		/// recover from occasional bad choices.
		/// </summary>
		/// <returns><c>true</c> if the paragraph lines changed</returns>
		public AdjustmentResult ShrinkOneIncrement()
		{
			// if we a CJK Paragraph then don't try to wiggle anything!
			if (isCJKJob)
			{
				return new AdjustmentResult();
			}
			bool spacingChanged = false;

			// First we will try to adjust regular word spaces
			if (adjustmentProps.AllowWordSpacing)
			{
				AdjustmentResult result1 = ShrinkWordSpacing();
				if (result1.LinesChanged)
				{
					return result1;
				}
				if (result1.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			CancelUtilities.CheckCancel();

			if (adjustmentProps.AllowGlyphScale)
			{
				AdjustmentResult result2 = ShrinkGlyphScaling();
				if (result2.LinesChanged)
				{
					return result2;
				}
				if (result2.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			CancelUtilities.CheckCancel();
			if (adjustmentProps.AllowTracking)
			{
				AdjustmentResult result3 = ShrinkTracking();
				if (result3.LinesChanged)
				{
					return result3;
				}
				if (result3.SpacingChanged)
				{
					spacingChanged = true;
				}
			}
			if (AtMinShrink())
			{
				return new AdjustmentResult();
			}
			return new AdjustmentResult(spacingChanged, false);
		}

		private AdjustmentResult ExpandTracking()
		{
			if (IDUtilities.GetTracking(Par) < adjustmentProps.MaxTracking)
			{
				return ExpandAttributeOneIncrement(adjustmentProps.TextAdjustAmount,
					adjustmentProps.MaxTracking,
					() => { return IDUtilities.GetTracking(Par); },
					delegate(double x) { Par.Tracking = x; ResetUnchangeableTsrValues(); });
			}
			return new AdjustmentResult();
		}
		private AdjustmentResult ShrinkTracking()
		{
			if (IDUtilities.GetTracking(Par) > adjustmentProps.MinTracking)
			{
				return ShrinkAttributeOneIncrement(adjustmentProps.TextAdjustAmount,
					adjustmentProps.MinTracking,
					() => { return IDUtilities.GetTracking(Par); },
					delegate(double x) { Par.Tracking = x; ResetUnchangeableTsrValues(); });
			}
			return new AdjustmentResult();
		}

		private AdjustmentResult ExpandGlyphScaling()
		{
			if (Par.DesiredGlyphScaling < adjustmentProps.MaxGlyphScale)
			{
				int initialLines = Par.Lines.Count;

				double gScaling = Par.DesiredGlyphScaling + adjustmentProps.TextAdjustAmount * 0.3;
				if (gScaling > adjustmentProps.MaxGlyphScale)
					gScaling = adjustmentProps.MaxGlyphScale;

				if (Par.MinimumGlyphScaling > gScaling)
				{
					Par.MinimumGlyphScaling = initialMinimumGlyphScaling;
				}
				if ((Par.MaximumGlyphScaling < gScaling) && (Par.MaximumGlyphScaling < initialMaximumGlyphScaling))
				{
					Par.MaximumGlyphScaling = initialMaximumGlyphScaling;
				}
				if (Par.MaximumGlyphScaling < gScaling)
				{
					Par.MaximumGlyphScaling = adjustmentProps.MaxGlyphScale;
				}

				if (Par.Lines.Count > initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}

				return ExpandAttributeOneIncrement(adjustmentProps.TextAdjustAmount * 0.3,
						adjustmentProps.MaxGlyphScale,
						() => { return Par.DesiredGlyphScaling; },
						delegate(double x) { Par.DesiredGlyphScaling = x; });
			}
			return new AdjustmentResult();
		}
		private AdjustmentResult ShrinkGlyphScaling()
		{
			if (Par.DesiredGlyphScaling > adjustmentProps.MinGlyphScale)
			{
				int initialLines = Par.Lines.Count;

				double gScaling = Par.DesiredGlyphScaling - adjustmentProps.TextAdjustAmount * 0.3;
				if (gScaling < adjustmentProps.MinGlyphScale)
					gScaling = adjustmentProps.MinGlyphScale;

				if ((Par.MinimumGlyphScaling > gScaling) && (Par.MinimumGlyphScaling > initialMinimumGlyphScaling))
				{
					Par.MinimumGlyphScaling = initialMinimumGlyphScaling;
				}
				if (Par.MinimumGlyphScaling > gScaling)
				{
					Par.MinimumGlyphScaling = adjustmentProps.MinGlyphScale;
				}
				if (Par.MaximumGlyphScaling < gScaling)
				{
					Par.MaximumGlyphScaling = initialMaximumGlyphScaling;
				}

				if (Par.Lines.Count < initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}
				return ShrinkAttributeOneIncrement(adjustmentProps.TextAdjustAmount * 0.3,
						adjustmentProps.MinGlyphScale,
						() => { return Par.DesiredGlyphScaling; },
						delegate(double x) { Par.DesiredGlyphScaling = x; });
			}
			return new AdjustmentResult();
		}

		private AdjustmentResult ExpandWordSpacing()
		{
			if (Par.DesiredWordSpacing < adjustmentProps.MaxWordSpacing)
			{
				int initialLines = Par.Lines.Count;

				double wordSpacing = Par.DesiredWordSpacing + adjustmentProps.InterWordAdjustAmount;
				if (wordSpacing > adjustmentProps.MaxWordSpacing)
					wordSpacing = adjustmentProps.MaxWordSpacing;

				if (Par.MinimumWordSpacing > wordSpacing)
				{
					Par.MinimumWordSpacing = initialMinimumWordSpacing;
				}
				if ((Par.MaximumWordSpacing < wordSpacing) && (Par.MaximumWordSpacing < initialMaximumWordSpacing))
				{
					Par.MaximumWordSpacing = initialMaximumWordSpacing;
				}
				if (Par.MaximumWordSpacing < wordSpacing)
				{
					Par.MaximumWordSpacing = adjustmentProps.MaxWordSpacing;
				}

				if (Par.Lines.Count > initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}

				return ExpandAttributeOneIncrement(adjustmentProps.InterWordAdjustAmount,
					adjustmentProps.MaxWordSpacing,
					() => { return Par.DesiredWordSpacing; },
					delegate(double x) { Par.DesiredWordSpacing = x; });
			}
			return new AdjustmentResult();
		}

		private AdjustmentResult ShrinkWordSpacing()
		{
			if (Par.DesiredWordSpacing > adjustmentProps.MinWordSpacing)
			{
				int initialLines = Par.Lines.Count;

				double wordSpacing = Par.DesiredWordSpacing - adjustmentProps.InterWordAdjustAmount;
				if (wordSpacing < adjustmentProps.MinWordSpacing)
					wordSpacing = adjustmentProps.MinWordSpacing;

				if ((Par.MinimumWordSpacing > wordSpacing) && (Par.MinimumWordSpacing > initialMinimumWordSpacing))
				{
					Par.MinimumWordSpacing = initialMinimumWordSpacing;
				}

				if (Par.MinimumWordSpacing > wordSpacing)
				{
					Par.MinimumWordSpacing = wordSpacing;
				}
				if (Par.MaximumWordSpacing < wordSpacing)
				{
					Par.MaximumWordSpacing = initialMaximumWordSpacing;
				}

				if (Par.Lines.Count < initialLines)
				{
					// The change produced the desired effect.  We didn't drop down or up too far.
					SuccessHappened = true;
					return new AdjustmentResult(true, true);
				}

				return ShrinkAttributeOneIncrement(adjustmentProps.InterWordAdjustAmount,
					adjustmentProps.MinWordSpacing,
					() => { return Par.DesiredWordSpacing; },
					delegate(double x) { Par.DesiredWordSpacing = x; });
			}
			return new AdjustmentResult();
		}


		/// <summary>
		/// Adjusts the attribute with a couple of sub-attempts, then the caller can do more until the attribute is at its max or its lines have changed
		/// </summary>
		/// <param name="attributeAdjustment">the increment to adjust the attribute</param>
		/// <param name="maximumAttributeValue">the most we can adjust it</param>
		/// <param name="getAttribute">the function to use to get the attribute</param>
		/// <param name="setAttribute">a function to use to set attribute</param>
		/// <returns>the result of the adjustment</returns>
		private AdjustmentResult ExpandAttributeOneIncrement(double attributeAdjustment, double maximumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
		{
			int curLines = Par.Lines.Count;
			bool changeMade = false;

			double curAttribute = getAttribute();
			// First try the full adjustment amount in one jump
			Tuple<int, bool> returnData = ExpandAttributeToValue(curAttribute + attributeAdjustment, curLines, maximumAttributeValue, getAttribute, setAttribute);
			if (returnData.Item2)
				changeMade = true;
			if (returnData.Item1 > 1)
			{
				// If that jumped too many lines, then try it at two halfway values to help find the knee of the falling hurdle
				int binarySearchStopCounter = 0;
				double adjustment = attributeAdjustment;
				double minAttribute = curAttribute;
				double maxAttribute = curAttribute + adjustment;
				while (binarySearchStopCounter++ < 10)   // Normally it will break when the Max-Min value get's too small to matter.
				{
					double midPointAttribute = (minAttribute + maxAttribute) / 2;
					returnData = ExpandAttributeToValue(midPointAttribute, curLines, maximumAttributeValue, getAttribute, setAttribute);
					if (returnData.Item1 < 1)
					{
						minAttribute = midPointAttribute;
					}
					else if (returnData.Item1 > 1)
					{
						maxAttribute = midPointAttribute;
					}
					else
					{
						changeMade = true;
						break;
					}
				}
				if (returnData.Item1 < 1)
				{
					returnData = ExpandAttributeToValue(maxAttribute, curLines, maximumAttributeValue, getAttribute, setAttribute);
				}
			}
			if (returnData.Item1 > 0)
			{
				// If that jumped too few lines, just go to the next value.  (Makes the flowing text progress in increments.)
				changeMade = true;
			}
			if (Par.Lines.Count > curLines)
			{
				// The change produced the desired effect.  We didn't drop down or up too far.
				SuccessHappened = true;
				return new AdjustmentResult(true, true);
			}
			return new AdjustmentResult(changeMade, false); // Don't report that the spacing also changed, because in our wrappers we don't want to malign that attribute as a whole.
		}

		/// <summary>
		/// Adjusts the attribute with a couple of sub-attempts, then the caller can do more until the attribute is at its min or its lines have changed
		/// </summary>
		/// <param name="attributeAdjustment">the decrement to adjust the attribute</param>
		/// <param name="minimumAttributeValue">the least we can adjust it</param>
		/// <param name="getAttribute">the function to use to get the attribute</param>
		/// <param name="setAttribute">a function to use to set attribute</param>
		/// <returns>the result of the adjustment</returns>
		private AdjustmentResult ShrinkAttributeOneIncrement(double attributeAdjustment, double minimumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
		{
			int curLines = Par.Lines.Count;
			bool changeMade = false;

			double curAttribute = getAttribute();
			// First try the full adjustment amount in one jump
			Tuple<int, bool> returnData = ShrinkAttributeToValue(curAttribute - attributeAdjustment, curLines, minimumAttributeValue, getAttribute, setAttribute);
			if (returnData.Item2)
				changeMade = true;
			if (returnData.Item1 > 1)
			{
				// If that jumped too many lines, then try it at two halfway values to help find the knee of the falling hurdle
				int binarySearchStopCounter = 0;
				double adjustment = attributeAdjustment;
				double maxAttribute = curAttribute;
				double minAttribute = curAttribute - adjustment;
				while (binarySearchStopCounter++ < 10)   // Normally it will break when the Max-Min value get's too small to matter.
				{
					double midPointAttribute = (minAttribute + maxAttribute) / 2;
					returnData = ShrinkAttributeToValue(midPointAttribute, curLines, minimumAttributeValue, getAttribute, setAttribute);
					if (returnData.Item1 < 1)
					{
						maxAttribute = midPointAttribute;
					}
					else if (returnData.Item1 > 1)
					{
						minAttribute = midPointAttribute;
					}
					else
					{
						changeMade = true;
						break;
					}
				}
				if (returnData.Item1 < 1)
				{
					returnData = ShrinkAttributeToValue(minAttribute, curLines, minimumAttributeValue, getAttribute, setAttribute);
				}
			}
			if (returnData.Item1 > 0)
			{
				// If that jumped too few lines, just go to the next values.  (Makes the flowing text progress in increments.)
				changeMade = true;
			}
			if (Par.Lines.Count < curLines)
			{
				// The change produced the desired effect.  We didn't drop down or up too far.
				SuccessHappened = true;
				return new AdjustmentResult(true, true);
			}
			return new AdjustmentResult(changeMade, false); // Don't report that the spacing also changed, because in our wrappers we don't want to malign that attribute as a whole.
		}

		private Tuple<int, bool> ExpandAttributeToValue(double value, int curLines, double maximumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
		{
			bool changeMade = false;
			double newAttributeValue = value;
			if (newAttributeValue > maximumAttributeValue)
				newAttributeValue = maximumAttributeValue;

			if (!MathUtilities.PrettyDarnClose(getAttribute(), newAttributeValue))
			{
				setAttribute(newAttributeValue);
				// ReSharper disable twice RedundantAssignment  // Prefer to look it in this manner
				ChangeHappened = true;
				changeMade = true;
			}

			return new Tuple<int, bool>(Par.Lines.Count - curLines, changeMade);
		}

		private Tuple<int, bool> ShrinkAttributeToValue(double value, int curLines, double minimumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
		{
			bool changeMade = false;
			double newAttributeValue = value;
			if (newAttributeValue < minimumAttributeValue)
				newAttributeValue = minimumAttributeValue;

			if (!MathUtilities.PrettyDarnClose(getAttribute(), newAttributeValue))
			{
				setAttribute(newAttributeValue);
				// ReSharper disable twice RedundantAssignment  // Prefer to look it in this manner
				ChangeHappened = true;
				changeMade = true;
			}

			return new Tuple<int, bool>(curLines - Par.Lines.Count, changeMade);
		}

		/// <summary>
		/// <c>true</c> if this paragraph will not expand any more.
		/// </summary>
		public bool AtMaxExpansion()
		{
			if (isCJKJob)
			{
				// If we are a CJK job then we are not allowing any manual text microchanges, so return True.
				return true;
			}
			if ((Par.DesiredWordSpacing + .00000001 < adjustmentProps.MaxWordSpacing && adjustmentProps.AllowWordSpacing) ||
				(Par.DesiredGlyphScaling + .00000001 < adjustmentProps.MaxGlyphScale && adjustmentProps.AllowGlyphScale) ||
				(IDUtilities.GetTracking(Par) + .00000001 < adjustmentProps.MaxTracking && adjustmentProps.AllowTracking))
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Reset all of the attributes of this <see cref="PAParagraph" /> to their initial values.
		/// This is useful when we have moved past our successful point, and we need to go back
		/// and start over.
		/// </summary>
		/// <returns><c>true</c>, if we changed any of the <see cref="PAParagraph" />'s attributes, <c>false</c> if we did not change anything.</returns>
		public bool ResetToInitialValues()
		{
			bool valuesReset = false;

			if (!MathUtilities.PrettyDarnClose(IDUtilities.GetTracking(Par), initialTracking))
			{
				Par.Tracking = initialTracking;
				valuesReset = true;
			}
			if (!MathUtilities.PrettyDarnClose(Par.DesiredWordSpacing, initialDesiredWordSpacing))
			{
				if (initialDesiredWordSpacing < Par.MinimumWordSpacing)
				{
					Par.MinimumWordSpacing = initialMinimumWordSpacing;
				} else if (initialDesiredWordSpacing > Par.MaximumWordSpacing)
				{
					Par.MaximumWordSpacing = initialMaximumWordSpacing;
				}
				Par.DesiredWordSpacing = initialDesiredWordSpacing;
				valuesReset = true;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MinimumWordSpacing, initialMinimumWordSpacing))
			{
				Par.MinimumWordSpacing = initialMinimumWordSpacing;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MaximumWordSpacing, initialMaximumWordSpacing))
			{
				Par.MaximumWordSpacing = initialMaximumWordSpacing;
			}

			if (!MathUtilities.PrettyDarnClose(Par.DesiredGlyphScaling, initialDesiredGlyphScaling))
			{
				if (initialDesiredGlyphScaling < Par.MinimumGlyphScaling)
				{
					Par.MinimumGlyphScaling = initialMinimumGlyphScaling;
				} else if (initialDesiredGlyphScaling > Par.MaximumGlyphScaling)
				{
					Par.MaximumGlyphScaling = initialMaximumGlyphScaling;
				}
				Par.DesiredGlyphScaling = initialDesiredGlyphScaling;
				valuesReset = true;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MinimumGlyphScaling, initialMinimumGlyphScaling))
			{
				Par.MinimumGlyphScaling = initialMinimumGlyphScaling;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MaximumGlyphScaling, initialMaximumGlyphScaling))
			{
				Par.MaximumGlyphScaling = initialMaximumGlyphScaling;
			}

			if (ResetUnchangeableTsrValues())
				valuesReset = true;
			SuccessHappened = false;
			ChangeHappened = false;
			return valuesReset;
		}

		public void ResetToSuccessfulValues()
		{
			if (!MathUtilities.PrettyDarnClose(IDUtilities.GetTracking(Par), successfulTracking))
			{
				Par.Tracking = successfulTracking;
			}
			if (!MathUtilities.PrettyDarnClose(Par.DesiredWordSpacing, successfulDesiredWordSpacing))
			{
				if (successfulDesiredWordSpacing < Par.MinimumWordSpacing)
				{
					Par.MinimumWordSpacing = successfulMinimumWordSpacing;
				}
				else if (successfulDesiredWordSpacing > Par.MaximumWordSpacing)
				{
					Par.MaximumWordSpacing = successfulMaximumWordSpacing;
				}
				Par.DesiredWordSpacing = successfulDesiredWordSpacing;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MinimumWordSpacing, successfulMinimumWordSpacing))
			{
				Par.MinimumWordSpacing = successfulMinimumWordSpacing;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MaximumWordSpacing, successfulMaximumWordSpacing))
			{
				Par.MaximumWordSpacing = successfulMaximumWordSpacing;
			}

			if (!MathUtilities.PrettyDarnClose(Par.DesiredGlyphScaling, successfulDesiredGlyphScaling))
			{
				if (successfulDesiredGlyphScaling < Par.MinimumGlyphScaling)
				{
					Par.MinimumGlyphScaling = successfulMinimumGlyphScaling;
				}
				else if (successfulDesiredGlyphScaling > Par.MaximumGlyphScaling)
				{
					Par.MaximumGlyphScaling = successfulMaximumGlyphScaling;
				}
				Par.DesiredGlyphScaling = successfulDesiredGlyphScaling;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MinimumGlyphScaling, successfulMinimumGlyphScaling))
			{
				Par.MinimumGlyphScaling = successfulMinimumGlyphScaling;
			}
			if (!MathUtilities.PrettyDarnClose(Par.MaximumGlyphScaling, successfulMaximumGlyphScaling))
			{
				Par.MaximumGlyphScaling = successfulMaximumGlyphScaling;
			}

			ResetUnchangeableTsrValues();
		}

		/// <summary>
		/// Reset all of the attributes of this <see cref="PAParagraph" /> to its default values as defined in its paragraph style.
		/// </summary>
		/// <remarks>
		/// This method is useful when we need to correct a condition that had changed something that we don't have a way to reverse.
		/// </remarks>
		/// <returns><c>true</c>, if we changed any of the <see cref="PAParagraph" />'s attributes, <c>false</c> if we did not change anything.</returns>
		public bool ResetToDefaultValues()
		{
			bool valuesReset = false;

			ParagraphStyle paragraphStyle = Par.IDAppliedParagraphStyle();
			if (!MathUtilities.PrettyDarnClose(IDUtilities.GetTracking(Par), paragraphStyle.Tracking))
			{
				Par.Tracking = paragraphStyle.Tracking;
				valuesReset = true;
			}

			initialMinimumWordSpacing = paragraphStyle.MinimumWordSpacing;
			initialDesiredWordSpacing = paragraphStyle.DesiredWordSpacing;
			initialMaximumWordSpacing = paragraphStyle.MaximumWordSpacing;
			MakeReasonable(ref initialMinimumWordSpacing, ref initialDesiredWordSpacing, ref initialMaximumWordSpacing, 90.0, 125.0);
			if (SafeAssignWordSpacing(initialMinimumWordSpacing, initialDesiredWordSpacing, initialMaximumWordSpacing, Par))
			{
				valuesReset = true;
			}

			initialMinimumGlyphScaling = paragraphStyle.MinimumGlyphScaling;
			initialMaximumGlyphScaling = paragraphStyle.MaximumGlyphScaling;
			initialDesiredGlyphScaling = paragraphStyle.DesiredGlyphScaling;
			MakeReasonable(ref initialMinimumGlyphScaling, ref initialDesiredGlyphScaling, ref initialMaximumGlyphScaling, 97.0, 103.0);
			if (SafeAssignGlyphScaling(initialMinimumGlyphScaling, initialDesiredGlyphScaling, initialMaximumGlyphScaling, Par))
			{
				valuesReset = true;
			}

			if (ResetUnchangeableTsrValues())
				valuesReset = true;

			initialTracking = IDUtilities.GetTracking(Par);
			successfulMinimumWordSpacing = initialMinimumWordSpacing;
			successfulMaximumWordSpacing = initialMaximumWordSpacing;
			successfulDesiredWordSpacing = initialDesiredWordSpacing;
			successfulMinimumGlyphScaling = initialMinimumGlyphScaling;
			successfulMaximumGlyphScaling = initialMaximumGlyphScaling;
			successfulDesiredGlyphScaling = initialDesiredGlyphScaling;
			successfulTracking = initialTracking;
			SuccessHappened = false;
			ChangeHappened = false;
			return valuesReset;
		}

		/// <summary>
		/// Reset the unchangeable <see cref="TextStyleRange" /> values to the values in their <see cref="CharacterStyle" />.
		/// </summary>
		/// <returns><c>true</c>, if we changed any character options, <c>false</c> if we left our <see cref="Paragraph"/> alone.</returns>
		bool ResetUnchangeableTsrValues()
		{
			bool changeMade = false;
			for (int i = 0; i <= unchangableCharacterStyleTSRs.Count - 1; i++)
			{
				TextStyleRange pTsr = unchangableCharacterStyleTSRs[i];
				double cTracking = Par.ParentStory.IDParent().CharacterStyles.IDItem(pTsr.IDAppliedCharacterStyle().Name).IDTracking();
				if (!MathUtilities.PrettyDarnClose(pTsr.Tracking, cTracking))
				{
					pTsr.Tracking = cTracking;
					changeMade = true;
				}
			}

			return changeMade;
		}

		private static void MakeReasonable(ref double minimum, ref double desired, ref double maximum, double suggestedMinimum, double suggestedMaximum)
		{
			if (minimum > desired)
			{
				if (desired < suggestedMinimum)
				{
					desired = suggestedMinimum;
				}
			}
			if (desired > maximum)
			{
				if (desired > suggestedMaximum)
				{
					desired = suggestedMaximum;
				}
			}
			if (minimum > desired)
			{
				minimum = desired;
			}
			if (desired > maximum)
			{
				maximum = desired;
			}
		}

		private static bool SafeAssignWordSpacing(double minimum, double desired, double maximum, InDesign.Paragraph pPar)
		{
			bool changeMade = false;

			if (!MathUtilities.PrettyDarnClose(pPar.MinimumWordSpacing, minimum))
			{
				if (minimum < pPar.DesiredWordSpacing)
				{
					pPar.MinimumWordSpacing = minimum;
				}
				else if (pPar.DesiredWordSpacing < pPar.MinimumWordSpacing)
				{
					pPar.MinimumWordSpacing = pPar.DesiredWordSpacing;
				}
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MaximumWordSpacing, maximum))
			{
				if (maximum > pPar.DesiredWordSpacing)
				{
					pPar.MaximumWordSpacing = maximum;
				}
				else if (pPar.DesiredWordSpacing > pPar.MaximumWordSpacing)
				{
					pPar.MaximumWordSpacing = pPar.DesiredWordSpacing;
				}
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.DesiredWordSpacing, desired))
			{
				pPar.DesiredWordSpacing = desired;
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MinimumWordSpacing, minimum))
			{
				pPar.MinimumWordSpacing = minimum;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MaximumWordSpacing, maximum))
			{
				pPar.MaximumWordSpacing = maximum;
			}
			return changeMade;
		}
		private static bool SafeAssignGlyphScaling(double minimum, double desired, double maximum, InDesign.Paragraph pPar)
		{
			bool changeMade = false;

			if (!MathUtilities.PrettyDarnClose(pPar.MinimumGlyphScaling, minimum))
			{
				if (minimum < pPar.DesiredGlyphScaling)
				{
					pPar.MinimumGlyphScaling = minimum;
				}
				else if (pPar.DesiredGlyphScaling < pPar.MinimumGlyphScaling)
				{
					pPar.MinimumGlyphScaling = pPar.DesiredGlyphScaling;
				}
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MaximumGlyphScaling, maximum))
			{
				if (maximum > pPar.DesiredGlyphScaling)
				{
					pPar.MaximumGlyphScaling = maximum;
				}
				else if (pPar.DesiredGlyphScaling > pPar.MaximumGlyphScaling)
				{
					pPar.MaximumGlyphScaling = pPar.DesiredGlyphScaling;
				}
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.DesiredGlyphScaling, desired))
			{
				pPar.DesiredGlyphScaling = desired;
				changeMade = true;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MinimumGlyphScaling, minimum))
			{
				pPar.MinimumGlyphScaling = minimum;
			}
			if (!MathUtilities.PrettyDarnClose(pPar.MaximumGlyphScaling, maximum))
			{
				pPar.MaximumGlyphScaling = maximum;
			}
			return changeMade;
		}
		#endregion
		#region Overrides
		/// <summary>
		/// Gets the underlying paragraph
		/// </summary>
		/// <returns>returns the text of the paragraph we are wrapping</returns>
		public override string ToString()
		{
			return PADebug.PrintLine(Par);
		}
		#endregion
	}
}
