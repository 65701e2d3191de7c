/*
 * Handles the page-fit, CJK grid and diglot parts of the job specifications form, along with
 * several menu actions. The Adjust button first stores the interline spacing, top and bottom
 * margins and header space in cachedAdjustmentValues. OptimizeFit then turns the leftover space
 * reported by CalculatePageFit into changes to whichever of those values the light blue check
 * boxes select. Reset writes the stored values back and empties the cache. CalculateCJKMarginFit
 * works differently: it derives the body size from the character grid and recomputes the margins
 * around it. Diglot switching saves the form, records the primary project and job in fields, and
 * then loads the secondary job, so ReturnToPrimary depends on those fields.
 */
#pragma warning disable 168 // "local declared but not used"

using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
#pragma warning disable 1591
using System.Windows.Forms;
using Microsoft.Win32;
using Newtonsoft.Json;
using NetLoc;
using Paratext.Data;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.Users;
using PtxUtils;
using PtxUtils.Progress;
using PublishingAssistant.PAForms;
using PublishingAssistant.Properties;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// The user interface to select the specifications for a generic Typesetting job
    /// </summary>
    public partial class JobSpecificationsForm : Form
    {
        /// <summary>
        /// Optimizes the fit, typically when "Fit lines automatically" is checked.
        /// </summary>
        private void OptimizeFit()
        {
            // When the fit-lines radio button is checked, the target is one more line per page
            // than now; otherwise the leftover space is spread over the existing lines.
            bool toFit = radioButtonFitLines.Checked;
            double pointsRemainingBeyondLines;
            // CalculatePageFit reports whether the text fits, the whole lines per page and the
            // leftover space. The leftover is in millimeters here, even though the variable says
            // points, and it feeds every calculation below.
            if (CalculatePageFit(out int linesPerPage, out pointsRemainingBeyondLines,
                    MeasuringUnits.MuMillimeters, breakingChanges[BreakingChangesEnum.BodyFramePlacement])
                && !toFit)
            {
                // It fits, but we're not trying to fit it, so don't waste time.
                return;
            }
            // Current leading in millimeters, the same unit as the leftover, so the two can be
            // subtracted.
            double oldPoints = ppSpacingInterline.GetStandardizedValue(MeasuringUnits.MuMillimeters);
            // The delta is the amount each case takes away from the chosen values. Fitting one
            // more line needs a full step of leading, so the shortfall is the leading minus the
            // leftover: leading 5 mm and leftover 2 mm give a delta of 3 mm. When not fitting, the
            // delta is the negated leftover, so subtracting it adds the leftover back to the
            // chosen values.
            double pointsDelta = toFit
                ? oldPoints - pointsRemainingBeyondLines
                : -pointsRemainingBeyondLines;
            // The number of lines the leading change is divided across: one more than now when
            // fitting, so 40 becomes 41.
            int totalDesiredLines = linesPerPage + (toFit ? 1 : 0);

            // Chosen from the adjustment check boxes; None means nothing is selected.
            var fitMethod = GetFitAdjustmentMethodology();

            // This runs before the switch, so even the None case resets the optimize colors before
            // it returns.
            SetOptimizeColorsToDefault();

            double newPoints;
            double newTopSpace;
            double newBottomSpace;
            // Gives an even split between the top and bottom margins in the Margins case.
            const double autodistributeFactor = 2;
            // A variable declared with var in one case stays in scope for the whole switch block.
            // That is why later cases assign newMarginTopPts and newMarginBottomPts without
            // declaring them; each case assigns a value before reading it.
            switch (fitMethod)
            {
                case FitAdjustmentMethodology.None:
                    return;
                case FitAdjustmentMethodology.LineSize:
                    if (!ppRunningHeaderSpaceBelow.IsRelative())
                    {
                        // Spreads the delta over every desired line. With leading 5 mm, a delta of
                        // 3 mm and 41 lines, the new leading is 5 − 3/41 ≈ 4.927 mm, and 41 ×
                        // 4.927 ≈ 202 mm matches the old 40 × 5 + 2 mm.
                        newPoints = oldPoints - pointsDelta / totalDesiredLines;
                    }
                    else
                    {
                        // A relative header space changes along with the leading, so its percent
                        // value is added to the divisor as extra lines that share the change.
                        var oldPercent = ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuPercent);
                        newPoints = oldPoints - pointsDelta / (totalDesiredLines + oldPercent);
                    }

                    // Written back in millimeters while the control keeps its displayed units.
                    // Message boxes are allowed here, unlike in the CJK margin updates.
                    ppSpacingInterline.SetNewValueWithoutChangingUnits(newPoints, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;
                case FitAdjustmentMethodology.TopMarginAndSpaceBetween:
                    // The delta is shared between the top margin and the space below the header.
                    // With a footer the divisor is 3 rather than 2, so the space-below value is
                    // counted twice, matching the halving in the SpaceBetweenHeaderAndBody case.
                    // For example, a 3 mm delta with a footer takes 1 mm from each value.
                    newTopSpace = pointsDelta / (ppHasFooter.Checked ? 3 : 2);
                    var newMarginTopPts = ppMarginTop.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newTopSpace;
                    var newSpaceBelowPts = ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newTopSpace;
                    // Both old values are read before either is written, so the order of these two
                    // writes does not change the numbers.
                    ppRunningHeaderSpaceBelow.SetNewValueWithoutChangingUnits(newSpaceBelowPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    ppMarginTop.SetNewValueWithoutChangingUnits(newMarginTopPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;
                case FitAdjustmentMethodology.BottomMarginAndSpaceBetween:
                    // Same split as the top case, but the share comes from the bottom margin
                    // instead of the top.
                    newBottomSpace = pointsDelta / (ppHasFooter.Checked ? 3 : 2);
                    var newMarginBottomPts = ppMarginBottom.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    var oldRunningHeaderSpaceBelow = ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuMillimeters);
                    ppRunningHeaderSpaceBelow.SetNewValueWithoutChangingUnits(oldRunningHeaderSpaceBelow - newBottomSpace, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    ppMarginBottom.SetNewValueWithoutChangingUnits(newMarginBottomPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;

                case FitAdjustmentMethodology.MarginsAndSpaceBetween:
                    // Three values share the delta, and the extra footer slot again counts the
                    // space-below value a second time. With a footer, a 4 mm delta takes 1 mm from
                    // each margin and 1 mm from the space below the header.
                    newBottomSpace = pointsDelta / (ppHasFooter.Checked ? 4 : 3);
                    newMarginBottomPts = ppMarginBottom.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    newMarginTopPts = ppMarginTop.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    var newSpaceBelowFooterPts = ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    ppRunningHeaderSpaceBelow.SetNewValueWithoutChangingUnits(newSpaceBelowFooterPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    ppMarginTop.SetNewValueWithoutChangingUnits(newMarginTopPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    ppMarginBottom.SetNewValueWithoutChangingUnits(newMarginBottomPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;
                case FitAdjustmentMethodology.Margins:
                    // Half the delta comes off each margin, so a 3 mm delta lowers the top and
                    // bottom margins by 1.5 mm each.
                    newBottomSpace = pointsDelta / autodistributeFactor;
                    newMarginTopPts = ppMarginTop.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    newMarginBottomPts = ppMarginBottom.GetStandardizedValue(MeasuringUnits.MuMillimeters) - newBottomSpace;
                    ppMarginTop.SetNewValueWithoutChangingUnits(newMarginTopPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    ppMarginBottom.SetNewValueWithoutChangingUnits(newMarginBottomPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;

                case FitAdjustmentMethodology.MarginTop:
                    // The whole delta comes off this single margin.
                    newMarginTopPts = ppMarginTop.GetStandardizedValue(MeasuringUnits.MuMillimeters) - pointsDelta;
                    ppMarginTop.SetNewValueWithoutChangingUnits(newMarginTopPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;

                case FitAdjustmentMethodology.MarginBottom:
                    newMarginBottomPts = ppMarginBottom.GetStandardizedValue(MeasuringUnits.MuMillimeters) - pointsDelta;
                    ppMarginBottom.SetNewValueWithoutChangingUnits(newMarginBottomPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;

                case FitAdjustmentMethodology.SpaceBetweenHeaderAndBody:
                    // With a footer only half the delta is taken from the space below the header,
                    // consistent with the other cases counting that value twice.
                    double factor = pointsDelta;
                    if (ppHasFooter.Checked) factor /= 2;
                    var newSpaceBelowHeaderPts = ppRunningHeaderSpaceBelow.GetStandardizedValue(MeasuringUnits.MuMillimeters) - factor;
                    ppRunningHeaderSpaceBelow.SetNewValueWithoutChangingUnits(newSpaceBelowHeaderPts, MeasuringUnits.MuMillimeters, showMessageBoxes: true);
                    break;
                // Any other methodology leaves every value unchanged.
                default:
                    break;
            }
        }

        /// <summary>
        /// Calculates an adjustment to one or more of the margins so that the body text and
        /// running headers are positioned properly for a CJK layout.
        /// </summary>
        private void CalculateCJKMarginFit()
        {
            // Nothing is recalculated while programmaticChanges is set.
            if (programmaticChanges)
                return;

            const MeasuringUnits units = MeasuringUnits.MuMillimeters; // An arbitrary unit. Any other could have been selected.
            // The column count is parsed from the text of the columns control.
            var numCols = ParseUtilities.ParseInteger(this.ppNumberOfColumns.Text);
            // Grid height: each grid line takes one interline step, and the line aki is subtracted
            // once, so n lines span n steps minus a single aki. For example, 30 lines at 5 mm with
            // a 1.5 mm aki give 148.5 mm. The grid count is cast to int, which drops any fraction.
            var bodyHeight = (int)this.ppGridLines.Value * this.ppSpacingInterline.GetStandardizedValue(units)
                             - this.ppLineAki.GetStandardizedValue(units);
            var charAki = this.ppCharacterAki.GetStandardizedValue(units);
            // Each column is the character count times (font size plus character aki), minus one
            // trailing aki. The columns are then added together with a gutter between each pair.
            // For example, 40 characters at 3.5 mm with no aki, 2 columns and a 5 mm gutter give 2
            // × 140 + 5 = 285 mm.
            var bodyWidth = ((int)this.ppGridCharacters.Value
                             * (this.ppFontSize.GetStandardizedValue(units) + charAki) - charAki)
                                * numCols
                            + (numCols - 1) * this.ppColumnGutter.GetStandardizedValue(units);
            // A vertical layout swaps the two computed sizes, so the line-based size becomes the
            // width and the character-based size becomes the height.
            if (this.ppChineseJapaneseLayout.Text == "Vertical")
            {
                var temp = bodyHeight;
                bodyHeight = bodyWidth;
                bodyWidth = temp;
            }

            // The header band is the space below the header plus one header line.
            var headerHeight = this.ppRunningHeaderSpaceBelow.GetStandardizedValue(units) +
                               this.ppSpacingInterlineHeader.GetStandardizedValue(units);

            // Only a vertical layout with an outside header adds the header band to the width;
            // every other combination adds it to the height.
            if (this.ppChineseJapaneseLayout.Text == "Vertical" && this.ppHeaderLocation.Text == "Outside")
            {
                bodyWidth += headerHeight;
            }
            else
            {
                bodyHeight += headerHeight;
            }

            // A footer adds a second band of the same size to the height, even in a vertical
            // layout.
            if (this.ppHasFooter.Checked)
                bodyHeight += headerHeight;

            // Add a small tolerance to compensate for rounding.
            bodyHeight += 0.001;
            bodyWidth += 0.001;

            // The leftover space in each direction, used only by the centering cases.
            var extraWidth = ppPageWidth.GetStandardizedValue(units) - bodyWidth;
            var extraHeight = ppPageHeight.GetStandardizedValue(units) - bodyHeight;

            // Rework existing Margin values to accomodate new body size.
            switch (this.ppGridStartingPoint.Text)
            {
                // The starting point names the corner whose two margins stay fixed. Each opposite
                // margin takes the page size minus the fixed margin minus the body: page height
                // 210, top 20 and body 160 give a bottom margin of 30. A starting point not listed
                // here leaves every margin as it was.
                case @"Top/Outside":
                    this.ppMarginInside.SetNewValueWithoutChangingUnits(
                        ppPageWidth.GetStandardizedValue(units)
                        - ppMarginOutside.GetStandardizedValue(units)
                        - bodyWidth, units, showMessageBoxes: false);
                    this.ppMarginBottom.SetNewValueWithoutChangingUnits(
                        ppPageHeight.GetStandardizedValue(units)
                        - ppMarginTop.GetStandardizedValue(units)
                        - bodyHeight, units, showMessageBoxes: false);
                    break;

                case "Top/Inside":
                    this.ppMarginOutside.SetNewValueWithoutChangingUnits(
                        ppPageWidth.GetStandardizedValue(units)
                        - ppMarginInside.GetStandardizedValue(units)
                        - bodyWidth, units, showMessageBoxes: false);
                    this.ppMarginBottom.SetNewValueWithoutChangingUnits(
                        ppPageHeight.GetStandardizedValue(units)
                        - ppMarginTop.GetStandardizedValue(units)
                        - bodyHeight, units, showMessageBoxes: false);
                    break;

                case "Bottom/Outside":
                    this.ppMarginInside.SetNewValueWithoutChangingUnits(
                        ppPageWidth.GetStandardizedValue(units)
                        - ppMarginOutside.GetStandardizedValue(units)
                        - bodyWidth, units, showMessageBoxes: false);
                    this.ppMarginTop.SetNewValueWithoutChangingUnits(
                        ppPageHeight.GetStandardizedValue(units)
                        - ppMarginBottom.GetStandardizedValue(units)
                        - bodyHeight, units, showMessageBoxes: false);
                    break;

                case "Bottom/Inside":
                    this.ppMarginOutside.SetNewValueWithoutChangingUnits(
                        ppPageWidth.GetStandardizedValue(units)
                        - ppMarginInside.GetStandardizedValue(units)
                        - bodyWidth, units, showMessageBoxes: false);
                    this.ppMarginTop.SetNewValueWithoutChangingUnits(
                        ppPageHeight.GetStandardizedValue(units)
                        - ppMarginBottom.GetStandardizedValue(units)
                        - bodyHeight, units, showMessageBoxes: false);
                    break;

                // Top and bottom take equal halves of the extra height. Horizontally the inside
                // margin stays and the outside margin takes the rest.
                case "Center Vertically":
                    this.ppMarginTop.SetNewValueWithoutChangingUnits(extraHeight / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginBottom.SetNewValueWithoutChangingUnits(extraHeight / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginOutside.SetNewValueWithoutChangingUnits(
                        ppPageWidth.GetStandardizedValue(units)
                        - ppMarginInside.GetStandardizedValue(units)
                        - bodyWidth, units, showMessageBoxes: false);
                    break;

                // Inside and outside take equal halves of the extra width. Vertically the top
                // margin stays and the bottom margin takes the rest.
                case "Center Horizontally":
                    this.ppMarginInside.SetNewValueWithoutChangingUnits(extraWidth / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginOutside.SetNewValueWithoutChangingUnits(extraWidth / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginBottom.SetNewValueWithoutChangingUnits(
                        ppPageHeight.GetStandardizedValue(units)
                        - ppMarginTop.GetStandardizedValue(units)
                        - bodyHeight, units, showMessageBoxes: false);
                    break;

                // All four margins take half of the extra space in their direction, so an extra
                // height of 40 mm gives 20 mm at the top and 20 mm at the bottom.
                case "Center Completely":
                    this.ppMarginTop.SetNewValueWithoutChangingUnits(extraHeight / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginBottom.SetNewValueWithoutChangingUnits(extraHeight / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginInside.SetNewValueWithoutChangingUnits(extraWidth / 2,
                        units, showMessageBoxes: false);
                    this.ppMarginOutside.SetNewValueWithoutChangingUnits(extraWidth / 2,
                        units, showMessageBoxes: false);
                    break;
            }
        }

        /// <summary>
        /// Stores the internal values of exactly the four controls that OptimizeFit can write, so
        /// Reset can undo an adjustment.
        /// </summary>
        private void SetAdjustmentCache()
        {
            // Only the first Adjust after a clear is stored, so repeated Adjust clicks still reset
            // to the values from before the first one.
            if (cachedAdjustmentValues.Count > 0)
            {
                // Don't cache again until the cache has been cleared.
                return;
            }

            foreach (var field in new Controls.MeasurementTextBox[]
            {
                this.ppSpacingInterline,
                this.ppMarginTop,
                this.ppMarginBottom,
                this.ppRunningHeaderSpaceBelow,
            })
            {
                this.cachedAdjustmentValues[field] = field.GetInternalValue();
            }
        }
        private void ClearAdjustmentCache()
        {
            // Emptying the cache lets the next Adjust take a fresh snapshot.
            this.cachedAdjustmentValues.Clear();
        }

        /// <summary>
        /// Retrieves the cached settings for the indicated controls.
        /// </summary>
        private void ResetAdjustmentsFromCache()
        {
            // Relies on SetAdjustmentCache having stored an entry for each of these same four
            // controls.
            foreach (var field in new Controls.MeasurementTextBox[]
            {
                this.ppSpacingInterline,
                this.ppMarginTop,
                this.ppMarginBottom,
                this.ppRunningHeaderSpaceBelow,
            })
            {
                field.SetValue(this.cachedAdjustmentValues[field]);
            }

            // Cleared after restoring, so the next Adjust stores the restored values.
            ClearAdjustmentCache();
            SetOptimizeColorsToDefault();
        }

        private void buttonAdjustFit_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                // With no adjustment selected, the user is told how to choose one, and nothing is
                // cached or changed.
                if (GetFitAdjustmentMethodology() == FitAdjustmentMethodology.None)
                {
                    UI.TestableMessageBox(
                        "Use the light blue check boxes to select which values you want to adjust to fit the text.",
                        Localizer.Str("Use the light blue check boxes to select which values you want to adjust to fit the text."),
                        Localizer.Str("Optimize Fit"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Caching comes before OptimizeFit so the stored values are the ones before any
                // change; the fit results are then recomputed from the new values.
                SetAdjustmentCache();
                OptimizeFit();
                PopulateFitResults(null);
                EnableDisableControls();
            });
        }

        private void buttonResetFit_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                ResetAdjustmentsFromCache();
                PopulateFitResults(null);
                // If the box was unchecked, setting it to true raises its CheckedChanged handler,
                // which shows the adjustment check boxes again.
                this.checkBoxOptimizeFit.Checked = true;
                EnableDisableControls();
            });
        }

        private void checkBoxAdjustTopMargin_CheckedChanged(object sender, EventArgs e)
        {
            // Adjusting the top margin and adjusting the body leading exclude each other. Only
            // checking a box acts; unchecking leaves the other boxes alone.
            if (!checkBoxAdjustTopMargin.Checked)
                return;

            checkBoxAdjustBodyLeading.Checked = false;
        }

        private void checkBoxAdjustBottomMargin_CheckedChanged(object sender, EventArgs e)
        {
            // The same exclusion applies to the bottom margin.
            if (!checkBoxAdjustBottomMargin.Checked)
                return;

            checkBoxAdjustBodyLeading.Checked = false;
        }

        private void checkBoxAdjustBodyLeading_CheckedChanged(object sender, EventArgs e)
        {
            // Body leading excludes the other three choices. Unchecking those boxes re-enters
            // their handlers, which return at once because the boxes are now unchecked, so no loop
            // forms.
            if (!checkBoxAdjustBodyLeading.Checked)
                return;

            checkBoxAdjustSpaceBetween.Checked = false;
            checkBoxAdjustTopMargin.Checked = false;
            checkBoxAdjustBottomMargin.Checked = false;
        }

        private void checkBoxAdjustSpaceBetween_CheckedChanged(object sender, EventArgs e)
        {
            // The space-below choice also excludes body leading.
            if (!checkBoxAdjustSpaceBetween.Checked)
                return;

            checkBoxAdjustBodyLeading.Checked = false;
        }

        /// <summary>
        /// Shows or hides the four adjustment choices together; the optimize-fit check box drives
        /// it.
        /// </summary>
        public void AdjustmentControlVisibility(bool visible)
        {
            this.checkBoxAdjustSpaceBetween.Visible = visible;
            this.checkBoxAdjustBodyLeading.Visible = visible;
            this.checkBoxAdjustTopMargin.Visible = visible;
            this.checkBoxAdjustBottomMargin.Visible = visible;
        }

        private void radioButtonFitLines_CheckedChanged(object sender, EventArgs e)
        {
            EnableDisableControls();
        }

        private void ppHasFooter_CheckedChanged(object sender, EventArgs e)
        {
            EnableDisableControls();
        }

        private void ppControl_MarginUpdate(object sender, EventArgs e)
        {
            // Any measurement change refreshes the fit results, passing along the control that
            // changed.
            PopulateFitResults(sender);
        }

        private void ppComboBox_MarginUpdate(object sender, EventArgs e)
        {
            // A combo box change also refreshes which controls are enabled, after updating the fit
            // results.
            PopulateFitResults(sender);
            EnableDisableControls();
        }

        private void checkBoxOptimizeFit_CheckedChanged(object sender, EventArgs e)
        {
            AdjustmentControlVisibility(this.checkBoxOptimizeFit.Checked);
            EnableDisableControls();
        }

        private void ppDiglot_CheckedChanged(object sender, EventArgs e)
        {
            // A CJK grid job cannot be the diglot primary. Unchecking the box here re-enters this
            // handler, which sets the Normal state and refreshes the controls before the message
            // box appears.
            if (GetSelectedJobType() == JobTypes.CJKGrid && ppDiglot.Checked)
            {
                ppDiglot.Checked = false;
                UI.TestableMessageBox(
                    "A CJK Grid job cannot be the primary job in a diglot. If a CJK Grid secondary job does not work for you, use a problem report to submit a feature request.",
                    Localizer.Str("A CJK Grid job cannot be the primary job in a diglot. If a CJK Grid secondary job does not work for you, use a problem report to submit a feature request."),
                    @"Diglot", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // The labels use primary wording only while diglot is checked.
            if (ppDiglot.Checked)
                SetJobSpecificationsState(JobSpecificationsState.DiglotPrimary);
            else
                SetJobSpecificationsState(JobSpecificationsState.Normal);
            EnableDisableControls();
        }

        private void buttonSwitchPrimarySecondary_Click(object sender, EventArgs e)
        {
            ClickExecute(PrimarySecondarySwitch);
        }

        private void buttonReturnToPrimary_Click(object sender, EventArgs e)
        {
            ClickExecute(ReturnToPrimary);
        }

        private void ReturnToPrimary()
        {
            // PrimarySecondarySwitch fills these boxes; if either is empty there is no primary to
            // return to.
            if (this.textBoxPrimaryProject.Text == "" || this.textBoxPrimaryJob.Text == "")
                return;
            // If SaveChanges returns false, the return is abandoned.
            if (!SaveChanges())
                return;

            // The boxes are cleared first. The project is then changed before the job, so the job
            // is chosen only after ChangeProject has run.
            this.textBoxPrimaryProject.Text = "";
            this.textBoxPrimaryJob.Text = "";
            this.ppPtwProject.SelectedItem = this.primaryScrText;
            ChangeProject();

            this.ppJobName.SelectedItem = this.primaryJobName;
            ChangeJob();

            SetJobSpecificationsState(JobSpecificationsState.DiglotPrimary);
        }

        private void PrimarySecondarySwitch()
        {
            // Switching needs both a secondary project and a secondary job.
            if (this.ppDiglotSecondaryProject.Text == "" || this.ppDiglotSecondaryProjectJob.Text == "")
                return;
            if (!this.SaveChanges())
                return;
            // The current project and job become the remembered primary, which ReturnToPrimary
            // restores later.
            this.primaryScrText = this.ppPtwProject.SelectedItem;
            this.primaryJobName = this.ppJobName.SelectedItem;
            this.textBoxPrimaryProject.Text = this.primaryScrText.ToString();
            this.textBoxPrimaryJob.Text = this.primaryJobName.ToString();
            // The primary's diglot settings are copied into the primary display fields, which
            // SetJobSpecificationsState shows in the secondary state.
            this.textBoxPrimaryAlignment.Text = ppDiglotAlignmentOptions.Text;
            this.textBoxPrimaryColumnWidth.Text = ppDiglotSecondaryProjectColWidth.Text;
            this.textBoxPrimaryHeaderSource.Text = ppDiglotRunningHeaderSource.Text;
            this.textBoxPrimaryPageNumSource.Text = ppDiglotPgNumSource.Text;
            this.textBoxPrimaryLayout.Text = ppDiglotColumnLayout.Text;
            this.checkBoxPrimaryFootnoteAtBottom.Checked = ppDiglotFnFrameAtBottom.Checked;
            this.checkBoxPrimaryVersification.Checked = ppDiglotRespectVersification.Checked;
            this.uiMaintainRegistrationCheckBox.Checked = this.ppDiglotMaintainRegistration.Checked;
            // The secondary job choice is read before ChangeProject runs, so the selection used is
            // the one made before the project changes.
            object newPrimaryJobName = this.ppDiglotSecondaryProjectJob.SelectedItem;

            this.ppPtwProject.SelectedItem = this.ppDiglotSecondaryProject.SelectedItem;
            ChangeProject();
            this.ppJobName.SelectedItem = newPrimaryJobName;
            ChangeJob();

            SetJobSpecificationsState(JobSpecificationsState.DiglotSecondary);
        }

        private void ppDiglotSecondaryProjectColWidth_Leave(object sender, EventArgs e)
        {
            UpdateDiglotColumnWidth();
        }

        private void SetJobSpecificationsState(JobSpecificationsState desiredState)
        {
            // Sets the label wording for the state. The primary panels and the Return button are
            // available only in the secondary state, and Switch only outside it.
            switch (desiredState)
            {
                case JobSpecificationsState.Normal:
                    this.labelppPtwProject.Text = Localizer.Str("Paratext Project");
                    this.labelppJobName.Text = Localizer.Str("Typesetting Job");
                    break;
                case JobSpecificationsState.DiglotPrimary:
                    this.labelppPtwProject.Text = Localizer.Str("Primary Project");
                    this.labelppJobName.Text = Localizer.Str("Primary Job");
                    break;
                case JobSpecificationsState.DiglotSecondary:
                    this.labelppPtwProject.Text = Localizer.Str("Secondary Project");
                    this.labelppJobName.Text = Localizer.Str("Secondary Job");
                    break;
            }

            if (desiredState == JobSpecificationsState.DiglotSecondary)
            {
                this.tableLayoutPanelPrimaryProject.Show();
                this.tableLayoutPanelPrimaryLayout.Show();
                this.buttonSwitchPrimarySecondary.Enabled = false;
                this.buttonReturnToPrimary.Enabled = true;
            }
            else
            {
                this.tableLayoutPanelPrimaryProject.Hide();
                this.tableLayoutPanelPrimaryLayout.Hide();
                this.buttonSwitchPrimarySecondary.Enabled = true;
                this.buttonReturnToPrimary.Enabled = false;
            }
        }

        private void UpdateDiglotColumnWidth()
        {
            // The error is cleared first, so it also goes away whenever one of the checks below
            // returns early.
            errorProviderForm.SetError(ppDiglotSecondaryProjectJob, "");

            // Applies only to a diglot with both a secondary project and a secondary job chosen.
            if (!ppDiglot.Checked ||
                String.IsNullOrEmpty(ppDiglotSecondaryProjectJob.Text) ||
                String.IsNullOrEmpty(ppDiglotSecondaryProject.Text))
                return;

            JobSpecs secJobSpecs = new JobSpecs(ppDiglotSecondaryProjectJob.Text, (ScrText)ppDiglotSecondaryProject.SelectedItem);
            // Reads the secondary job's saved specs; nothing is normalized unless that job is a
            // CJK grid job.
            if (secJobSpecs.GetValue("ppJobType") != "CJKGrid")
                return;

            // A vertical secondary job is flagged, but its width is still normalized.
            if (secJobSpecs.GetValue("ppChineseJapaneseLayout") == "Vertical")
                errorProviderForm.SetError(ppDiglotSecondaryProjectJob, Localizer.Str("The secondary job cannot be vertical."));

            var diglotWidth = ppDiglotSecondaryProjectColWidth.GetStandardizedValue(MeasuringUnits.MuMillimeters);
            // The secondary font size is stored in points and is converted to millimeters to match
            // the width.
            var secJobFontSize = UnitUtilities.ConvertStringValueToUnits(
                secJobSpecs.GetValue("ppFontSize"), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);

            // Rounds the width to a whole number of secondary characters. For example, 100 mm at a
            // 3.5 mm font is 28.57 characters, which rounds to 29 and gives 101.5 mm. Math.Round
            // uses banker's rounding by default, so an exact half goes to the even count.
            var normalized = Math.Round(diglotWidth / secJobFontSize) * secJobFontSize;
            ppDiglotSecondaryProjectColWidth.SetNewValueWithoutChangingUnits(normalized, MeasuringUnits.MuMillimeters);
        }


        private void ppDiglotSecondaryProjectJob_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateDiglotColumnWidth();
            EnableDisableControls();
        }

        private void buttonCreateSecondaryTaggedText_Click(object sender, EventArgs e)
        {
            // Outside test mode, each flag is set when the high bit 0x8000 of that key's state is
            // on. Validation is skipped only when both flags are set, and both are logged.
            bool skipValidation1 = !UI.TestMode && ((PublishingAssistant.Utilities.FormUtilities.GetKeyState(0x11) & 0x8000) != 0);
            bool skipValidation2 = !UI.TestMode && ((PublishingAssistant.Utilities.FormUtilities.GetKeyState(0x12) & 0x8000) != 0);

            DebugUtilities.LogKeys("CreateSecondaryTaggedText", false, skipValidation1, skipValidation2);
            ClickExecute(() =>
            {
                CreateSecondaryTaggedText(skipValidation1 && skipValidation2);
            }, true);
        }

        public void CreateSecondaryTaggedText(bool skipValidation)
        {
            // The current choices are saved into Job.JobSpecs first, so the secondary specs read
            // below come from the latest settings.
            var userChoices = GatherUserChoices(IDUtilities.IsIDAppRunning());
            Job.JobSpecs = SaveSpecs(userChoices);
            var secScrText = (ScrText)ppDiglotSecondaryProject.SelectedItem;
            // Each missing choice sets an error on its control and switches to the diglot tab; a
            // valid choice clears that error.
            if (secScrText == null)
            {
                this.errorProviderForm.SetError(ppDiglotSecondaryProject,
                    Localizer.Str("You must select a secondary project."));
                this.tabControlJobSpecifications.SelectedTab = this.tabPageDiglot;
                return;
            }
            this.errorProviderForm.SetError(ppDiglotSecondaryProject, null);

            var secJobName = ppDiglotSecondaryProjectJob.Text;
            if (String.IsNullOrWhiteSpace(secJobName))
            {
                this.errorProviderForm.SetError(ppDiglotSecondaryProjectJob,
                    Localizer.Str("You must select a secondary job."));
                this.tabControlJobSpecifications.SelectedTab = this.tabPageDiglot;
                return;
            }
            this.errorProviderForm.SetError(ppDiglotSecondaryProjectJob, null);

            Job secJob = new Job(secJobName, secScrText);
            // A temporary form prepares the secondary job's specifications and is disposed
            // straight after.
            using (var form = new JobSpecificationsForm())
            {
                form.PrepareSecondaryJobSpecifications(secScrText, secJob);
            }

            var theSecondaryJob = Job.JobSpecs.GetSecondaryJobSpecs();
            // If there are no secondary specs, nothing is created and no message is shown.
            if (theSecondaryJob == null) return;
            // Any validation problem stops creation; the problem values go to the trace log rather
            // than into the message.
            if (!skipValidation)
            {
                var secondaryForm = new JobSpecificationsFormConfiguration(theSecondaryJob.GetSavedSpecs());
                var problems = secondaryForm.ValidateAllSpecs();
                if (problems.Count > 0)
                {
                    UI.TestableMessageBox(
                        "There were errors validating the secondary job. Please switch to it and resave it, ensuring there are no errors.",
                        Localizer.Str("There were errors validating the secondary job. Please switch to it and resave it, ensuring there are no errors."),
                        Localizer.Str("Secondary Job Validation Errors"),
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    Trace.TraceInformation(@"The secondary errors were:");
                    foreach (var error in problems)
                    {
                        Trace.TraceInformation(@"    " + error.Value );
                    }
                    return;
                }
            }

            // Usage and the active project, job and first selected book are recorded before the
            // documents are added.
            TrackUsage(userChoices, "CreateSecondaryTaggedText");

            Trace.TraceInformation($"~~~ {"CreateSecondaryTaggedText " + selectedBooks.AllIds()}");
            // The recorded name is the first selected book's number in file-name digit form
            // followed by its book ID.
            ActiveCacheUtilities.RecordActiveNames(scrText.Directory, Job.JobName,
                PAUtilities.BookFileNameDigits(selectedBooks.FirstSelectedBookNum) +
                Canon.BookNumberToId(selectedBooks.FirstSelectedBookNum));
            // The global flag is set before AddDocsToJob runs on the secondary job with the books
            // selected here.
            PAGlobal.JustCreateTaggedTextFiles = true;
            secJob.AddDocsToJob(selectedBooks, this, true, false, false);
            // The form is made visible again after the documents are added.
            this.Visible = true;
        }

        private void OptionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(PublishingAssistant.Utilities.FormUtilities.RunDialogAction<OptionsForm>(), true);
        }

        private void showHelpTextsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Flips the stored setting and reapplies the tooltips at once.
            PAGlobal.AppSettings.ShowHelpTexts = !PAGlobal.AppSettings.ShowHelpTexts;
            ConfigureToolTips();
        }

        private void userPermissionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                // An unapproved user sees a message, and the action ends by throwing
                // QuietPACancel.
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.");
                }
                // The connection is checked before the project and job. The current choices are
                // then saved into the job's specs before the permissions are edited.
                SharingUtilities.CheckInternet();
                if (scrText == null || Job == null)
                    throw new InvalidPADataException("You must select a project and job before you can edit permissions.", Localizer.Str("You must select a project and job before you can edit permissions."));
                Job.JobSpecs = SaveSpecs(GatherUserChoices(false));
                PublishingAssistant.Utilities.MenuUtilities.ClickUserPermissions(Job);
            }, true);
            PublishingAssistant.Utilities.FormUtilities.FrontForm(this);
        }


        private void sendReceiveThisJobToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.");
                }

                SharingUtilities.CheckInternet();
                if (scrText == null || Job == null)
                    throw new InvalidPADataException("You must select a project and job before you can Send/Receive it.", Localizer.Str("You must select a project and job before you can Send/Receive it."));
                PublishingAssistant.Utilities.MenuUtilities.ClickSendReceiveThisJob(Job);
            }, true);
            PublishingAssistant.Utilities.FormUtilities.FrontForm(this);
        }

        /// <summary>
        /// Same checks as send/receive, but it calls ForceOverwriteFromCloud and does not bring the
        /// form to the front afterward.
        /// </summary>
        private void sendReceiveThisJobForceUpdateToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.");
                }

                SharingUtilities.CheckInternet();
                if (scrText == null || Job == null)
                    throw new InvalidPADataException("You must select a project and job before you can Send/Receive it.", Localizer.Str("You must select a project and job before you can Send/Receive it."));
                PublishingAssistant.Utilities.MenuUtilities.ForceOverwriteFromCloud(Job);
            }, true);
        }

        private void getNewJobForProjectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(() =>
            {
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.");
                }

                // Pending changes are saved before the sharing dialog opens; if the save returns
                // false, nothing further happens.
                if (!SaveChanges())
                    return;
                SharingUtilities.CheckInternet();

                using (var sharingForm = new SharingForm(scrText))
                {
                    PublishingAssistant.Utilities.FormUtilities.PAShowDialog(sharingForm);
                }

                if (scrText == null)
                    return; // No receipt was done.

                // The old name and list are kept so a received job can be told apart from the
                // existing ones.
                string oldJobName = ppJobName.Text;
                var oldItems = ppJobName.Items.Cast<string>().ToList();
                PopulateJobComboBoxForScrText(scrText, ppJobName);

                // An unchanged count is taken to mean no new job, so the previous selection is
                // restored.
                if (oldItems.Count == ppJobName.Items.Count)
                {
                    PublishingAssistant.Utilities.FormUtilities.SetComboBoxIndex(oldJobName, ppJobName);
                }
                else
                {
                    string newJob = "";
                    foreach (var obj in ppJobName.Items)
                    {
                        var option = obj.ToString();
                        if (!oldItems.Contains(option))
                        {
                            // This one is new. It might be wrong if multiple jobs were received, but that
                            // really shouldn't happen very often.
                            newJob = option;
                        }
                    }

                    // If no new name is found, the selection stays as
                    // PopulateJobComboBoxForScrText left it.
                    if (!String.IsNullOrEmpty(newJob))
                    {
                        PublishingAssistant.Utilities.FormUtilities.SetComboBoxIndex(newJob, ppJobName);
                    }
                }

                // Runs in both branches, after the selection is settled.
                ChangeJob(); // Make sure the related dialog choices are updated.
            }, true);
        }

        private void getNewJobForProjectToolStripMenuItem_VisibleChanged(object sender, PaintEventArgs e)
        {
            // The menu text names the current project, or offers any job when no project is open.
            if (scrText == null)
                uiGetNewJobForProjectToolStripMenuItem.Text = Localizer.Str("Send/Receive any job...");
            else
                uiGetNewJobForProjectToolStripMenuItem.Text = string.Format(Localizer.Str("Get new job for {0}..."), scrText.Name);
        }

        private void ppXRefUseFNoteSequence_CheckedChanged(object sender, EventArgs e)
        {
            // If the value can be changed, then make sure it's enabled. Otherwise, just gray it out.
            if (ppXRefUseFNoteSequence.Checked)
            {
                ppXRefCallerSequence.Enabled = false;
                ppXRefNumbering.Enabled = false;
            }
            else
            {
                // Each control is re-enabled only if it is not listed in disabledControlNames.
                ppXRefCallerSequence.Enabled = !disabledControlNames.Contains("ppXRefCallerSequence");
                ppXRefNumbering.Enabled = !disabledControlNames.Contains("ppXRefNumbering");
            }
        }

        private void ppChineseJapaneseLayout_SelectedIndexChanged(object sender, EventArgs e)
        {
            ppControl_MarginUpdate(sender, e);
            // The header-location choice is visible only in a vertical layout, the only case in
            // which CalculateCJKMarginFit reads it.
            this.ppHeaderLocation.Visible = this.ppChineseJapaneseLayout.Text == "Vertical";
            this.linkLabelppHeaderLocation.Visible = this.ppChineseJapaneseLayout.Text == "Vertical";
        }

        private void ppFontTitleHeadingChapterName_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetDefaultTitleHeadingChapterStyle();
        }
    }
}
