/*
 * Turns user-entered text into numbers and checks whether text is a well-formed number,
 * measurement, percentage, verse reference or fraction. Parsing runs through a hand-written digit
 * loop (PrivateParseDouble), regex-based integer and verse extraction, or fraction regexes.
 * Validation goes through ValidateMeasurement: it strips a recognised unit suffix, handles a
 * pica-point form, and then applies regex checks for positive, non-negative or signed numbers. The
 * wrapper methods differ only in which unit array and sign rule they pass. No state is shared
 * beyond the read-only unit arrays.
 */
using InDesign;
using Newtonsoft.Json;
using NetLoc;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectFileAccess;
using PtxUtils;
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
namespace PublishingAssistant.Utilities
{
    public static class ParseUtilities
    {
        /// <summary>
        /// Length units that ValidateMeasurement and NonNegative overloads accept. The arrays below
        /// add em, percent, or em, percent and lines.
        /// </summary>
        public static readonly MeasuringUnits[] VALID_MEASUREMENTS = new[] {MeasuringUnits.MuPicas,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, MeasuringUnits.MuCentimeters,
                    MeasuringUnits.MuInches };
        static readonly MeasuringUnits[] VALID_MEASUREMENTS_W_EM = new[] { MeasuringUnits.MuPicas,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, MeasuringUnits.MuCentimeters,
                    MeasuringUnits.MuInches, MeasuringUnits.MuEm };
        static readonly MeasuringUnits[] VALID_MEASUREMENTS_W_PCT = new[] { MeasuringUnits.MuPicas,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, MeasuringUnits.MuCentimeters,
                    MeasuringUnits.MuInches, MeasuringUnits.MuPercent };
        static readonly MeasuringUnits[] VALID_MEASUREMENTS_ALL = new[] { MeasuringUnits.MuPicas,
                    MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, MeasuringUnits.MuCentimeters,
                    MeasuringUnits.MuInches, MeasuringUnits.MuPercent, MeasuringUnits.MuEm, MeasuringUnits.MuLines};

        /// <summary>
        /// Cuts the text at the first '%' and strictly parses the part before it. For example,
        /// "12.5%" gives 12.5 and "12%x" gives 12. Invalid characters before the '%' throw.
        /// </summary>
        public static double ParseDoublePercent(string s)
        {
            int idx = s.IndexOf("%", StringComparison.Ordinal);
            // When there is no '%', the whole string is parsed.
            return ParseDouble(s.Substring(0, idx >= 0 ? idx : s.Length));
        }

        public static double ParseDouble(string s)
        {
            return PrivateParseDouble(s, false);
        }

        /// <summary>
        /// Lenient variant: null gives 0 and non-digit characters are skipped, so "12px" gives 12.
        /// </summary>
        public static double SafeParseDouble(string s)
        {
            return PrivateParseDouble(s, true);
        }

        /// <summary>
        /// Converts a properly formatted string (eg "12.34") to a double
        /// </summary>
        /// <param name="s">String to convert</param>
        /// <returns>Corresponding double</returns>
        private static double PrivateParseDouble(string s, bool skipInvalid)
        {
            // In lenient mode null returns 0 before Trim is reached.
            if (s == null && skipInvalid)
                return 0;
            double value = 0.0;
            bool gotDecimal = false;
            double factor = 1.0;
            bool started = false;
            bool negative = false;
            // Only a leading '-' after trimming marks the value negative. A later '-' is treated
            // like any other non-digit character.
            s = s.Trim();
            if (s.StartsWith("-", StringComparison.Ordinal))
            {
                s = s.Substring(1);
                negative = true;
            }
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                // Both '.' and ',' switch to fractional digits, so "3,5" and "3.5" both give 3.5.
                if (c == '.' || c == ',')
                {
                    gotDecimal = true;
                    continue;
                }
                else if (c < '0' || c > '9')
                {
                    // Lenient mode skips the character without changing the value built so far.
                    // Strict mode throws on the first one.
                    if (skipInvalid)
                        continue;
                    throw new ArgumentException("Can't convert " + s);
                }
                if (gotDecimal)
                {
                    // Each fractional digit is weighted by a factor one tenth smaller. For "12.34"
                    // the integer part is 12, then 3 is added at 0.1 and 4 at 0.01, giving 12.34.
                    factor /= 10.0;
                    value += (Convert.ToInt32(c) - (int)('0')) * factor;
                }
                else
                {
                    // Integer digits shift the accumulated value one decimal place left. An empty
                    // or all-skipped string leaves the value at 0.
                    value = 10 * value + Convert.ToInt32(c) - (int)('0');
                }
            } // for
            if (negative)
                value = -value;
            return value;
        } // PrivateParseDouble

