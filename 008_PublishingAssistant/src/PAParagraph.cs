using System;
using System.Collections.Generic;
using System.Linq;

using InDesign;

using System.Windows.Forms;

using PublishingAssistant.Extensions;
using PublishingAssistant.ExtensionMethods;
using PublishingAssistant.Utilities;
using SIL.IO;
using Paratext.Data.ProjectSettingsAccess;




namespace PublishingAssistant
{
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

        readonly AdjustmentProperties adjustmentProps;

        private readonly List<InDesign.TextStyleRange> unchangableCharacterStyleTSRs;

        public readonly InDesign.Paragraph Par;
        public bool ChangeHappened;
        private bool successHappened;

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

        public PAParagraph(InDesign.Paragraph idPar, AdjustmentProperties adjustmentProps)
        {
            Par = idPar;
            this.adjustmentProps = adjustmentProps;

            // Initialize the word spacing.
            initialMinimumWordSpacing = Par.MinimumWordSpacing;
            initialMaximumWordSpacing = Par.MaximumWordSpacing;
            initialDesiredWordSpacing = Par.DesiredWordSpacing;
            MakeReasonable(ref initialMinimumWordSpacing, ref initialDesiredWordSpacing, ref initialMaximumWordSpacing,
                90d, 125d);
            SafeAssignWordSpacing(initialMinimumWordSpacing, initialDesiredWordSpacing, initialMaximumWordSpacing, Par);

            // Initialize the glyph scaling.
            initialMinimumGlyphScaling = Par.MinimumGlyphScaling;
            initialMaximumGlyphScaling = Par.MaximumGlyphScaling;
            initialDesiredGlyphScaling = Par.DesiredGlyphScaling;
            MakeReasonable(ref initialMinimumGlyphScaling, ref initialDesiredGlyphScaling, ref initialMaximumGlyphScaling,
                97d, 103d);
            SafeAssignGlyphScaling(initialMinimumGlyphScaling, initialDesiredGlyphScaling, initialMaximumGlyphScaling, Par);

            // Initialize the tracking.
            initialTracking = Par.GetTracking();

            // Capture initial values.
            CaptureSuccessfulParameters();

            // Initialize this field and capture the first matching text style range
            unchangableCharacterStyleTSRs = new List<InDesign.TextStyleRange>();
            // Only paragraphs whose drop cap or first character uses a style starting with "cnum"
            // are checked, and only the first range whose style starts with "cnumendspace" is
            // kept.
            if (Par.IDDropCapStyle().Name.StartsWith("cnum", StringComparison.OrdinalIgnoreCase) ||
                Par.Characters.IDFirst().IDAppliedCharacterStyle().Name.StartsWith("cnum", StringComparison.OrdinalIgnoreCase))
            {
                InDesign.TextStyleRanges tsrs = Par.TextStyleRanges;
                for (int index = 1; index <= tsrs.Count; index++)
                {
                    InDesign.TextStyleRange tsrChar = tsrs.IDItem(index);
                    if (tsrChar.IDAppliedCharacterStyle().Name.StartsWith("cnumendspace", StringComparison.OrdinalIgnoreCase))
                    {
                        unchangableCharacterStyleTSRs.Add(tsrChar);
                        break;
                    }
                }
            }
        }

        public bool Shrink()
        {
            // The loop ends only by gaining a line or by reaching the shrink floor of every
            // allowed attribute; on failure every setting returns to its initial value, so a false
            // result leaves the paragraph as it was found.
            int initialLineCount = this.Par.Lines.Count;

            do
            {
                PAGlobal.CheckCancel();

                if (ShrinkOnce().LinesChanged)
                {
                    // A notch can change the line count without reducing it, so success is judged
                    // against the count taken before the first notch, not against the previous
                    // notch.
                    if (this.Par.Lines.Count < initialLineCount)
                        return true;
                }
            }
            while (AtMinShrink() == false);

            ResetToInitialValues();
            return false;
        }

