using System;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
	public static class UnitUtilities
	{
		/// <summary>
		/// Ciceros per pica. Ciceros are reached through picas, not directly from mm.
		/// </summary>
		private const double PICAS_TO_CICEROS = 0.93830809;
		private const double INCHES_TO_MM = 25.4;
		/// <summary>
		/// Equals MM_TO_POINTS / 12, that is 72 / 25.4 / 12, because one pica is 12 points.
		/// </summary>
		private const double MM_TO_PICAS = 0.23622047244094488;
		/// <summary>
		/// 72 points per inch divided by 25.4 mm per inch.
		/// </summary>
		public const double MM_TO_POINTS = 2.8346456692913384; // 2.834645669291338582677165354331 == 12/4.23333333; // Precise value chosen from wikipedia, which lists the source.  The usual value is 2.8346456692913385826771653543307;

		/// <summary>
		/// Orientation codes for the rulerOrientation parameters. Any value other than RULER_VERT
		/// reads the horizontal ruler.
		/// </summary>
		public const int RULER_HORZ = 1;
		public const int RULER_VERT = 2;

		// Units that must be handled as text strings instead
		private static readonly MeasuringUnits[] RELATIVE_UNITS =
		{
			MeasuringUnits.MuPercent,
			MeasuringUnits.MuLines,
			MeasuringUnits.MuEm,
			MeasuringUnits.MuPerMille
		};


		private static readonly MeasuringUnits[] UNSUPPORTED_MEASURING_UNITS =
		{
			MeasuringUnits.MuBai,
			MeasuringUnits.MuHa,
			MeasuringUnits.MuAmericanPoints,
			MeasuringUnits.MuAgates,
			MeasuringUnits.MuMils,
		};
		// These mappings are symmetric and transitive, and NOT mutually exclusive.
		private static readonly Tuple<MeasuringUnits, MeasuringUnits>[] EQUIVALENT_UNITS =
		{
			Tuple.Create(MeasuringUnits.MuCustom, MeasuringUnits.MuPoints),
			Tuple.Create(MeasuringUnits.MuInches, MeasuringUnits.MuInchesDecimal)
		};

		public static MeasuringUnits IDUnitsToMeasuringUnits(InDesign.idMeasurementUnits idMu)
		{
			// A direct cast. This works only while the MeasuringUnits values match the InDesign
			// idMeasurementUnits values numerically.
			return (MeasuringUnits)idMu;
		}

		public static MeasuringUnits GetMeasurementUnitOfString(string value, MeasuringUnits defaultMeasuringUnits)
		{
			// The pattern can also match empty text, and empty matches map to MuNone, so they are
			// skipped. The first non-empty run of letters or % that names a known unit decides the
			// result, and unknown words fall through to the default.
			var secondFoundSuffix = Regex.Matches(value, @"([A-Za-z%]*)");
			if (secondFoundSuffix.Count == 0)
				return defaultMeasuringUnits;
			foreach (Match sufMatch in secondFoundSuffix)
			{
				var units = ConvertSuffixToMeasuringUnit(sufMatch.Groups[1].Value);
				if (units != MeasuringUnits.MuNone)
					return units;
			}
			return defaultMeasuringUnits;
		}

		/// <summary>
		/// Takes a string like "1.253 in" or "10.1cm" or "95pt" or "72 points" and returns the equivalent value in MM.
		///  For no units, assume defaultMeasuringUnit
		/// </summary>
		/// <param name="value"></param>
		/// <param name="defaultMeasuringSystem"></param>
		/// <returns></returns>
		private static double ConvertStringValueToMmUnits(string value, MeasuringUnits defaultMeasuringSystem)
		{
			try
			{
				// An empty string or a bare "0" is zero in every unit, so no suffix lookup is
				// needed.
				if (value == "" || value == "0")
					return 0;
				// Lower-casing first lets the [a-z] tests and the suffix checks below accept "MM",
				// "Pt" and so on.
				value = value.ToLowerInvariant();
				// if no measuring units, assume the default ones
				if (Regex.Matches(value, @"[a-z]").Count == 0)
					value += GetMeasuringUnitSuffix(defaultMeasuringSystem);
				// Only the leading digits, signs, separators and spaces count as the number.
				// Spaces are removed so "1 0 mm" reads as 10.
				var convertedValue = ParseUtilities.ParseDouble(Regex.Match(value, @"^([-,\.0-9 ]*)[a-z]").
					Groups[1].Value.Replace(" ", ""));
				// The order of these checks matters because they are substring tests. "pt" and
				// "po" must be tested before "in", since "points" contains "in". "picas" and
				// "pica" must be tested before the bare "p", which also matches "pt".
				if (value.Contains("mm") || value.Contains("mi"))
					return convertedValue;
				if (value.Contains("pt") || value.Contains("po"))
					return ConvertUnits(convertedValue, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
				if (value.Contains("picas"))
					return ((convertedValue * 12) + ParseUtilities.SafeParseDouble(value.Substring(value.IndexOf("picas", StringComparison.Ordinal) + 5))) /
						   MM_TO_POINTS;
				if (value.Contains("pica"))
					return ((convertedValue * 12) + ParseUtilities.SafeParseDouble(value.Substring(value.IndexOf("pica", StringComparison.Ordinal) + 4))) /
						   MM_TO_POINTS;
				// Handles pica-point notation. For "3p6": 3 × 12 + 6 = 42 points, and 42 / 2.83465
				// ≈ 14.817 mm. The text after "p" is read as extra points.
				if (value.Contains("p"))
					return ((convertedValue * 12) + ParseUtilities.ParseDouble(value.Substring(value.IndexOf("p", StringComparison.Ordinal) + 1))) /
						   MM_TO_POINTS;
				if (value.Contains("in"))
					return ConvertUnits(convertedValue, MeasuringUnits.MuInches, MeasuringUnits.MuMillimeters);
				if (value.Contains("cicero"))
					return ConvertUnits(convertedValue, MeasuringUnits.MuCiceros, MeasuringUnits.MuMillimeters);
				if (value.Contains("cm") || value.Contains("ce"))
					return ConvertUnits(convertedValue, MeasuringUnits.MuCentimeters, MeasuringUnits.MuMillimeters);
			}
			catch
			{
				ErrorUtils.LogParameters("value", value);
				throw;
			}
			// Reached when no recognised suffix was found in the text. Both the text and the
			// default unit are logged before throwing.
			ErrorUtils.LogParameters(value, defaultMeasuringSystem);
			throw new ArgumentException("value");
		}


		/// <summary>
		/// Return the MeasuringUnits value that is associated with a given suffix.
		/// </summary>
		public static MeasuringUnits ConvertSuffixToMeasuringUnit(string suffix)
		{
			if (string.IsNullOrEmpty(suffix))
				return MeasuringUnits.MuNone;
			// Units are tried in enum order, so if two units share a suffix, the one declared
			// first in MeasuringUnits wins.
			foreach (MeasuringUnits mu in Enum.GetValues(typeof(MeasuringUnits)))
			{
				// Units on the left side of EQUIVALENT_UNITS are skipped here. As a result "pt"
				// always resolves to MuPoints, never MuCustom, and "in" resolves to
				// MuInchesDecimal, never MuInches. Ruler units and the unsupported units never
				// come from a suffix.
				if (mu != MeasuringUnits.MuRulerUnits && mu != MeasuringUnits.MuNone &&
					!UNSUPPORTED_MEASURING_UNITS.Contains(mu) &&
					EQUIVALENT_UNITS.All(unit => unit.Item1 != mu))
				{
					foreach (var muSuffix in GetMeasuringUnitSuffixes(mu))
					{
						if (suffix == muSuffix)
							return mu;
					}
				}
			}
			ErrorUtils.LogStackTrace("suffix = " + suffix);
			return MeasuringUnits.MuNone;
		}

		/// <summary>
		/// Get suffix to display which corresponds to the measuring unit
		/// </summary>
		public static string GetMeasuringUnitSuffix(MeasuringUnits mu)
		{
			// The first entry of each suffix list is the short display form, for example "mm" or
			// "pt".
			return GetMeasuringUnitSuffixes(mu)[0];
		}

		/// <summary>
		/// Relative units have no fixed size in mm. They need a baseline before they can be
		/// converted.
		/// </summary>
		public static bool IsRelativeUnit(MeasuringUnits mu)
		{
			return RELATIVE_UNITS.Contains(mu);
		}

		public static string[] GetMeasuringUnitSuffixes(MeasuringUnits mu)
		{
			switch (mu)
			{
				case MeasuringUnits.MuInches:
				case MeasuringUnits.MuInchesDecimal:
					return new[] { "in", "inch", "inches" };
				case MeasuringUnits.MuCentimeters:
					return new[] { "cm", "centimeter", "centimeters" };
				case MeasuringUnits.MuEm:
					return new[] { "em" };
				case MeasuringUnits.MuMillimeters:
					return new[] { "mm", "millimeter", "millimeters" };
				case MeasuringUnits.MuPercent:
					return new[] { "%", "percent", "pct" };
				case MeasuringUnits.MuPicas:
					return new[] { "p", "pica", "picas" };
				case MeasuringUnits.MuCustom:
				case MeasuringUnits.MuPoints:
					return new[] { "pt", "point", "points" };
				case MeasuringUnits.MuLines:
					return new[] { "lines", "li", "line" };
				case MeasuringUnits.MuCiceros:
					return new[] { "cicero", "ciceroes" };
				case MeasuringUnits.MuNone:
					return new[] { "" };
				case MeasuringUnits.MuDegrees:
					return new[] { "°" };
				case MeasuringUnits.MuPerMille:
					return new[] { "‰" };
			}
			ErrorUtils.LogParameters(mu);
			throw new ArgumentException("Invalid measuring unit: ");
		}

		/// <summary>
		/// This function returns a number converted to a string, rounded at 3 decimal places
		/// and with the corresponding suffix. eg. ("0.001", MuInches) => "0.001 in"
		/// </summary>
		private static string FormatNumberWithUnits(double value, MeasuringUnits mu)
		{
			// Pica values are written as "XpY", so the value in picas is first converted to points.
			if (mu == MeasuringUnits.MuPicas)
				return FormatPointsToPicas(value * 12);
			// Rounded to at most three decimals with an invariant decimal point. For example,
			// 0.0014 in is formatted as "0.001 in".
			return value.ToString("0.###", CultureInfo.InvariantCulture) + " " +
				GetMeasuringUnitSuffix(mu);
		}

		#region Conversion functions

		/// <summary>
		/// Convert a string to the corresponding value expressed in the desired measurement units.
		/// The input string can have any input measurement units, regardless of what the document system is.
		/// </summary>
		/// 
		/// param defaultUnits is the units to use if none specified.
		/// param targetUnits are units the return value should be in.
		/// Use defaultUnits if there are no units specified in the string.
		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits,	int rulerOrientation, InDesign.Document idDoc)
		{
			// handle the % case before stripping out the % sign
			if ((defaultUnits == MeasuringUnits.MuPercent && targetUnits == MeasuringUnits.MuPercent) ||
				(defaultUnits == MeasuringUnits.MuNone && targetUnits == MeasuringUnits.MuNone) ||
				(defaultUnits == MeasuringUnits.MuPerMille && targetUnits == MeasuringUnits.MuPerMille) ||
				(defaultUnits == MeasuringUnits.MuDegrees && targetUnits == MeasuringUnits.MuDegrees))
			{
				// When the source and target are the same unitless or relative unit, the number is
				// only parsed, with no conversion through mm.
				return ParseUtilities.ParseDoublePercent(input);
			}

			if ((defaultUnits == MeasuringUnits.MuEm && targetUnits == MeasuringUnits.MuEm))
			{
				// SafeParseDouble to allow decimal points
				return ParseUtilities.SafeParseDouble(input);
			}

			// Every absolute conversion passes through millimetres as the common intermediate
			// unit.
			return ConvertUnits(ConvertStringValueToMmUnits(input, defaultUnits), MeasuringUnits.MuMillimeters,
				targetUnits, rulerOrientation, idDoc);
		}

		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits,
			MeasuringUnits targetUnits, double defaultValue)
		{
			if (string.IsNullOrEmpty(input))
				return defaultValue;
			// Orientation 1 is the horizontal ruler. A null document means MuRulerUnits resolves
			// against the active document.
			return ConvertStringValueToUnits(input, defaultUnits, targetUnits, 1, null);
		}

		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits,
			MeasuringUnits targetUnits)
		{
			return ConvertStringValueToUnits(input, defaultUnits, targetUnits, 1, null);
		}

		/// <summary>The measurement in millimetres (a number without a unit is taken as millimetres).</summary>
		public static double ConvertStringValueToUnits(string input) =>
			ConvertStringValueToUnits(input, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);

		public static string ConvertPercentValueToString(double value, MeasuringUnits inputMeasurementUnits,
			double oneHundredPercentValueInMms)
		{
			switch (inputMeasurementUnits)
			{
				case MeasuringUnits.MuPercent:
					// The value is a fraction of one, so 0.5 gives "50 %". The other cases scale
					// oneHundredPercentValueInMms by the same fraction.
					return (value * 100).ToString("##0.##", CultureInfo.InvariantCulture) + " %";
				case MeasuringUnits.MuMillimeters:
					return (oneHundredPercentValueInMms * value).ToString("###0.##", CultureInfo.InvariantCulture) + " mm";
				case MeasuringUnits.MuCentimeters:
					return (oneHundredPercentValueInMms * value / 10).ToString("###0.##", CultureInfo.InvariantCulture) + " cm";
				case MeasuringUnits.MuInches:
					return (oneHundredPercentValueInMms * value / INCHES_TO_MM).ToString("##0.##", CultureInfo.InvariantCulture) + " in";
				case MeasuringUnits.MuPoints:
					return (oneHundredPercentValueInMms * value * MM_TO_POINTS).ToString("###0.##", CultureInfo.InvariantCulture) + " pt";
				case MeasuringUnits.MuPicas:
					return FormatPointsToPicas(oneHundredPercentValueInMms * value * MM_TO_POINTS);
			}
			ErrorUtils.LogParameters("value", value, "inputMeasurementUnits", inputMeasurementUnits, "oneHundredPercentValueInMms", oneHundredPercentValueInMms);
			throw new NotSupportedException("Unknown measurement unit: " + inputMeasurementUnits);
		}

		private static string FormatPointsToPicas(double points)
		{
			double remainder = 0;
			// Despite its name, this variable holds the leftover points. For 42 points: 42 % 12 =
			// 6 and 42 − 6 = 36, giving 36 / 12 = 3, so the result is "3p6".
			double picas = points % 12;
			remainder = points - picas;

			return ((int)remainder / 12) + "p" + picas.ToString("0.##", CultureInfo.InvariantCulture);
		}


		/// <summary>
		/// Convert a string to the corresponding value expressed in the desired measurement units. Return value
		/// is the number and the unit concatenated together
		/// The input string can have any input measurement units, regardless of what the unit system is.
		/// </summary>
		/// 
		/// param defaultUnits is the units to use if none specified. targetUnits units the return value should be in
		/// use defaultUnits if there are no units specified in the string
		public static string ConvertStringValueToMeasurementSystemAsFormattedString(string input,
			MeasuringUnits defaultUnits, MeasuringUnits targetUnits)
		{
			return FormatNumberWithUnits(ConvertStringValueToUnits(input, defaultUnits, targetUnits), targetUnits);
		}
		#endregion

		/// <summary>
		/// Make sure the value passed in has a unit string on the end. If it doesn't
		/// (it contains only a a number) add a suffix corresponding to the specified units
		/// </summary>
		public static string EnsureMuSuffix(string input, MeasuringUnits units)
		{
			//if there are no measuring units in the string, add some
			if (GetMeasurementUnitOfString(input, MeasuringUnits.MuNone)
				== MeasuringUnits.MuNone)
			{
				// The suffix is appended with no space, for example "10" becomes "10mm".
				return input + UnitUtilities.GetMeasuringUnitSuffix(units);
			}

			return input;
		}

		/// <summary>
		/// Check that the passed in measurement unit is valid.
		/// </summary>
		public static bool ValidMeasurementUnits(InDesign.idMeasurementUnits measurementUnits)
		{
			switch (measurementUnits)
			{
				case InDesign.idMeasurementUnits.idCiceros:
				case InDesign.idMeasurementUnits.idCentimeters:
				case InDesign.idMeasurementUnits.idInches:
				case InDesign.idMeasurementUnits.idInchesDecimal:
				case InDesign.idMeasurementUnits.idCustom:
				case InDesign.idMeasurementUnits.idMillimeters:
				case InDesign.idMeasurementUnits.idPicas:
				case InDesign.idMeasurementUnits.idPoints:
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// Function to convert measurements from mm to given measurement units ( inches, centimeters, points etc.).
		/// Return value is in the corresponding measurement units.
		/// </summary>
		private static double ConvertMmsToUnits(double mms, MeasuringUnits measurementUnits, int rulerOrientation = 1, InDesign.Document idDoc = null)
		{
			// Ruler units are resolved to the document's actual horizontal or vertical unit before
			// the switch. Without a document, the active InDesign document is used.
			if (measurementUnits == MeasuringUnits.MuRulerUnits)
			{
				if (idDoc == null)
					idDoc = PAGlobal.IDApp.ActiveDocument as InDesign.Document;
				measurementUnits = GetRulerUnits(rulerOrientation, idDoc);
			}
			switch (measurementUnits)
			{
				case MeasuringUnits.MuCentimeters:
					return mms / 10;
				case MeasuringUnits.MuCiceros:
					// Goes through picas. For example, 10 mm → 2.362 picas → about 2.216 ciceros.
					return mms * MM_TO_PICAS * PICAS_TO_CICEROS;
				case MeasuringUnits.MuInches:
				case MeasuringUnits.MuInchesDecimal:
					return mms / INCHES_TO_MM;
				case MeasuringUnits.MuMillimeters:
					return mms;
				case MeasuringUnits.MuPicas:
					return mms * MM_TO_PICAS;
				case MeasuringUnits.MuCustom:
				case MeasuringUnits.MuPoints:
					return mms * MM_TO_POINTS;
			}
			// Any unit without a fixed size, including a ruler set to an unsupported unit, ends up
			// here.
			throw new InvalidPADataException("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical.", Localizer.Str("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical."));
		}

		/// <summary>
		/// Convert a string to the corresponding value expressed in the desired measurement units
		/// The input string can have any input measurement units, regardless of what the unit system is
		/// </summary>
		public static double ConvertStringValueToUnits(string value, MeasuringUnits targetUnits, double maxRulerUnitsValue, MeasuringUnits defaultUnit = MeasuringUnits.MuMillimeters)
		{
			var unit = GetMeasurementUnitOfString(value, defaultUnit);
			var valueWithUnits = ParseUtilities.AddDefaultUnitIfNecessary(value, defaultUnit);

			// If the text is already in the target unit, it is parsed as is with no conversion.
			if (unit == targetUnits)
				return ParseUtilities.SafeParseDouble(value);

			if (unit == MeasuringUnits.MuPercent)
			{
				var percentValue = ParseUtilities.ParseDoublePercent(valueWithUnits);
				if (targetUnits == MeasuringUnits.MuPercent)
					return percentValue;
				//convert to new measuring unit or return as percent
				return (maxRulerUnitsValue * percentValue) / 100;
			}

			// Other relative units and fractions such as "1/2" are treated as multiples of
			// maxRulerUnitsValue.
			if (RELATIVE_UNITS.Contains(unit) || ParseUtilities.ValidateFraction(valueWithUnits))
			{
				var unitValueOnly = Regex.Match(value, @"^([-,\./0-9 ]*)[a-z]*").
					Groups[1].Value.Trim();
				if (ParseUtilities.ValidateFraction(unitValueOnly))
					return ParseUtilities.ParseFraction(unitValueOnly) * maxRulerUnitsValue;
				return ParseUtilities.ParseDouble(unitValueOnly) * maxRulerUnitsValue;
			}

			// An absolute value becomes the percentage of maxRulerUnitsValue that it represents.
			if (targetUnits == MeasuringUnits.MuPercent)
			{
				return ConvertStringValueToUnits(value, defaultUnit, defaultUnit) /
					   maxRulerUnitsValue * 100;
			}
			return ConvertMmsToUnits(
				ConvertStringValueToUnits(valueWithUnits, defaultUnit, MeasuringUnits.MuMillimeters), targetUnits);
		}

		/// <summary>
		/// Converts a string to the corresponding value expressed in the desired measurement units
		/// The input string can have any input measurement units, regardless of what the unit system is
		///
		/// This is similar to the method above, but:
		/// Scale the units as well as the value. This is used to scale measurements that are relative to the page when the measurements
		/// themself are in different units. It is mostly used for conversion from percentage of page width to actual page width
		/// </summary>
		public static double ConvertStringValueToUnits(
			string value,
			MeasuringUnits defaultUnits,
			double scaleValue,
			MeasuringUnits scaleUnits,
			MeasuringUnits targetUnits)
		{
			var unit = GetMeasurementUnitOfString(value, defaultUnits);
			var unitValueOnly = Regex.Match(value, @"^([-,\./0-9 ]*)[a-z]*").
				Groups[1].Value.Trim();

			// As above, a value already in the target unit is only parsed.
			if (unit == targetUnits)
				return ParseUtilities.SafeParseDouble(value);

			if (unit == MeasuringUnits.MuPercent)
			{
				var percentValue = ParseUtilities.ParseDoublePercent(unitValueOnly);
				// The percentage applies to scaleValue, which is in scaleUnits. The result is then
				// converted into the target unit.
				return ConvertUnits(scaleValue * percentValue / 100, scaleUnits, targetUnits);
			}
			if (RELATIVE_UNITS.Contains(unit) || ParseUtilities.ValidateFraction(unitValueOnly))
			{
				return ParseUtilities.ValidateFraction(unitValueOnly)
					? ConvertUnits(ParseUtilities.ParseFraction(unitValueOnly) * scaleValue, scaleUnits, targetUnits)
					: ConvertUnits(ParseUtilities.ParseDouble(unitValueOnly) * scaleValue, scaleUnits, targetUnits);
			}

			if (targetUnits == MeasuringUnits.MuPercent)
			{
				return ConvertStringValueToUnits(value, defaultUnits, scaleUnits) / scaleValue * 100;
			}
			// For other relative targets the result is a plain ratio to scaleValue, with no factor
			// of 100.
			if (RELATIVE_UNITS.Contains(targetUnits))
			{
				return ConvertStringValueToUnits(value, defaultUnits, scaleUnits) / scaleValue;
			}
			// Both units are absolute, so the number converts directly from its own suffix unit.
			return ConvertUnits(ParseUtilities.ParseDouble(unitValueOnly), unit, targetUnits);
		}

		private static MeasuringUnits GetRulerUnits(int rulerOrientation, InDesign.Document idDoc)
		{
			return IDUnitsToMeasuringUnits(rulerOrientation == RULER_VERT
				? idDoc.ViewPreferences.VerticalMeasurementUnits
				: idDoc.ViewPreferences.HorizontalMeasurementUnits);
		}

		/// <summary>
		/// Function to convert a measurement from given measurement system ( inches, centimeters, points etc.) to mm
		/// </summary>
		private static double ConvertUnitsToMms(double value, MeasuringUnits measurementUnits, int rulerOrientation = 1, InDesign.Document idDoc = null)
		{
			if (measurementUnits == MeasuringUnits.MuRulerUnits)
			{
				if (idDoc == null)
					idDoc = PAGlobal.IDApp.ActiveDocument as InDesign.Document;
				measurementUnits = GetRulerUnits(rulerOrientation, idDoc);
			}
			switch (measurementUnits)
			{
				case MeasuringUnits.MuCentimeters:
					return value * 10;
				case MeasuringUnits.MuCiceros:
					return value / (MM_TO_PICAS * PICAS_TO_CICEROS);
				case MeasuringUnits.MuInches:
				case MeasuringUnits.MuInchesDecimal:
					return value * INCHES_TO_MM;
				case MeasuringUnits.MuMillimeters:
					return value;
				case MeasuringUnits.MuPicas:
					return value / MM_TO_PICAS;
				case MeasuringUnits.MuCustom:
				case MeasuringUnits.MuPoints:
					return value / MM_TO_POINTS;
			}
			throw new InvalidPADataException("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical.", Localizer.Str("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical."));
		}

		/// <summary>
		/// PDF values in tables of contents, headers and footers have values less than 1.
		/// When the user enters a value like 4, where they intend to specify 4 times (or 4 ems) the font height
		/// we need to convert to a PDF level value (.4). To make more sense of the conversion though we should
		/// make sure we can convert back and forth (so value < 1 is em, value > 1 is percent)
		/// </summary>
		/// eg. 1 em === 10% width === 90% height and vice versa
		public static double EmToPercent(double em)
		{
			// Dividing by ten keeps this the exact inverse of PercentToEm, so values convert back
			// and forth without loss.
			return em / 10;
		}
		public static double PercentToEm(double percent)
		{
			return percent * 10;
		}

		/// <summary>
		/// Convert a value in the "from" measuring units to the same value in the "to" measuring units.
		/// </summary>
		public static double ConvertUnits(double value, MeasuringUnits from, MeasuringUnits to, int rulerOrientation, InDesign.Document idDoc)
		{
			// The result is rounded by PrettyDarnCloseRound after the round trip through mm.
			return MathUtilities.PrettyDarnCloseRound(ConvertMmsToUnits(ConvertUnitsToMms(value, from, rulerOrientation, idDoc), to, rulerOrientation, idDoc));
		}

		/// <summary>
		/// Version with defaults and no catching
		/// </summary>
		public static double ConvertUnits(double value, MeasuringUnits from, MeasuringUnits to)
		{
			return ConvertUnits(value, from, to, 1, null);
		}

		/// <summary>
		/// Convert a value with units, potentially based on a different baseline with units, to a value with different units
		/// </summary>
		/// <param name="value"></param>
		/// <param name="from">The unit type of the number that is being converted from</param>
		/// <param name="to">The unit type of the number being converted to</param>
		/// <param name="fromBaseline">The base (e.g. percentage value of 100%) used to calculate the number that is being converted from</param>
		/// <param name="fromBaselineUnits">The unit type of the base of the number that is being converted from</param>
		/// <param name="toBaseline">The base (e.g. percentage value of 100%) used to calculate the number being converted to</param>
		/// <param name="toBaselineUnits">The unit type of the base of the number being converted to</param>
		/// <returns>The converted value</returns>
		public static double ConvertUnits(double value, MeasuringUnits from, MeasuringUnits to, double fromBaseline, MeasuringUnits fromBaselineUnits, double toBaseline, MeasuringUnits toBaselineUnits)
		{
			// Baselines are only used when at least one side is relative.
			if (!IsRelativeUnit(from) && !IsRelativeUnit(to))
			{
				return ConvertUnits(value, from, to, 1, null);
			}
			// A baseline must itself have a fixed size, or there is no absolute length to convert
			// through.
			if (IsRelativeUnit(fromBaselineUnits) || IsRelativeUnit(toBaselineUnits))
			{
				throw new ArgumentException("The baseline cannot also be relative.");
			}

			var valMm = IsRelativeUnit(from)
				? ConvertUnits(value * fromBaseline / (from == MeasuringUnits.MuPercent ? 100 : 1), fromBaselineUnits, MeasuringUnits.MuMillimeters)
				: ConvertUnits(value, from, MeasuringUnits.MuMillimeters);
			    
			var converted = IsRelativeUnit(to)
				? ConvertUnits(valMm, MeasuringUnits.MuMillimeters, toBaselineUnits) / toBaseline
				: ConvertUnits(valMm, MeasuringUnits.MuMillimeters, to);

			// Only percent is scaled to 0–100. Other relative targets stay as ratios.
			if (to == MeasuringUnits.MuPercent)
			{
				converted *= 100;
			}
			return converted;
		}
		/// <summary>
		/// Modifies the Text of the given Control by appending the default units suffix to it if
		/// it has no measurement units.  Preserves the text content of the Control Tag, in the case
		/// where the Control Tag matched the Control Text on input.
		/// </summary>
		public static void UpdateDefaultUnitsInTextBox(Control ctl, MeasuringUnits mus)
		{
			if (ctl.Text == "")
				return;
			// Checked before the text changes, so a Tag that mirrored the text keeps mirroring it
			// after the suffix is added.
			var fOldMatches = ctl.Text.Equals(ctl.Tag);
			var s = ParseUtilities.AddDefaultUnitIfNecessary(ctl.Text, mus);
			if (ctl.Text != s)
			{
				ctl.Text = s;
				if (fOldMatches)
					ctl.Tag = s;
			}
		}

		public static MeasuringUnits DimensionToDocumentUnits(Dimension dimension, InDesign.Document document)
		{
			if (dimension == Dimension.Height)
				return IDUnitsToMeasuringUnits(document.ViewPreferences.VerticalMeasurementUnits);
			return IDUnitsToMeasuringUnits(document.ViewPreferences.HorizontalMeasurementUnits);
		}

		public static int DimensionToOrientation(Dimension dimension)
		{
			// Only Height maps to the vertical ruler. Any other dimension uses the horizontal one.
			return dimension == Dimension.Height ? RULER_VERT : RULER_HORZ;
		}

		public static string MaintainAspectRatioExplicit(string valueToUpdate, string previousReferenceValue,
			string newReferenceValue, Dimension referenceDimension, InDesign.Document document)
		{
			double Convert(string value, MeasuringUnits units, Dimension dimension)
			{
				return ConvertStringValueToUnits(value,
					units,
					MeasuringUnits.MuRulerUnits,
					DimensionToOrientation(dimension),
					document);
			}

			var units = DimensionToDocumentUnits(referenceDimension, document);

			var newReferenceValueDbl = Convert(newReferenceValue, units, referenceDimension);
			var oldReferenceValueToDbl = Convert(previousReferenceValue, units, referenceDimension);
			// A ratio of the new and old values in the same units. For example, a width going from
			// 100 to 150 gives 1.5, so a height of 80 becomes 120. If the old value is zero, the
			// double division yields infinity or NaN rather than throwing.
			var changeFactor = newReferenceValueDbl / oldReferenceValueToDbl;

			var dimensionToUpdate = InvertDimension(referenceDimension);
			var unitsOfUpdate = DimensionToDocumentUnits(dimensionToUpdate, document);
			var dblValueToUpdate = Convert(valueToUpdate, unitsOfUpdate, dimensionToUpdate);
			var newValueToUpdate = dblValueToUpdate * changeFactor;
			// Rounded to four decimals, with the document's suffix for the other dimension
			// appended without a space. The number is formatted using the current culture.
			return Math.Round(newValueToUpdate, 4) + RulerUnitsToText(unitsOfUpdate);
		}


		public static string RulerUnitsToText(MeasuringUnits units)
		{
			return GetMeasuringUnitSuffix(units);
		}

		public static string RulerUnitsToText(InDesign.idMeasurementUnits units)
		{
			return GetMeasuringUnitSuffix(IDUnitsToMeasuringUnits(units));
		}

		public static Dimension InvertDimension(Dimension dimension)
		{
			// Any dimension other than Height inverts to Height.
			return dimension == Dimension.Height
				? Dimension.Width
				: Dimension.Height;
		}
	}
}