        public static int SafeParseInteger(string intString)
        {
            if (intString == null)
                return 0;

            // Every digit anywhere in the string is concatenated. If a '-' appears anywhere, the
            // result is prefixed with a single minus, so "a-1b2" gives -12.
            Regex reg = new Regex(@"[0-9]");
            string numberOnly = intString.Contains("-") ? "-" : "";
            //allow up to one minus
            foreach (Match match in reg.Matches(intString))
                numberOnly += match.Value;
            // A string with no digits gives 0 rather than reaching int.Parse.
            if (numberOnly == "" || numberOnly == "-")
                return 0;
            try
            {
                return ParseInteger(numberOnly);
            }
            catch (OverflowException)
            {
                return 0;
            }
        } // SafeParseInteger

        public static int ParseFirstVerse(string verseString)
        {
            try
            {
                // Keeps only the leading number of a "digits, non-digits, digits" pattern: "3-5"
                // gives 3 and "12a" gives 12. A plain "7" does not match and is left unchanged,
                // giving 7.
                return Convert.ToInt32(Regex.Replace(verseString, @"([0-9]+)([^0-9]+)([0-9]*)([^0-9]*)", "$1"));
            }
            catch (FormatException e)
            {
                // Non-numeric input makes Convert throw FormatException. It is logged and rethrown
                // with an English message and a localized one.
                ErrorUtils.LogException(e);
                throw new InvalidPADataException(string.Format("\"{0}\" is not a valid verse number.", verseString),
                    string.Format(Localizer.Str("\"{0}\" is not a valid verse number.", "", "", ""), verseString));
            }
        }

        public static int ParseLastVerse(string verseString)
        {
            // First keeps the number after the separator, so "3-5" becomes "5". Text without a
            // second number, such as "12a", is left as is.
            verseString = Regex.Replace(verseString, @"([0-9]+)([^0-9]+)([0-9]+)([^0-9]*)", "$3");
            // Then strips any trailing non-digits as in ParseFirstVerse. A FormatException here is
            // not caught.
            return Convert.ToInt32(Regex.Replace(verseString, @"([0-9]+)([^0-9]+)([0-9]*)([^0-9]*)", "$1"));
        }

        public static bool ValidateMeasurement(string value, MeasuringUnits[] validMeasurements, bool requirePositive, bool requireNonNegative, bool requireUnits)
        {
            var v = value.Trim();
            // The first suffix, in unit-array order, that the trimmed text ends with decides the
            // match. Only the number before it, trimmed, is validated. The comparison is
            // case-sensitive.
            foreach (MeasuringUnits measurement in validMeasurements)
                foreach (var suffix in UnitUtilities.GetMeasuringUnitSuffixes(measurement))
                    if (v.EndsWith(suffix, StringComparison.InvariantCulture))
                        return ValidateDouble(v.Substring(0, v.Length - suffix.Length).Trim(), requirePositive, requireNonNegative);
            // Special handling of picas and points.
            if (validMeasurements.Contains(MeasuringUnits.MuPicas) && v.Contains("p"))
            {
                // With no suffix matched, a "p" splits picas from points. For "1p6" the pica and
                // point digits are joined to "16" and checked as an integer.
                var n = v.IndexOf("p", StringComparison.InvariantCulture);
                var picaPart = v.Substring(0, n);
                var pointPart = v.Substring(n + 1);
                return ValidateInteger(picaPart + pointPart, requirePositive, requireNonNegative);
            }
            // A bare number passes only when units are optional.
            return ( ! requireUnits) && ValidateDouble(v, requirePositive, requireNonNegative);
        }

