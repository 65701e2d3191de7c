using System.Globalization;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    /// <summary>
    /// Resolved settings for one section heading, held as point strings with six decimals, or
    /// DEFAULT_STRING when a value comes out at DEFAULT_DOUBLE.
    /// </summary>
    internal class SectionHeadingSpecs
    {
        /// <summary>
        /// Sentinel value; a result equal to it is stored as DEFAULT_STRING.
        /// </summary>
        public const double DEFAULT_DOUBLE = -4.311873E+06;
        public const string DEFAULT_STRING = "***default***";

        // The size of the paragraph
        public string Size;

        // Size of the paragraph leading.
        public string Leading;

        // Space Before includes Diglot Metadata if it is meant to be used,
        // because the way Diglot Metadata is forced to the top of a column
        // is to give all headings a ginormous SpaceBefore value.
        public string SpaceBefore;
        public string SpaceAfter;
        public string BaselineShift;

        // The font in which the heading will be rendered
        public string Font;

        // The style of the heading to use based on available alternatives
        public string Style;
        public string Alignment;

        // Reference specs
        // The size of the reference
        public string ReferenceSize;

        // The font in which the refernece will be rendered
        public string ReferenceFont;

        // The style of the reference to use based on available alternatives
        public string ReferenceStyle; // Regular, Bold etc.

        private static string SetStringVariable(string val, string defaultValue)
        {
            // Null and empty both fall back to the default.
            return string.IsNullOrEmpty(val) ? defaultValue : val;
        }

        private static string SetStyleVariable(string val, string defaultValue)
        {
            var result = SetStringVariable(val, defaultValue);
            // "Normal" is stored as "Regular", so either spelling in the input ends up as the same
            // style.
            return (result == "Normal" ? "Regular" : result);
        }

        private static string SetPointVariable(string val, double defaultValue)
        {
            var result = val.ConvertStringValueToUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuPoints, defaultValue);
            // Passing DEFAULT_DOUBLE as the default lets an unset value come back as
            // DEFAULT_STRING.
            return result == DEFAULT_DOUBLE ? DEFAULT_STRING : result.ToString("F6", CultureInfo.InvariantCulture);
        }

        // Overload to allows additive values due to multiple overrides of SpaceBefore
        private static string SetPointVariable(string val1, string val2, double defaultValue)
        {
            var baseValue = val1.ConvertStringValueToUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuPoints, defaultValue);
            var addValue = val2.ConvertStringValueToUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuPoints, defaultValue);
            // Each part falls back to the default on its own; a part that comes back as
            // DEFAULT_DOUBLE is left out of the sum, so two such parts still map to DEFAULT_STRING.
            var result = baseValue == DEFAULT_DOUBLE ? addValue
                : addValue == DEFAULT_DOUBLE ? baseValue : baseValue + addValue;
            return result == DEFAULT_DOUBLE ? DEFAULT_STRING : result.ToString("F6", CultureInfo.InvariantCulture);
        }

        public void SetFont(string val, string defaultValue)
        {
            Font = SetStringVariable(val, defaultValue);
        }

        public void SetSize(string val, double defaultValue)
        {
            Size = SetPointVariable(val, defaultValue);
        }

        public void SetLeading(string val, double defaultValue)
        {
            Leading = SetPointVariable(val, defaultValue);
        }

        public void SetSpaceBefore(string val, double defaultValue)
        {
            SpaceBefore = SetPointVariable(val, defaultValue);
        }

        // For a missing value in the PA doc that we want to inherit from two diglot settings
        public void SetSpaceBefore(string val1, string val2, double defaultValue)
        {
            SpaceBefore = SetPointVariable(val1, val2, defaultValue);
        }

        public void SetSpaceAfter(string val, double defaultValue)
        {
            SpaceAfter = SetPointVariable(val, defaultValue);
        }

        public void SetBaselineShift(string val, double defaultvalue)
        {
            BaselineShift = SetPointVariable(val, defaultvalue);
        }

        public void SetStyle(string val, string defaultValue)
        {
            Style = SetStyleVariable(val, defaultValue);
            PALog.Progress("SetStyle", "Style", Style);
        }

        public void SetAlignment(string val, string defaultValue)
        {
            Alignment = SetStringVariable(val, defaultValue);
        }

        public void SetReferenceSize(string val, double defaultValue)
        {
            ReferenceSize = SetPointVariable(val, defaultValue);
        }

        public void SetReferenceFont(string val, string defaultValue)
        {
            ReferenceFont = SetStringVariable(val, defaultValue);
        }

        public void SetReferenceStyle(string val, string defaultValue)
        {
            ReferenceStyle = SetStyleVariable(val, defaultValue);
            PALog.Progress("SetReferenceStyle", "ReferenceStyle", ReferenceStyle);
        }
    }
}