        /// <summary>
        /// Shrink one notch. If getting ready to shrink a notch is what reduces the line count it will still shrink one notch.
        /// </summary>
        /// <returns>true if at least one setting is changed</returns>
        public ResizeResult ShrinkOnce()
        {
            bool wordSpacingOrTrackingChanged = false;
            int lineCount = this.Par.Lines.Count;

            // A paragraph of one line cannot lose a line, so nothing is touched and the result
            // reports no change.
            if (lineCount <= 1)
                return new ResizeResult(false);

            // Try word space
            if (adjustmentProps.AllowWordSpacing && this.Par.DesiredWordSpacing > adjustmentProps.MinWordSpacing)
            {
                // Example: desired 100, step 5, floor 90 gives 95; from 92 the step gives 87,
                // which is clamped up to 90.
                double newSpacing = this.Par.DesiredWordSpacing - adjustmentProps.InterWordAdjustAmount;
                if (newSpacing < adjustmentProps.MinWordSpacing)
                    newSpacing = adjustmentProps.MinWordSpacing;

                // Make sure minimum glyph size isn't messing everything up.
                //  Glyph stretch works strangely: with word space down at 90% if glyph space is also 90% this isn't a problem.
                //  But with word space down at 90% if glyph space is 95% then it doesn't shrink any more.
                //  It seems that the word size is stuck at a minimum of whatever the minimum of the glyph size is.
                //  To fight this we re-assert the initial glyph spacing if that caused this problem.
                if (this.Par.MinimumWordSpacing > newSpacing && this.Par.MinimumWordSpacing > this.initialMinimumWordSpacing)
                    this.Par.MinimumWordSpacing = this.initialMinimumWordSpacing;

                // If even the initial glyph spacing was too big, just move down the minimum.
                if (this.Par.MinimumWordSpacing > newSpacing)
                    this.Par.MinimumWordSpacing = adjustmentProps.MinWordSpacing;

                // Make sure we adjust max glyph size if it isn't getting ready so that it isn't getting in our way.
                if (this.Par.MaximumWordSpacing < newSpacing)
                    this.Par.MaximumWordSpacing = this.initialMaximumWordSpacing;

                if (MathUtilities.PrettyDarnClose(this.Par.DesiredWordSpacing, newSpacing) == false)
                {
                    this.Par.DesiredWordSpacing = newSpacing;
                    this.ChangeHappened = true;
                    wordSpacingOrTrackingChanged = true;
                }

                // Each attribute is checked for a line change right after it is set, so later
                // attributes stay untouched once one of them has done the job.
                if (this.Par.Lines.Count != lineCount)
                {
                    this.SuccessHappened = true;
                    return new ResizeResult(true, true);
                }
            }
            PAGlobal.CheckCancel();

            // Try text compression (glyph scaling) (horizontal)
            if (adjustmentProps.AllowGlyphScale && this.Par.Lines.Count == lineCount && this.Par.DesiredGlyphScaling > adjustmentProps.MinGlyphScale)
            {
                // Example: an adjust amount of 2 moves glyph scaling by 0.6 percent per notch.
                double newSpacing = this.Par.DesiredGlyphScaling - adjustmentProps.TextAdjustAmount * .3d; // * .3 because this is a percent as opposed to .5 point
                if (newSpacing < adjustmentProps.MinGlyphScale)
                    newSpacing = adjustmentProps.MinGlyphScale;

                // Make sure minimum glyph size isn't messing everything up.
                //  Glyph stretch works strangely: with desired glyph size at 90% if max or min sizes are also 90% this isn't a problem.
                //  But with desired size down at 90%, if max/min glyph size is 95% then it doesn't shrink any more.
                //  It seems that the desired glyph size is stuck at a max or min of whatever the respective max or min of the glyph size is.
                //  To fight this we re-assert the initial glyph spacing if that caused this problem.
                if (this.Par.MinimumGlyphScaling > newSpacing && this.Par.MinimumGlyphScaling > initialMinimumGlyphScaling)
                    this.Par.MinimumGlyphScaling = initialMinimumGlyphScaling;

                // If even the initial glyph spacing was too big, just move down the minimum.
                if (this.Par.MinimumGlyphScaling > newSpacing)
                    this.Par.MinimumGlyphScaling = adjustmentProps.MinGlyphScale;

                // Make sure we adjust max glyph size if it isn't getting ready so that it isn't getting in our way.
                if (this.Par.MaximumGlyphScaling < newSpacing)
                    this.Par.MaximumGlyphScaling = this.initialMaximumGlyphScaling;

                if (MathUtilities.PrettyDarnClose(this.Par.DesiredGlyphScaling, newSpacing) == false)
                {
                    this.Par.DesiredGlyphScaling = newSpacing;
                    this.ChangeHappened = true;
                    wordSpacingOrTrackingChanged = true;
                }

                if (this.Par.Lines.Count != lineCount)
                {
                    this.SuccessHappened = true;
                    return new ResizeResult(true, true);
                }
            }
            PAGlobal.CheckCancel();

            // Try kerning
            if (adjustmentProps.AllowTracking && this.Par.Lines.Count == lineCount && this.Par.GetTracking() > adjustmentProps.MinTracking)
            {
                double newTracking = this.Par.GetTracking() - adjustmentProps.TextAdjustAmount;
                if (newTracking < adjustmentProps.MinTracking)
                    newTracking = adjustmentProps.MinTracking;

                if (MathUtilities.PrettyDarnClose(this.Par.GetTracking(), newTracking) == false)
                {
                    this.Par.Tracking = newTracking;
                    this.ChangeHappened = true;
                    wordSpacingOrTrackingChanged = true;
                }

                // Setting paragraph tracking also tracks the protected ranges, so they are put
                // back to their character style's tracking after every change.
                ResetUnchangeableTsrValues();

                if (this.Par.Lines.Count != lineCount)
                {
                    this.SuccessHappened = true;
                    return new ResizeResult(true, true);
                }
            }

            // Lets the form process pending messages between notches during the long COM loop.
            System.Windows.Forms.Application.DoEvents();

            // At the floor the notch reports no change even if a value moved, which lets the
            // callers' loops stop.
            if (AtMinShrink())
                return new ResizeResult(false);
            return new ResizeResult(wordSpacingOrTrackingChanged);
        }