        public static bool ValidateMeasurement(string value)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS, false, false, false);
        }

        public static bool ValidatePositiveMeasurement(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS, true, false, requireUnits);
        }

        public static bool ValidateNonNegativeMeasurement(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS, false, true, requireUnits);
        }

        public static bool ValidatePositiveMeasurementOrEm(string value)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_W_EM, true, false, false);
        }

        public static bool ValidateNonNegativeMeasurementOrEm(string value)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_W_EM, false, true, false);
        }

        public static bool ValidatePositiveMeasurementOrEmOrPct(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_ALL, true, false, requireUnits);
        }

        public static bool ValidateNonNegativeMeasurementOrEmOrPct(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_ALL, false, true, requireUnits);
        }

        public static bool ValidatePositiveMeasurementOrPct(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_W_PCT, true, false, requireUnits);
        }

        public static bool ValidateNonNegativeMeasurementOrPct(string value, bool requireUnits = false)
        {
            return ValidateMeasurement(value, VALID_MEASUREMENTS_W_PCT, false, true, requireUnits);
        }

        /// <summary>
        /// Without a '.', the integer rule applies. Otherwise digits may appear on either side of
        /// the point, as in "5." or ".5". Only '.' counts as a decimal point here.
        /// </summary>
        public static bool ValidateNonNegativeDouble(string value)
        {
            if (!value.Contains("."))
                return ValidateNonNegativeInteger(value);

            return Regex.IsMatch(value.Trim(), @"^[0-9]*\.[0-9]*$");
        }

        public static bool ValidatePositiveDouble(string value)
        {
            if (!value.Contains("."))
                return ValidatePositiveInteger(value);
            // this also ensures that number is non-zero
            return (Regex.IsMatch(value.Trim(), @"^[0-9]+\.[0-9]*$")
                        || Regex.IsMatch(value.Trim(), @"^\.[0-9]+$"))
                    && Regex.IsMatch(value, @"[1-9]");
        }

        public static bool ValidateDouble(string value)
        {
            if (!value.Contains("."))
                return ValidateInteger(value);

            // Allows one leading minus, so "-2.5" and "-.5" pass.
            return Regex.IsMatch(value.Trim(), @"^-?[0-9]+\.[0-9]*$")
                        || Regex.IsMatch(value.Trim(), @"^-?\.[0-9]+$");
        }

        /// <summary>
        /// requirePositive is checked before requireNonNegative. ValidateInteger checks them in the
        /// opposite order, which only matters if both flags are true.
        /// </summary>
        private static bool ValidateDouble(string value, bool requirePositive, bool requireNonNegative)
        {
            if (requirePositive)
                return ValidatePositiveDouble(value);
            if (requireNonNegative)
                return ValidateNonNegativeDouble(value);
            return ValidateDouble(value);
        }

        public static bool ValidateDoublePercent(string value)
        {
            // Each percent validator accepts a number followed by a percent suffix, or a bare
            // number, since units are not required.
            return ValidateMeasurement(value, new[] { MeasuringUnits.MuPercent }, false, false, false);
        }

        public static bool ValidateNonNegativeDoublePercent(string value)
        {
            return ValidateMeasurement(value, new[] { MeasuringUnits.MuPercent }, false, true, false);
        }

        public static bool ValidatePositiveDoublePercent(string value)
        {
            return ValidateMeasurement(value, new[] { MeasuringUnits.MuPercent }, true, false, false);
        }

        public static bool ValidatePositiveInteger(string value)
        {
            // this also ensures that number is nonzero
            return Regex.IsMatch(value.Trim(), @"^[0-9]*$") && Regex.IsMatch(value, @"[1-9]");
        }

        public static bool ValidateNonNegativeInteger(string value)
        {
            // Also accepts the empty string.
            return Regex.IsMatch(value.Trim(), @"^[0-9]*$");
        }

        public static int ParseInteger(string value)
        {
            return int.Parse(value);
        }

        public static bool ValidateInteger(string value)
        {
            // Either a minus with at least one digit, or any run of digits including none. So ""
            // passes and "-" fails.
            return Regex.IsMatch(value.Trim(), @"^(-[0-9]+|[0-9]*)$");
        }

        private static bool ValidateInteger(string value, bool requirePositive, bool requireNonNegative)
        {
            if (requireNonNegative)
                return ValidateNonNegativeInteger(value);
            if (requirePositive)
                return ValidatePositiveInteger(value);
            return ValidateInteger(value);
        }

        public static string AddDefaultUnitIfNecessary(string value, MeasuringUnits defaultUnit)
        {
            // Empty text and fractions (containing '/') are returned untouched.
            if (value == "")
                return value;
            if (value.Contains("/"))
                return value;
            // Any letter, '%', '°' or '‰' is taken to mean a unit is already present, and the text
            // is returned untrimmed. Otherwise "12" becomes "12 " plus the default unit's suffix.
            return Regex.IsMatch(value, "[a-zA-Z%°‰]") ? value : value.Trim() + " " + UnitUtilities.GetMeasuringUnitSuffix(defaultUnit);
        }

        public static bool ValidateFraction(string fraction)
        {
            if (fraction == null)
                return false;
            // Accepts an optional minus, an optional whole part, a numerator, '/' and a
            // denominator that cannot start with 0, so a zero denominator is rejected. Spaces may
            // appear between the parts.
            return Regex.IsMatch(fraction.Trim(), @"^ *-? *[0-9]* *[0-9]+ *\/ *[1-9]+[0-9]* *$");
        }

        public static double ParseFraction(string fraction)
        {
            if (fraction == null)
                return 0;

            // Group 1 is the sign, group 2 is an optional whole part followed by spaces, group 3
            // is the numerator and group 4 is the denominator. The whole part needs a space before
            // the numerator, so "13/4" is read as 13 over 4.
            var matches = Regex.Match(fraction.Trim(), @"^ *(-?) *(?:([0-9]+) +)?([0-9]+) *\/ *([1-9]+[0-9]*) *$");

            // Text that does not match gives 0, the same as null.
            if (!matches.Success)
                return 0;

            var wholeNumber = matches.Groups[2].Value;
            double number = 0;

            if (wholeNumber.Length > 0)
                number += ParseInteger(wholeNumber);

            // Multiplying by 1.0 forces floating division. For "-1 3/4" this adds 3/4 = 0.75 to 1,
            // giving 1.75, and the sign step then makes it -1.75.
            number += 1.0 * ParseInteger(matches.Groups[3].Value) / ParseInteger(matches.Groups[4].Value);

            number *= (matches.Groups[1].Value == "-") ? -1 : 1;
            return number;
        }

        public static int PageValue(InDesign.Page page)
        {
            // Uses the page's DocumentOffset property as its value.
            return page.DocumentOffset;
        }
    }
}
