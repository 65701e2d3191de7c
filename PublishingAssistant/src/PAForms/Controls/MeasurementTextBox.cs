using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms.Controls
{
    /// <summary>
    /// A text box intended for use in a parameter of a Job Specification
    /// </summary>
    public class MeasurementTextBox : TextBox
    {
        /// <summary>
        /// A calculation that returns the items that the calculation depends on for the default value
        /// </summary>
        private Func<string> defaultValueCalculation;

        /// <summary>
        /// A function that returns a standardized relative baseline (relative to the page dimensions)
        /// in desired units
        /// </summary>
        private Func<MeasuringUnits, double> standardizedRelativeBaselineCalculation;

        /// <summary>
        /// The depth until we should stop listening to calls to update the default value
        /// </summary>
        private int ignoreTextChangedDepth;

        /// <summary>
        /// A reference to the measurement text box that is the baseline for relative measures
        /// </summary>
        public MeasurementTextBox RelativeReferenceBox;

        private IContainer components;

        /// <summary>
        /// A list of controls that the default value depends on
        /// </summary>
        private Control[] dependencies = Array.Empty<Control>();

        // Always update the default value immediately when a dependency changes.
        // If the MeasurementTextBox has focus while this happens, it doesn't matter, because no
        // event will fire when it loses focus if it has not changed. And if it hadn't focus,
        // we need to update the display.
        private readonly EventHandler defaultValueUpdateHandler;

        /// <summary>
        /// Whether we are currently ignoring calls to update the default value
        /// </summary>
        private bool IgnoreTextChanged => ignoreTextChangedDepth > 0;

        /// <summary>
        /// Whether this box has a default value (which is the IDML default, not a numerical default)
        /// </summary>
        private bool isDefaultValue = true;

        /// <summary>
        /// Constructor.
        /// </summary>
        public MeasurementTextBox()
        {
            InitializeComponent();
            NetLoc.ParatextLocalizer.Ctrl(this);
            // Gray text marks a computed default; Black marks a value the user typed. The box
            // starts in the default state.
            ForeColor = Color.Gray;
            TextChanged += (object sender, EventArgs args) =>
            {
                // Changes made from code are wrapped in ignoreTextChangedDepth, so they are not
                // mistaken for user edits.
                if (IgnoreTextChanged)
                {
                    return;
                }
                // Emptying the box while it does not have focus goes back to the default. Emptying
                // it while typing counts as a user value until Leave.
                if (Text == "" && !Focused)
                {
                    isDefaultValue = true;
                    ForeColor = Color.Gray;
                    UpdateDefaultValue();
                }
                else
                {
                    isDefaultValue = false;
                    ForeColor = Color.Black;
                }

                // Parameter has been changed manually
                SetBackColorToDefault();
            };
            Leave += (object sender, EventArgs args) =>
            {
                // Setting Text below would otherwise fire TextChanged and clear the default flag.
                ignoreTextChangedDepth++;

                // There is now no user text. We reset the options to use the default value.
                if (Text == "" || isDefaultValue)
                {
                    isDefaultValue = true;
                    ForeColor = Color.Gray;
                    UpdateDefaultValue();
                }
                else
                {
                    isDefaultValue = false;
                    ForeColor = Color.Black;
                }
                // We have to update the box, even if the units are unchanged, in case the user's input was not properly formatted.
                Text = ParseUtilities.AddDefaultUnitIfNecessary(Text,
                    JobSpecificationsFormConfiguration.GetDefaultUnit(Name));

                SetBackColorToDefault();
                ignoreTextChangedDepth--;
            };
            Enter += (object sender, EventArgs args) =>
            {
                // Clearing the text on Enter must not count as a user edit, so the default flag
                // survives until Leave.
                ignoreTextChangedDepth++;
                if (isDefaultValue)
                {
                    Text = "";
                }
                ignoreTextChangedDepth--;
            };
            defaultValueUpdateHandler = (object sender, EventArgs args) =>
            {
                // Always update the default value immediately when the value we are dependent on changes.
                // If the MeasurementTextBox has focus while this happens, it doesn't matter, because no
                // event will fire when it loses focus if it has not changed.
                if (IgnoreTextChanged)
                {
                    return;
                }
                UpdateDefaultValue();
            };
        }

        /// <summary>
        /// Sets the default value function and updates it UNLESS the user types in his own text
        /// </summary>
        /// <param name="defaultValueCalculation">a function that returns the current default value</param>
        /// <param name="newDependencies">a parameter list of controls that the default value depends on</param>
        public void SetDefaultValueFunction(Func<string> defaultValueCalculation,
            params Control[] newDependencies)
        {
            // Must come first, because it sets the calculation that SetToDefaultValue then uses.
            SetDefaultValueFunctionWithoutChangingValue(defaultValueCalculation, newDependencies);
            // This actually changes the value
            SetToDefaultValue();
        }

        /// <summary>
        /// Sets the default value function and updates it but does not update it UNLESS the user types in his own text
        /// </summary>
        /// <param name="defaultValueCalculation">a function that returns the current default value</param>
        /// <param name="newDependencies">a parameter list of controls that the default value depends on</param>
        public void SetDefaultValueFunctionWithoutChangingValue(Func<string> defaultValueCalculation,
            params Control[] newDependencies)
        {
            this.defaultValueCalculation = defaultValueCalculation;
            // Handlers come off the old dependency list before new ones are added. Without this,
            // calling twice would attach duplicate handlers and leave stale ones behind.
            foreach (Control dependency in dependencies)
            {
                // A check box's Text does not change when it is ticked, so check boxes are watched
                // through CheckedChanged instead of TextChanged.
                if (dependency is CheckBox)
                {
                    ((CheckBox) dependency).CheckedChanged -= defaultValueUpdateHandler;
                }
                else
                {
                    dependency.TextChanged -= defaultValueUpdateHandler;
                }
            }
            foreach (Control dependency in newDependencies)
            {
                if (dependency is CheckBox)
                {
                    ((CheckBox) dependency).CheckedChanged += defaultValueUpdateHandler;
                }
                else
                {
                    dependency.TextChanged += defaultValueUpdateHandler;
                }
            }
            dependencies = newDependencies;

            // This actually does not change the value
            UpdateDefaultValue();
        }

        /// <summary>
        /// Sets the current value to default, and subsequently listens to changes of values that the default
        /// value depends on
        /// </summary>
        public void SetToDefaultValue()
        {
            // Does not raise the ignore depth itself. UpdateDefaultValue does that around its own
            // Text change.
            isDefaultValue = true;
            ForeColor = Color.Gray;
            UpdateDefaultValue();
        }

        /// <summary>
        /// Updates the given default value, calling all notification functions registered with it in the
        /// process
        /// </summary>
        private void UpdateDefaultValue()
        {
            // A counter rather than a bool, so nested calls (for example SetValue calling
            // SetToDefaultValue) do not turn ignoring off too early.
            ignoreTextChangedDepth++;
            if (isDefaultValue)
            {
                Text = CalculateDefaultValue();
            }
            ignoreTextChangedDepth--;
            // do not set back to black - user can not see default value except when focused
        }

        /// <summary>
        /// Calculates and returns the default value
        /// </summary>
        /// <returns>the given default value</returns>
        private string CalculateDefaultValue()
        {
            // Throws NullReferenceException if no default function has been set yet.
            return defaultValueCalculation();
        }

        /// <summary>
        /// Returns true if the currently entered text box value is relative to some other value
        /// </summary>
        /// <returns>true if relative, false otherwise</returns>
        public bool IsRelative()
        {
            // Text counts as relative if it has a relative unit or is written as a fraction.
            return UnitUtilities.IsRelativeUnit(GetUnit()) || ParseUtilities.ValidateFraction(Text);
        }

        public void SetStandardizedBaselineFunction(Func<MeasuringUnits, double> standardizedRelativeValueCalculationDelegate)
        {
            standardizedRelativeBaselineCalculation = standardizedRelativeValueCalculationDelegate;
        }

        /// <summary>
        /// Returns the standardized (mm) value of this text box in the desired units
        /// </summary>
        /// <param name="units">the MeasuringUnits of the returned double (must not be MuNone)</param>
        /// <returns>a standardized (mm) value of this text box</returns>
        public double GetStandardizedValue(MeasuringUnits units)
        {
            // An empty box is measured by its computed default, not treated as zero.
            string textForCalculation = Text;
            if (string.IsNullOrEmpty(textForCalculation))
            {
                textForCalculation = CalculateDefaultValue();
            }

            // The only way to read a Number spec: with MuNone. Text that fails validation gives 0,
            // not an exception.
            if (JobSpecificationsFormConfiguration.GetSpecType(Name) == SpecType.Number &&
                units == MeasuringUnits.MuNone)
            {
                if (JobSpecificationsFormConfiguration.QuickValidateNumber(Name, textForCalculation))
                {
                    return ParseUtilities.ParseDouble(textForCalculation);
                }
                return 0;
            }

            if (units == MeasuringUnits.MuNone)
            {
                throw new ArgumentException("MuNone is only a valid measuring unit for Number Types");
            }

            if (JobSpecificationsFormConfiguration.GetSpecType(Name) == SpecType.Number)
            {
                throw new ArgumentException("Unitless numbers cannot be converted to a measurement system.");
            }

            // Measurement text that fails validation also gives 0, so callers cannot tell it apart
            // from a real zero.
            if (!JobSpecificationsFormConfiguration.QuickValidateMeasurement(Name, textForCalculation))
            {
                return 0;
            }

            // Stays at MaxValue unless a baseline is found below. In that case the conversion gets
            // no meaningful page size.
            double toPageUnitValue = Double.MaxValue;
            if (IsRelative())
            {
                // We really should not be requiring a relative reference box, even though one is highly recommended.  But
                // if we aren't requiring them, we need to provide an else to this if statement.  There is no obvious way
                // in which we can provide a relative reference box if one is not supplied, so as a stopgap measure we
                // are check against that before doing a relative size calculation.
                if (RelativeReferenceBox != null || standardizedRelativeBaselineCalculation != null)
                {
                    if (UnitUtilities.IsRelativeUnit(units))
                    {
                        // Asking for a relative unit returns the value in the text's own unit,
                        // using a baseline of 1, so no page size is needed.
                        return UnitUtilities.ConvertStringValueToUnits(textForCalculation, GetUnit(), 1, GetUnit());
                    }
                    if (standardizedRelativeBaselineCalculation != null)
                    {
                        toPageUnitValue = standardizedRelativeBaselineCalculation(units);
                    }
                    else
                    {
                        // Recursive: a chain of reference boxes that loops back to this one would
                        // recurse without end.
                        toPageUnitValue = RelativeReferenceBox.GetStandardizedValue(units);
                    }

                    // This might end up being a relative distance or a fraction
                    if (ParseUtilities.ValidateFraction(textForCalculation))
                    {
                        // A fraction such as 1/4, with a 200 mm baseline, gives 50 mm.
                        return toPageUnitValue * ParseUtilities.ParseFraction(textForCalculation);
                    }
                }
                else
                {
                    switch (units)
                    {
                        // If we need a relative unit with percent or per mille types, we should allow those to pass
                        // through the absolute calculator in any case, as we can handle this within the normal
                        // calculation rather than needing an external relative reference
                        case MeasuringUnits.MuPercent:
                        case MeasuringUnits.MuPerMille:
                            break;

                        default:
                            throw new ArgumentException(
                                $"{Name} allows relative units without a relative reference. The offending value is \"{Text}\"");
                    }
                }
            }

            if (UnitUtilities.IsRelativeUnit(units))
            {
                if (RelativeReferenceBox != null || standardizedRelativeBaselineCalculation != null)
                {
                    if (standardizedRelativeBaselineCalculation != null)
                    {
                        // The baseline is always taken in millimetres, and the conversion below is
                        // told that unit.
                        toPageUnitValue = standardizedRelativeBaselineCalculation(MeasuringUnits.MuMillimeters);
                    }
                    else
                    {
                        toPageUnitValue = RelativeReferenceBox.GetStandardizedValue(MeasuringUnits.MuMillimeters);
                    }
                    return UnitUtilities.ConvertStringValueToUnits(textForCalculation,
                        JobSpecificationsFormConfiguration.GetDefaultUnit(Name), toPageUnitValue,
                        MeasuringUnits.MuMillimeters, units);
                }
                switch (units)
                {
                    // See previous reasoning for why this may happen before we throw this exception
                    case MeasuringUnits.MuPercent:
                    case MeasuringUnits.MuPerMille:
                        break;

                    default:
                        throw new ArgumentException(
                            $"{Name} expects relative units without a relative reference. The offending value is \"{Text}\"");
                }
            }

            return UnitUtilities.ConvertStringValueToUnits(textForCalculation,
                JobSpecificationsFormConfiguration.GetDefaultUnit(Name), toPageUnitValue, units, units);
        }

        /// <summary>
        /// Returns the internal value that will get passed to third-party code to set the value of the IDML,
        /// if the default is not set.
        /// </summary>
        /// <returns>the user-set value, or the empty string if default</returns>
        public string GetInternalValue()
        {
            // An empty string tells the caller to keep the IDML default.
            if (isDefaultValue)
            {
                return "";
            }
            return Text;
        }

        /// <summary>
        /// Sets the text in the textbox to a given value
        /// </summary>
        public void SetValue(string value)
        {
            // The ignore depth stays raised while the value is loaded from code, so loading does
            // not look like user input.
            ignoreTextChangedDepth++;
            // Null or empty input means "use the default", not an empty user value.
            if (string.IsNullOrEmpty(value))
            {
                SetToDefaultValue();
            }
            else
            {
                isDefaultValue = false;
                ForeColor = Color.Black;
                Text = value;
            }
            ignoreTextChangedDepth--;
        }

        /// <summary>
        /// Validates the text in the textbox against information from the JobSpecificationsForm - we cannot enforce
        /// more extensive checks without extensive provided behavior from the JobSpecificationsForm.
        /// </summary>
        /// <param name="vrs">the list of view restrictions to verify this with</param>
        /// <returns>an error, or the empty string if there are no errors</returns>
        public string Validate(Dictionary<string, string> vrs)
        {
            return new JobSpecificationsFormConfiguration(vrs).ValidateSpec(Name);
        }

        /// <summary>
        /// Gets the unit of the textbox - this generally only makes sense for measurement textboxes, and is
        /// generally only provided as convenience rather than defining different classes.
        /// </summary>
        /// <returns>MeasuringUnits.MuNone in the case of a numeric textbox, or one of the valid existing
        /// MeasuringUnits otherwise</returns>
        public MeasuringUnits GetUnit()
        {
            return UnitUtilities.GetMeasurementUnitOfString(Text, JobSpecificationsFormConfiguration.GetDefaultUnit(Name));
        }

        /// <summary>
        /// Sets the back color property to white
        /// </summary>
        public void SetBackColorToDefault()
        {
            BackColor = Color.White;
        }

        /// <summary>
        /// Sets the new value of the text box but converts units to fit the value in the units defined
        /// in the text box (e.g. in points, centimeters, etc)
        /// </summary>
        /// <param name="value">value to set in units without units defined</param>
        /// <param name="units">the units to interpret the value as before being converted</param>
        /// <param name="showMessageBoxes">true to set the back color to sky blue to mark a calculated value</param>
        public void SetNewValueWithoutChangingUnits(double value, MeasuringUnits units,
            bool showMessageBoxes = false)
        {
            double convertedValue;
            if (standardizedRelativeBaselineCalculation != null)
            {
                // Converts into the unit the box already shows, so a value in any unit keeps the
                // box's unit. Relative units are measured against the baseline in millimetres.
                convertedValue = UnitUtilities.ConvertUnits(value, units, GetUnit(), 0, MeasuringUnits.MuNone,
                                                            standardizedRelativeBaselineCalculation(MeasuringUnits.MuMillimeters),
                                                            MeasuringUnits.MuMillimeters);
            }
            else if (RelativeReferenceBox != null)
            {
                convertedValue = UnitUtilities.ConvertUnits(value, units, GetUnit(), 0, MeasuringUnits.MuNone,
                                                            RelativeReferenceBox.GetStandardizedValue(MeasuringUnits.MuMillimeters),
                                                            MeasuringUnits.MuMillimeters);
            }
            else
            {
                convertedValue = UnitUtilities.ConvertUnits(value, units, GetUnit());
            }

            // Fixed three decimals with the invariant culture, so the decimal point is always "."
            // whatever the locale. For example 12.5 mm shows as "12.500 mm".
            Text = convertedValue.ToString("F3", System.Globalization.CultureInfo.InvariantCulture) + " "
                   + UnitUtilities.GetMeasuringUnitSuffix(GetUnit());

            if (showMessageBoxes)
            {
                // This value was calculated
                BackColor = Color.DeepSkyBlue;
            }
        }

        public void SetEnabledMode(bool value)
        {
            // User painting is switched on only while disabled, so the OnPaint override draws the
            // text in the gray or black chosen below instead of the system disabled color.
            SetStyle(ControlStyles.UserPaint, !value);
            Enabled = value;
            // The color should be: isDefaultValue? Gray : Black
            ForeColor = isDefaultValue ? Color.Gray : Color.Black;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            using (SolidBrush brush = new SolidBrush(ForeColor))
            {
                // The text is drawn at the top-left with no padding.
                e.Graphics.DrawString(Text, Font, brush, 0f, 0f);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