        /// <summary>
        /// Called from the SuccessHappened setter, so it snapshots the paragraph whenever success
        /// is set either way, including during resets.
        /// </summary>
        private void CaptureSuccessfulParameters()
        {
            this.successfulMinimumWordSpacing = Par.MinimumWordSpacing;
            this.successfulMaximumWordSpacing = Par.MaximumWordSpacing;
            this.successfulDesiredWordSpacing = Par.DesiredWordSpacing;

            this.successfulMinimumGlyphScaling = Par.MinimumGlyphScaling;
            this.successfulMaximumGlyphScaling = Par.MaximumGlyphScaling;
            this.successfulDesiredGlyphScaling = Par.DesiredGlyphScaling;

            this.successfulTracking = Par.GetTracking();
        }

        public bool AtMinShrink()
        {
            if (Par.Lines.Count > 1)
            {
                // The small epsilon treats a value within rounding of the floor as already at it,
                // so floating error cannot keep the loop running forever.
                if ((Par.DesiredWordSpacing - 0.000001d > adjustmentProps.MinWordSpacing) && (adjustmentProps.AllowWordSpacing))
                    return false;

                if ((Par.DesiredGlyphScaling - 0.000001d > adjustmentProps.MinGlyphScale) && (adjustmentProps.AllowGlyphScale))
                    return false;

                if ((Par.GetTracking() - 0.000001d > adjustmentProps.MinTracking) && (adjustmentProps.AllowTracking))
                    return false;

                return true;
            }

            // A single-line paragraph counts as fully shrunk because ShrinkOnce never acts on it.
            return true;
        }

        /// <summary>
        /// Tries one notch at a time until a line is gained or every allowed attribute is at its
        /// ceiling; on failure all settings go back to their initial values.
        /// </summary>
        public bool ExpandOneLine()
        {
            do
            {
                PAGlobal.CheckCancel();

                if (ExpandOneIncrement().LinesChanged)
                    return true;
            }
            while (AtMaxExpansion() == false);

            ResetToInitialValues();
            return false;
        }

