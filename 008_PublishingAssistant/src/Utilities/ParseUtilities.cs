/*
 * Turns loosely formatted text into numbers and checks whether measurement text is acceptable. The
 * public Validate* wrappers each choose a list of unit suffixes and a sign rule, then pass them to
 * the private ValidateMeasurement. That method strips a matching suffix or handles pica notation,
 * then hands the bare number to the ValidateDouble or ValidateInteger overloads, which pick a
 * regex check by sign rule. The parsing side uses a hand-rolled digit accumulator shared by the
 * strict and lenient double parsers, plus regex-based integer, verse and page-name readers.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Text.RegularExpressions;
using InDesign;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Parsing utilities
	/// </summary>
	public static class ParseUtilities
	{
		public static double ParseDoublePercent(string s)
		{
			// Only the text before the first '%' is parsed, so "12.5 %" becomes "12.5 " and then
			// 12.5. Text with no '%' is parsed whole.
			int pctLoc = s.IndexOf("%", StringComparison.Ordinal);
			return ParseDouble(s.Substring(0, pctLoc >= 0 ? pctLoc : s.Length));
		}

		#region Parsing functions
		public static double ParseDouble(string s)
		{
			return PrivateParseDouble(s, false);
		}

		/// <summary>
		/// Like <see cref="ParseDouble"/>, but skips invalid characters instead of throwing,
		/// and interprets null as zero.
		/// Won't handle number/number, eg 1/2.
		/// </summary>
		public static double SafeParseDouble(string s)
		{
			return PrivateParseDouble(s, true);
		}

		private static double PrivateParseDouble(string s, bool skipInvalid)
		{
			// A null string returns 0 only in lenient mode; in strict mode null reaches Trim
			// below.
			if (s == null & skipInvalid)
				return 0;

			double curr = 0;
			bool found_dot = false;
			// Each fractional digit divides this by ten before it is scaled. For "-3.25" the sign
			// is stripped, '3' gives 3, '2' adds 0.2 and '5' adds 0.05, giving -3.25.
			double decimal_divisor = 1; // 1, 0.1, 0.01, ...

			// handle negative sign
			bool neg = false;
			s = s.Trim();
			if (s.StartsWith("-", StringComparison.Ordinal))
			{
				s = s.Substring(1);
				// handle sign later - allows f= -374 to work.
				neg = true;
			}

			for (int i = 0; i <= s.Length - 1; i++)
			{
				// Both '.' and ',' mark the decimal point, so "1,5" parses as 1.5 and "1,000" as
				// 1.0.
				if ((s[i] == '.' || s[i] == ','))
				{
					found_dot = true;
				}
				else if ((s[i] >= '0') && (s[i] <= '9'))
				{
					if (found_dot)
					{
						decimal_divisor = decimal_divisor / 10;
						curr += ((int) Convert.ToInt32(s[i]) - (int) '0') * decimal_divisor;
					}
					else
					{
						curr = 10 * curr + ((int) Convert.ToInt32(s[i]) - (int) '0');
					}
				}
				else if (!skipInvalid)
				{
					// In strict mode any other character throws, including inner spaces, '+' and
					// exponent letters.
					throw new ArgumentException("Can't convert " + s);
				}
			}

			if (neg)
				curr = -curr;

			return curr;
		}

		public static int SafeParseInteger(string intString)
		{
			if (intString == null)
				return 0;
			var rx = new Regex("[0-9]");
			// A '-' anywhere makes the result negative, and all digits are joined regardless of
			// position: "a-1b2" becomes "-12" and then -12.
			string integral = intString.Contains("-") ? "-" : "";
			foreach (Match m in rx.Matches(intString))
			{
				integral += m.Value;
			}

			// Input with no digits, such as "" or "--", yields 0 instead of reaching int.Parse.
			if (integral == "" || integral == "-")
				return 0;
			try
			{
				return ParseInteger(integral);
			}
			catch (OverflowException)
			{
				// A digit run too large for an int yields 0 rather than throwing.
				return 0;
			}
		}

		public static int ParseFirstVerse(string verseString)
		{
			// Keeps the leading digit run of a range, so "3-5" gives 3. A bare "7" does not match
			// and converts as is. Singleline lets the trailing .* span line breaks.
			return Convert.ToInt32(Regex.Replace(verseString, @"(\d+)(\D+).*$", "$1", RegexOptions.Singleline));
		}

		public static int ParseLastVerse(string verseString)
		{
			// The first replace reduces "3-5" to "5". The second replace only changes text such as
			// "3a", which becomes "3". A bare "7" passes both replaces unchanged.
			verseString = Regex.Replace(verseString, @"(\d+)(\D+)(\d+)(\D*)", "$3");
			return Convert.ToInt32(Regex.Replace(verseString, @"(\d+)(\D+)(\d*)(\D*)", "$1"));
		}


		/// <summary>
		/// ValidateMeasurement returns on the first suffix that matches. None of these suffixes is
		/// a tail of a later one, so the order does not change results.
		/// </summary>
		private static readonly string[] VALID_MEASUREMENTS = new[] { "p", "pt", "mm", "cm", "in" };
		private static readonly string[] VALID_MEASUREMENTS_W_EM = new[] { "p", "pt", "mm", "cm", "in", "em" };
		private static readonly string[] VALID_MEASUREMENTS_W_PCT = new[] { "p", "pt", "mm", "cm", "in", "%" };
		private static readonly string[] VALID_MEASUREMENTS_W_EM_PCT = new[] { "p", "pt", "mm", "cm", "in", "%", "em" };

		private static bool ValidateMeasurement(string value, string[] validMeasurements, bool requirePositive, bool requireNonNegative, bool requireUnits)
		{
			string trimmedValue = value.Trim();
			foreach (string s in validMeasurements)
			{
				// A unit in another case, such as "12PT", matches no suffix and then fails as a
				// plain number.
				if (trimmedValue.EndsWith(s, StringComparison.InvariantCulture)) // Case-sensitive compare!
					return ValidateDouble(trimmedValue.Substring(0, trimmedValue.Length - s.Length).Trim(), requirePositive, requireNonNegative);
			}

			// Special case for the so-called "pica notation".
			if (validMeasurements.Contains("p") && trimmedValue.Contains("p"))
			{
				// Pica notation such as "3p6" ends in a digit, so no suffix matched. The parts
				// either side of the 'p' are joined and checked as one integer ("36"), so a
				// fractional part like "3p6.5" fails.
				int i = trimmedValue.IndexOf("p", StringComparison.InvariantCulture);
				string p1 = trimmedValue.Substring(0, i);
				string p2 = trimmedValue.Substring(i + 1);
				return ValidateInteger(p1 + p2, requirePositive, requireNonNegative);
			}

			// A bare number passes only when units are not required.
			return !requireUnits && ValidateDouble(trimmedValue, requirePositive, requireNonNegative);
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
			return ValidateMeasurement(value, VALID_MEASUREMENTS_W_EM_PCT, true, false, requireUnits);
		}

		public static bool ValidateNonNegativeMeasurementOrEmOrPct(string value, bool requireUnits = false)
		{
			return ValidateMeasurement(value, VALID_MEASUREMENTS_W_EM_PCT, false, true, requireUnits);
		}

		public static bool ValidatePositiveMeasurementOrPct(string value, bool requireUnits = false)
		{
			return ValidateMeasurement(value, VALID_MEASUREMENTS_W_PCT, true, false, requireUnits);
		}

		public static bool ValidateNonNegativeMeasurementOrPct(string value, bool requireUnits = false)
		{
			return ValidateMeasurement(value, VALID_MEASUREMENTS_W_PCT, false, true, requireUnits);
		}


		public static bool ValidateNonNegativeDouble(string value)
		{
			// Text without a dot goes to the integer rule. Otherwise digits are optional on both
			// sides, so "5." and ".5" pass.
			return !value.Contains(".") ? ValidateNonNegativeInteger(value) : Regex.IsMatch(value.Trim(), @"^[0-9]*\.[0-9]*$");
		}

		public static bool ValidatePositiveDouble(string value)
		{
			// At least one nonzero digit is required: "0.0" fails while ".5" and "0.01" pass.
			return !value.Contains(".") ? ValidatePositiveInteger(value) : (Regex.IsMatch(value.Trim(), @"^[0-9]+\.[0-9]*$") || Regex.IsMatch(value.Trim(), @"^\.[0-9]+$")) && Regex.IsMatch(value, @"[1-9]");
		}

		public static bool ValidateDouble(string value)
		{
			// Allows one leading '-'. An empty string passes through ValidateInteger, because
			// [0-9]* matches nothing.
			return !value.Contains(".") ? ValidateInteger(value) : Regex.IsMatch(value.Trim(), @"^-?[0-9]+\.[0-9]*$") || Regex.IsMatch(value.Trim(), @"^-?\.[0-9]+$");
		}

		/// <summary>
		/// Every caller sets at most one of the two flags, so the check order here and in the
		/// integer overload does not matter.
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
			// A value without '%' still passes as a bare number, because units are not required.
			return ValidateMeasurement(value, new[] { "%" }, false, false, false);
			
		}

		public static bool ValidateNonNegativeDoublePercent(string value)
		{
			return ValidateMeasurement(value, new[] { "%" }, false, true, false);
		}

		public static bool ValidatePositiveDoublePercent(string value)
		{
			return ValidateMeasurement(value, new[] { "%" }, true, false, false);
		}


		public static bool ValidatePositiveInteger(string value)
		{
			// Leading zeros are fine ("007"), but "0" and "" fail for lack of a nonzero digit.
			return Regex.IsMatch(value.Trim(), @"^[0-9]*$") && Regex.IsMatch(value, @"[1-9]");
		}

		public static bool ValidateNonNegativeInteger(string value)
		{
			return Regex.IsMatch(value.Trim(), @"^[0-9]*$");
		}

		public static int ParseInteger(string value)
		{
			// Uses the current culture and throws on malformed or out-of-range text.
			return int.Parse(value);
		}

		public static bool ValidateInteger(string value)
		{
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
			if (value == "")
				return value;
			foreach (string s in VALID_MEASUREMENTS_W_EM_PCT) // including pica shortcut here
			{
				if (s == "p")
				{ 
					// Any value containing 'p' counts as already having a unit, so pica notation
					// like "3p6" and "pt" values are left alone.
					if (value.Contains(s))
						return value;
				}
				else if (value.Trim().EndsWith(s, false, System.Globalization.CultureInfo.InvariantCulture))
					return value; // Case-sensitive check!
			}
			// A bare value gets a space and the suffix for the default unit appended, so "12"
			// becomes "12 " plus that suffix.
			return value.Trim() + " " + UnitUtilities.GetMeasuringUnitSuffix(defaultUnit);
		}

		#endregion

		#region Convert pagenames into integers for comparison

		/// <summary>
		/// Convert an InDesign page object into an integer for sorting/comparison
		/// </summary>
		public static int PageValue(Page page)
		{
			// Orders pages by their offset within the document, not by their printed names.
			return page.DocumentOffset;
		}

		/// <summary>
		/// Convert a human readable pagename into an integer for sorting/comparison
		/// </summary>
		public static int PageValue(string pageName)
		{

			// get the numbers from the page name
			string PN = Regex.Replace(pageName, @"^([0-9]*).*", "$1");

			// if we have a numeric page name, return it
			if (PN.Length > 0)
				return Convert.ToInt32(PN);

			// convert Roman Numerals to numbers 

			switch (pageName.ToLowerInvariant())
			{
				// Leading digits win first, so "12a" gives 12. Roman numerals i to xix map to -19
				// through -1, so front-matter pages sort before arabic page 1: "iv" gives -16.
				case "i":
					return -19;
				case "ii":
					return -18;
				case "iii":
					return -17;
				case "iv":
					return -16;
				case "v":
					return -15;
				case "vi":
					return -14;
				case "vii":
					return -13;
				case "viii":
					return -12;
				case "ix":
					return -11;
				case "x":
					return -10;
				case "xi":
					return -9;
				case "xii":
					return -8;
				case "xiii":
					return -7;
				case "xiv":
					return -6;
				case "xv":
					return -5;
				case "xvi":
					return -4;
				case "xvii":
					return -3;
				case "xviii":
					return -2;
				case "xix":
					return -1;
				// Other names, such as "xx" or "A1", give 0, the same value as page "0".
				default: return 0;
			}
		}


		#endregion
	}
}
