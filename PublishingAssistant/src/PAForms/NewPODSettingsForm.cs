/*
 * A dialog for print-on-demand page settings that lets the user pick a page size, type a custom
 * width and height, and adjust the margin and edge space of four page sides. For each side, a new
 * margin and a new edge space are linked through the read-only current values: editing either one
 * recomputes the other so that their difference to the current pair stays balanced. After each
 * edit, all four new edge spaces are checked against PODCalculator.MinimumEdgeSpace and marked
 * through ErrorProvider1. OK closes the dialog only when that check passes. The arrays and
 * calculator are assigned only by the constructor that takes a PODCalculator, so the parameterless
 * one leaves them null.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public partial class NewPODSettingsForm : Form
    {
        /// <summary>
        /// The four arrays share one index order: 0 top, 1 bottom, 2 inside, 3 outside. The Leave
        /// handlers pass these indices, so reordering any array would link the wrong boxes.
        /// </summary>
        private readonly TextBox[] currentMargins;
        private readonly TextBox[] currentEdgeSpaces;
        private readonly TextBox[] newMargins;
        private readonly TextBox[] newEdgeSpaces;
        private readonly PODCalculator calculator;

        public NewPODSettingsForm()
        {
            InitializeComponent();
            NetLoc.ParatextLocalizer.Ctrl(this);
        }

        public NewPODSettingsForm(PODCalculator calculator)
            : this()
        {
            Icon = ResourceUtilities.GetIconResource("PA7");

            currentMargins = new TextBox[] { txtCurrentTopMargin, txtCurrentBottomMargin, txtCurrentInsideMargin, txtCurrentOutsideMargin };
            currentEdgeSpaces = new TextBox[] { txtCurrentTopEdgeSpace, txtCurrentBottomEdgeSpace, txtCurrentInsideEdgeSpace, txtCurrentOutsideEdgeSpace };
            newMargins = new TextBox[] { txtNewTopMargin, txtNewBottomMargin, txtNewInsideMargin, txtNewOutsideMargin };
            newEdgeSpaces = new TextBox[] { txtNewTopEdgeSpace, txtNewBottomEdgeSpace, txtNewInsideEdgeSpace, txtNewOutsideEdgeSpace };
            this.calculator = calculator;
        }

        /// <summary>
        /// Checks all four sides without stopping at the first failure, so every box gets its error
        /// icon set or cleared. Returns false if any side is below the minimum. Text such as "4.5
        /// mm" is read as millimetres.
        /// </summary>
        private bool MarginValidate()
        {
            var message = string.Format(NetLoc.Localizer.Str("There must be at least {0} mm of edge space."), PODCalculator.MinimumEdgeSpace);
            var result = true;
            for (int i = 0; i <= 3; i++)
            {
                var edgeSpace = UnitUtilities.ConvertStringValueToUnits(newEdgeSpaces[i].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
                if (edgeSpace < PODCalculator.MinimumEdgeSpace)
                {
                    ErrorProvider1.SetError(newEdgeSpaces[i], message);
                    result = false;
                }
                else
                {
                    ErrorProvider1.SetError(newEdgeSpaces[i], null);
                }
            }

            return result;
        }

        private void txtNewTopMargin_Leave(object sender, EventArgs e)
        {
            // Each side's handler only forwards its array index to the shared routine.
            DebugUtilities.CatchEventExceptions(() => LeaveMargin(0));
        }

        private void txtNewBottomMargin_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveMargin(1));
        }

        private void txtNewInsideMargin_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveMargin(2));
        }

        private void txtNewOutsideMargin_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveMargin(3));
        }

        /// <summary>
        /// New edge space = current edge space + new margin − current margin. Example: current edge
        /// 6, current margin 15, new margin 12 gives 6 + 12 − 15 = "3.0 mm". The result is written
        /// with one decimal in invariant culture and then revalidated.
        /// </summary>
        private void LeaveMargin(int index)
        {
            newEdgeSpaces[index].Text = (UnitUtilities.ConvertStringValueToUnits(currentEdgeSpaces[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
                + UnitUtilities.ConvertStringValueToUnits(newMargins[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
                - UnitUtilities.ConvertStringValueToUnits(currentMargins[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)).ToString("F1", CultureInfo.InvariantCulture) + " mm";

            MarginValidate();
        }

        private void txtNewTopEdgeSpace_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveEdgeSpace(0));
        }

        private void txtNewBottomEdgeSpace_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveEdgeSpace(1));
        }

        private void txtNewInsideEdgeSpace_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveEdgeSpace(2));
        }

        private void txtNewOutsideEdgeSpace_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() => LeaveEdgeSpace(3));
        }

        /// <summary>
        /// The inverse of LeaveMargin: new margin = current margin + new edge space − current edge
        /// space. Example: margin 15, edge 6, new edge 8 gives "17.0 mm". Unlike LeaveMargin, it is
        /// public.
        /// </summary>
        public void LeaveEdgeSpace(int index)
        {
            newMargins[index].Text = (UnitUtilities.ConvertStringValueToUnits(currentMargins[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
                + UnitUtilities.ConvertStringValueToUnits(newEdgeSpaces[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
                - UnitUtilities.ConvertStringValueToUnits(currentEdgeSpaces[index].Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)).ToString("F1", CultureInfo.InvariantCulture) + " mm";

            MarginValidate();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // cmdOK has CausesValidation set to false, so the edge-space check runs here instead.
            // When the check fails, the dialog stays open with its error icons shown.
            DebugUtilities.CatchClickExceptions(() =>
                                                {
                                                    if (MarginValidate())
                                                    {
                                                        DialogResult = DialogResult.OK;
                                                        Close();
                                                    }
                                                });
        }

        private void txtCustomWidth_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    // Convert.ToInt32 rounds the millimetre value to a whole number. The box is
                    // then rewritten from the stored value, so it shows exactly what the
                    // calculator holds.
                    calculator.CustomWidth =
                        Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(txtCustomWidth.Text,
                                                                                MeasuringUnits.MuMillimeters,
                                                                                MeasuringUnits.MuMillimeters));
                    txtCustomWidth.Text = calculator.CustomWidth + " mm";
                });
        }

        private void txtCustomHeight_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                                                {
                                                    calculator.CustomHeight =
                                                        Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(
                                                            txtCustomHeight.Text, MeasuringUnits.MuMillimeters,
                                                            MeasuringUnits.MuMillimeters));
                                                    txtCustomHeight.Text = calculator.CustomHeight + " mm";
                                                });
        }

        private void EnableDisableControls()
        {
            // The custom width and height boxes are enabled only when the combo text is exactly
            // "Custom".
            if (comboPageSize.Text == "Custom")
            {
                txtCustomWidth.Enabled = true;
                txtCustomHeight.Enabled = true;
            }
            else
            {
                txtCustomWidth.Enabled = false;
                txtCustomHeight.Enabled = false;
            }
        }

        private void NewPODSettingsForm_Load(object sender, EventArgs e)
        {
            // If the wrapper returns false, the form closes instead of showing.
            if (!DebugUtilities.CatchEventExceptions(EnableDisableControls)) Close();
        }

        private void comboPageSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(EnableDisableControls);
        }
    }
}