        /// <summary>
        /// Expand one notch. If getting ready to expand a notch is what increases the line count it will still expand one notch.
        /// </summary>
        public ResizeResult ExpandOneIncrement()
        {
            bool attributeChangedButNoLinesChanged = false;
            int curLines = this.Par.Lines.Count;

            // Try word space
            if (adjustmentProps.AllowWordSpacing && this.Par.DesiredWordSpacing < adjustmentProps.MaxWordSpacing)
            {
                // Example: desired 100, step 5, ceiling 125 gives 105; from 123 the step is
                // clamped to 125.
                double maxSpacingScaling = this.Par.DesiredWordSpacing + adjustmentProps.InterWordAdjustAmount;
                if (maxSpacingScaling > adjustmentProps.MaxWordSpacing)
                    maxSpacingScaling = adjustmentProps.MaxWordSpacing;

                // Make sure maximum glyph size isn't messing everything up.
                //  Glyph stretch works strangely: with max word space at 90% if minimum glyph space is also 90% this isn't a problem.
                //  But with word space down at 90% if glyph space is 95% then it doesn't shrink any more.
                //  It seems that the word size is stuck at a minimum of whatever the minimum of the glyph size is.
                //  To fight this we re-assert the initial glyph spacing if that caused this problem.
                if (this.Par.MinimumWordSpacing > maxSpacingScaling)
                    this.Par.MinimumWordSpacing = this.initialMinimumWordSpacing;

                // We adjust max glyph size if it enlarging up so that it won't get in the way of our expanding.
                if (this.Par.MaximumWordSpacing < maxSpacingScaling && this.Par.MaximumWordSpacing < this.initialMaximumWordSpacing)
                    this.Par.MaximumWordSpacing = this.initialMaximumWordSpacing;

                // If even the initial glyph spacing was too big, move up the maximum
                if (this.Par.MaximumWordSpacing < maxSpacingScaling)
                    this.Par.MaximumWordSpacing = adjustmentProps.MaxWordSpacing;

                // The shared helper sets the value and, if that overshoots by more than one line,
                // narrows it by bisection.
                ResizeResult retVal = ExpandAttributeOneIncrement(curLines, adjustmentProps.InterWordAdjustAmount, adjustmentProps.MaxWordSpacing,
                    getAttribute: () => this.Par.DesiredWordSpacing,
                    setAttribute: x => this.Par.DesiredWordSpacing = x);

                if (retVal.LinesChanged)
                    return retVal;
                else if (retVal.SpacingChanged)
                    attributeChangedButNoLinesChanged = true;
            }

            PAGlobal.CheckCancel();

            // Try text compression (glyph scaling)
            if (adjustmentProps.AllowGlyphScale && this.Par.DesiredGlyphScaling < adjustmentProps.MaxGlyphScale)
            {
                double newSpacingScaling = this.Par.DesiredGlyphScaling + adjustmentProps.TextAdjustAmount * .3d; // * .3 because this is a percent as opposed to .5 point
                if (newSpacingScaling > adjustmentProps.MaxGlyphScale)
                    newSpacingScaling = adjustmentProps.MaxGlyphScale;

                // Make sure maximum glyph size isn't messing everything up.
                //  Glyph stretch works strangely: with desired glyph size at 90% if max or min sizes are also 90% this isn't a problem.
                //  But with desired size down at 90%, if max/min glyph size is 95% then it doesn't shrink any more.
                //  It seems that the desired glyph size is stuck at a max or min of whatever the respective max or min of the glyph size is.
                //  To fight this we re-assert the initial glyph spacing if that caused this problem.
                if (this.Par.MinimumGlyphScaling > newSpacingScaling)
                    this.Par.MinimumGlyphScaling = this.initialMinimumGlyphScaling;

                // We adjust max glyph size if it is getting ready to enlarge up so that it won't get in the way.
                if (this.Par.MaximumGlyphScaling < newSpacingScaling && this.Par.MaximumGlyphScaling < this.initialMaximumGlyphScaling)
                    this.Par.MaximumGlyphScaling = this.initialMaximumGlyphScaling;

                // If even the initial glyph spacing was too big, move up the maximum
                if (this.Par.MaximumGlyphScaling < newSpacingScaling)
                    this.Par.MaximumGlyphScaling = adjustmentProps.MaxGlyphScale;

                // The same 0.3 factor as in shrinking keeps glyph steps smaller than word-spacing
                // steps.
                ResizeResult retVal = ExpandAttributeOneIncrement(curLines, adjustmentProps.TextAdjustAmount * .3d, adjustmentProps.MaxGlyphScale,
                    getAttribute: () => this.Par.DesiredGlyphScaling,
                    setAttribute: x => this.Par.DesiredGlyphScaling = x);

                if (retVal.LinesChanged)
                    return retVal;
                else if (retVal.SpacingChanged)
                    attributeChangedButNoLinesChanged = true;
            }

            PAGlobal.CheckCancel();

            // Do tracking
            if (adjustmentProps.AllowTracking && this.Par.GetTracking() < adjustmentProps.MaxTracking)
            {
                ResizeResult retVal = ExpandAttributeOneIncrement(curLines, adjustmentProps.TextAdjustAmount, adjustmentProps.MaxTracking,
                    getAttribute: () => this.Par.GetTracking(),
                    setAttribute: x =>
                    {
                        // The protected ranges are reset inside the setter so that every bisection
                        // probe measures lines with them at their style tracking.
                        this.Par.Tracking = x;
                        ResetUnchangeableTsrValues();
                    });

                if (retVal.LinesChanged)
                    return retVal;
                else if (retVal.SpacingChanged)
                    attributeChangedButNoLinesChanged = true;

            }

            System.Windows.Forms.Application.DoEvents();

            if (AtMaxExpansion())
                return new ResizeResult(false);
            return new ResizeResult(attributeChangedButNoLinesChanged);
        }

        /// <summary>
        /// Returns lines changed only when the paragraph has more lines than curLines after the
        /// probe and any bisection.
        /// </summary>
        private ResizeResult ExpandAttributeOneIncrement(int curLines, double attributeAdjustment, double maximumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
        {
            bool attributeChangedButNoLinesChanged = false;
            double attribute = getAttribute();

            // First try to go the full way up
            Tuple<int, bool> retVal = ExpandAttributeToValue(attribute + attributeAdjustment, curLines, maximumAttributeValue, getAttribute, setAttribute);
            // Item2 records whether the full step changed the value; Item1 is the line-count
            // change.
            if (retVal.Item2)
                attributeChangedButNoLinesChanged = true;

            // If that would have made too many lines, binary search to find the maximum we can expand
            if (retVal.Item1 > 1)
            {
                int c;
                double attributeLo = attribute;
                double attributeHi = attribute + attributeAdjustment;

                // Ten halvings narrow the step to about a thousandth of its size, e.g. 5 becomes
                // about 0.005.
                for (c = 0; c < 10; c++)
                {
                    double attributeMid = (attributeLo + attributeHi) / 2;

                    retVal = ExpandAttributeToValue(attributeMid, curLines, maximumAttributeValue, getAttribute, setAttribute);
                    if (retVal.Item1 < 1) // There are too much white space so the line shrank. Raise the lower bound.
                        attributeLo = attributeMid;
                    else if (retVal.Item1 > 1) // We have too many lines so we lower the top bound
                        attributeHi = attributeMid;
                    else // We have the right number of lines now
                        break;
                }

                // If there is still too much white space go back to the last time it was right,
                if (retVal.Item1 < 1)
                    retVal = ExpandAttributeToValue(attributeHi, curLines, maximumAttributeValue, getAttribute, setAttribute);
            }

            // Any net line gain also counts as a change, even when the last probe matched the
            // current value.
            if (retVal.Item1 > 0)
                attributeChangedButNoLinesChanged = true;

            // If the number of lines changed, we are done.
            if (this.Par.Lines.Count > curLines)
            {
                this.SuccessHappened = true;
                return new ResizeResult(true, true);
            }
            return new ResizeResult(attributeChangedButNoLinesChanged);
        }

        /// <summary>
        /// Sets the attribute to the given value, capped at the maximum, if it differs from the current value
        /// </summary>
        /// <returns>the change in line count and whether the attribute was changed</returns>
        private Tuple<int, bool> ExpandAttributeToValue(double value, int curLines, double maximumAttributeValue, Func<double> getAttribute, Action<double> setAttribute)
        {
            // The value is clamped to the ceiling; values within PrettyDarnClose of the current
            // one are not written, which saves COM writes and leaves ChangeHappened unset.
            bool attributeChangedButNoLinesChanged = false;
            double newAttribute = value;
            if (newAttribute > maximumAttributeValue)
                newAttribute = maximumAttributeValue;
            if (MathUtilities.PrettyDarnClose(getAttribute(), newAttribute) == false)
            {
                setAttribute(newAttribute);
                this.ChangeHappened = true;
                attributeChangedButNoLinesChanged = true;
            }
            int curLinesChange = this.Par.Lines.Count - curLines;
            return new Tuple<int, bool>(curLinesChange, attributeChangedButNoLinesChanged);
        }

        public bool AtMaxExpansion()
        {
            // The expansion epsilon is smaller than the shrink one; both only absorb rounding
            // error near the limit.
            return !(
                ((this.Par.DesiredWordSpacing + 0.00000001d < adjustmentProps.MaxWordSpacing) && (adjustmentProps.AllowWordSpacing)) ||
                ((this.Par.DesiredGlyphScaling + 0.00000001d < adjustmentProps.MaxGlyphScale) && (adjustmentProps.AllowGlyphScale)) ||
                ((this.Par.GetTracking() + 0.00000001d < adjustmentProps.MaxTracking) && (adjustmentProps.AllowTracking)));
        }

        /// <summary>
        /// Tracking is restored first; for the desired values the bound that would block the
        /// initial value is widened before it is written, then both bounds are restored.
        /// </summary>
        public bool ResetToInitialValues()
        {
            bool setAttribute = false;
            if (MathUtilities.PrettyDarnClose(this.Par.GetTracking(), this.initialTracking) == false)
            {
                this.Par.Tracking = this.initialTracking;
                setAttribute = true;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.DesiredWordSpacing, this.initialDesiredWordSpacing) == false)
            {
                // Setting desired below the minimum, or above the maximum, first would conflict
                // with the current bound, so that bound is restored beforehand.
                if (this.initialDesiredWordSpacing < this.Par.MinimumWordSpacing)
                    this.Par.MinimumWordSpacing = this.initialMinimumWordSpacing;
                else if (this.initialDesiredWordSpacing > this.Par.MaximumWordSpacing)
                    this.Par.MaximumWordSpacing = this.initialMaximumWordSpacing;
                this.Par.DesiredWordSpacing = this.initialDesiredWordSpacing;
                setAttribute = true;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MinimumWordSpacing, this.initialMinimumWordSpacing) == false)
            {
                this.Par.MinimumWordSpacing = this.initialMinimumWordSpacing;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MaximumWordSpacing, this.initialMaximumWordSpacing) == false)
            {
                this.Par.MaximumWordSpacing = this.initialMaximumWordSpacing;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.DesiredGlyphScaling, this.initialDesiredGlyphScaling) == false)
            {
                if (this.initialDesiredGlyphScaling < this.Par.MinimumGlyphScaling)
                    this.Par.MinimumGlyphScaling = this.initialMinimumGlyphScaling;
                else if (this.initialDesiredGlyphScaling > this.Par.MaximumGlyphScaling)
                    this.Par.MaximumGlyphScaling = this.initialMaximumGlyphScaling;
                this.Par.DesiredGlyphScaling = this.initialDesiredGlyphScaling;
                setAttribute = true;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MinimumGlyphScaling, this.initialMinimumGlyphScaling) == false)
            {
                this.Par.MinimumGlyphScaling = this.initialMinimumGlyphScaling;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MaximumGlyphScaling, this.initialMaximumGlyphScaling) == false)
            {
                this.Par.MaximumGlyphScaling = this.initialMaximumGlyphScaling;
            }
            if (ResetUnchangeableTsrValues())
                setAttribute = true;

            // Setting success to false also snapshots the restored values as the successful ones.
            this.SuccessHappened = false;
            this.ChangeHappened = false;
            return setAttribute;
        }

        /// <summary>
        /// Uses the same ordering as ResetToInitialValues but targets the last snapshot taken by
        /// the SuccessHappened setter, and leaves the flags alone.
        /// </summary>
        public void ResetToSuccessfulValues()
        {
            if (MathUtilities.PrettyDarnClose(this.Par.GetTracking(), this.successfulTracking) == false)
            {
                this.Par.Tracking = this.successfulTracking;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.DesiredWordSpacing, this.successfulDesiredWordSpacing) == false)
            {
                if (this.successfulDesiredWordSpacing < this.Par.MinimumWordSpacing)
                    this.Par.MinimumWordSpacing = this.successfulMinimumWordSpacing;
                else if (this.successfulDesiredWordSpacing > this.Par.MaximumWordSpacing)
                    this.Par.MaximumWordSpacing = this.successfulMaximumWordSpacing;
                this.Par.DesiredWordSpacing = this.successfulDesiredWordSpacing;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MinimumWordSpacing, this.successfulMinimumWordSpacing) == false)
            {
                this.Par.MinimumWordSpacing = this.successfulMinimumWordSpacing;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MaximumWordSpacing, this.successfulMaximumWordSpacing) == false)
            {
                this.Par.MaximumWordSpacing = this.successfulMaximumWordSpacing;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.DesiredGlyphScaling, this.successfulDesiredGlyphScaling) == false)
            {
                if (this.successfulDesiredGlyphScaling < this.Par.MinimumGlyphScaling)
                    this.Par.MinimumGlyphScaling = this.successfulMinimumGlyphScaling;
                else if (this.successfulDesiredGlyphScaling > this.Par.MaximumGlyphScaling)
                    this.Par.MaximumGlyphScaling = this.successfulMaximumGlyphScaling;
                this.Par.DesiredGlyphScaling = this.successfulDesiredGlyphScaling;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MinimumGlyphScaling, this.successfulMinimumGlyphScaling) == false)
            {
                this.Par.MinimumGlyphScaling = this.successfulMinimumGlyphScaling;
            }
            if (MathUtilities.PrettyDarnClose(this.Par.MaximumGlyphScaling, this.successfulMaximumGlyphScaling) == false)
            {
                this.Par.MaximumGlyphScaling = this.successfulMaximumGlyphScaling;
            }
            ResetUnchangeableTsrValues();
        }

        /// <summary>
        /// Rebases the initial values on the applied paragraph style, sanitised by MakeReasonable,
        /// so later failures restore the style values and not the values found at construction.
        /// </summary>
        public bool ResetToDefaultValues()
        {
            bool parameterWasChanged = false;
            ParagraphStyle pStyle = this.Par.IDAppliedParagraphStyle();

            if (MathUtilities.PrettyDarnClose(this.Par.GetTracking(), pStyle.Tracking) == false)
            {
                this.Par.Tracking = pStyle.Tracking;
                parameterWasChanged = true;
            }

            this.initialMinimumWordSpacing = pStyle.MinimumWordSpacing;
            this.initialDesiredWordSpacing = pStyle.DesiredWordSpacing;
            this.initialMaximumWordSpacing = pStyle.MaximumWordSpacing;
            MakeReasonable(ref initialMinimumWordSpacing, ref initialDesiredWordSpacing, ref initialMaximumWordSpacing,
                90d, 125d);
            if (SafeAssignWordSpacing(initialMinimumWordSpacing, initialDesiredWordSpacing, initialMaximumWordSpacing, this.Par))
                parameterWasChanged = true;

            this.initialMinimumGlyphScaling = pStyle.MinimumGlyphScaling;
            this.initialMaximumGlyphScaling = pStyle.MaximumGlyphScaling;
            this.initialDesiredGlyphScaling = pStyle.DesiredGlyphScaling;
            MakeReasonable(ref initialMinimumGlyphScaling, ref initialDesiredGlyphScaling, ref initialMaximumGlyphScaling,
                97d, 103d);
            if (SafeAssignGlyphScaling(initialMinimumGlyphScaling, initialDesiredGlyphScaling, initialMaximumGlyphScaling, this.Par))
                parameterWasChanged = true;

            if (ResetUnchangeableTsrValues())
                parameterWasChanged = true;

            // Tracking is read back after the reset so the stored initial value is what the
            // paragraph actually holds.
            this.initialTracking = this.Par.GetTracking();

            // Have to also reset successful parameters now as the paragraph style has reset them.
            this.successfulMinimumWordSpacing = this.initialMinimumWordSpacing;
            this.successfulMaximumWordSpacing = this.initialMaximumWordSpacing;
            this.successfulDesiredWordSpacing = this.initialDesiredWordSpacing;
            this.successfulMinimumGlyphScaling = this.initialMinimumGlyphScaling;
            this.successfulMaximumGlyphScaling = this.initialMaximumGlyphScaling;
            this.successfulDesiredGlyphScaling = this.initialDesiredGlyphScaling;
            this.successfulTracking = this.initialTracking;

            this.SuccessHappened = false;
            this.ChangeHappened = false;
            return parameterWasChanged;
        }

        /// <summary>
        /// Puts each protected range back to its own character style's tracking looked up by name;
        /// returns true if any range changed.
        /// </summary>
        private bool ResetUnchangeableTsrValues()
        {
            bool parameterWasChanged = false;
            for (int index = 0; index < unchangableCharacterStyleTSRs.Count; index++)
            {
                InDesign.TextStyleRange tsrChar = unchangableCharacterStyleTSRs[index];
                double defaultNumberSpace = this.Par.ParentStory.IDParent().CharacterStyles.IDItem(tsrChar.IDAppliedCharacterStyle().Name).IDTracking();
                if (MathUtilities.PrettyDarnClose(tsrChar.Tracking, defaultNumberSpace) == false)
                {
                    tsrChar.Tracking = defaultNumberSpace;
                    parameterWasChanged = true;
                }
            }
            return parameterWasChanged;
        }

        /// <summary>
        /// Repairs an inverted triple; only a desired value outside its own bounds is moved into
        /// the suggested range, then the bounds are widened to include it.
        /// </summary>
        private static void MakeReasonable(ref double minimum, ref double desired, ref double maximum, double suggestedMinimum, double suggestedMaximum)
        {
            // Example with 90 and 125: min 100, desired 80, max 120 becomes 90, 90, 120 because
            // desired rises to 90 and min falls to it.
            if (minimum > desired)
                if (desired < suggestedMinimum)
                    desired = suggestedMinimum;
            if (desired > maximum)
                if (desired > suggestedMaximum)
                    desired = suggestedMaximum;

            if (minimum > desired)
                minimum = desired;
            if (desired > maximum)
                maximum = desired;
        }

        /// <summary>
        /// Each bound is moved only where it cannot cross the current desired value, then desired
        /// is set and both bounds are written again, so no single write inverts the triple.
        /// </summary>
        private static bool SafeAssignWordSpacing(double minimum, double desired, double maximum, InDesign.Paragraph paragraph)
        {
            bool parameterWasChanged = false;
            if (MathUtilities.PrettyDarnClose(paragraph.MinimumWordSpacing, minimum) == false)
            {
                if (minimum < paragraph.DesiredWordSpacing)
                    paragraph.MinimumWordSpacing = minimum;
                else if (paragraph.DesiredWordSpacing < paragraph.MinimumWordSpacing)
                    paragraph.MinimumWordSpacing = paragraph.DesiredWordSpacing;
                parameterWasChanged = true;
            }
            if (MathUtilities.PrettyDarnClose(paragraph.MaximumWordSpacing, maximum) == false)
            {
                if (maximum > paragraph.DesiredWordSpacing)
                    paragraph.MaximumWordSpacing = maximum;
                else if (paragraph.DesiredWordSpacing > paragraph.MaximumWordSpacing)
                    paragraph.MaximumWordSpacing = paragraph.DesiredWordSpacing;
                parameterWasChanged = true;
            }
            if (MathUtilities.PrettyDarnClose(paragraph.DesiredWordSpacing, desired) == false)
            {
                paragraph.DesiredWordSpacing = desired;
                parameterWasChanged = true;
            }
            // The second pass sets bounds that the first pass skipped because they would have
            // crossed the old desired value; only the first pass affects the result.
            if (MathUtilities.PrettyDarnClose(paragraph.MinimumWordSpacing, minimum) == false)
                paragraph.MinimumWordSpacing = minimum;
            if (MathUtilities.PrettyDarnClose(paragraph.MaximumWordSpacing, maximum) == false)
                paragraph.MaximumWordSpacing = maximum;
            return parameterWasChanged;
        }

        /// <summary>
        /// Same ordering as SafeAssignWordSpacing, applied to glyph scaling.
        /// </summary>
        private static bool SafeAssignGlyphScaling(double minimum, double desired, double maximum, InDesign.Paragraph paragraph)
        {
            bool parameterWasChanged = false;
            if (MathUtilities.PrettyDarnClose(paragraph.MinimumGlyphScaling, minimum) == false)
            {
                if (minimum < paragraph.DesiredGlyphScaling)
                    paragraph.MinimumGlyphScaling = minimum;
                else if (paragraph.DesiredGlyphScaling < paragraph.MinimumGlyphScaling)
                    paragraph.MinimumGlyphScaling = paragraph.DesiredGlyphScaling;
                parameterWasChanged = true;
            }
            if (MathUtilities.PrettyDarnClose(paragraph.MaximumGlyphScaling, maximum) == false)
            {
                if (maximum > paragraph.DesiredGlyphScaling)
                    paragraph.MaximumGlyphScaling = maximum;
                else if (paragraph.DesiredGlyphScaling > paragraph.MaximumGlyphScaling)
                    paragraph.MaximumGlyphScaling = paragraph.DesiredGlyphScaling;
                parameterWasChanged = true;
            }
            if (MathUtilities.PrettyDarnClose(paragraph.DesiredGlyphScaling, desired) == false)
            {
                paragraph.DesiredGlyphScaling = desired;
                parameterWasChanged = true;
            }
            if (MathUtilities.PrettyDarnClose(paragraph.MinimumGlyphScaling, minimum) == false)
                paragraph.MinimumGlyphScaling = minimum;
            if (MathUtilities.PrettyDarnClose(paragraph.MaximumGlyphScaling, maximum) == false)
                paragraph.MaximumGlyphScaling = maximum;
            return parameterWasChanged;
        }

        public override string ToString()
        {
            return PADebug.PrintLine(this.Par);
        }
    }
}
