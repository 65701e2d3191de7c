using System;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Utilities for converting InDesign measurment units to and from strings and
	/// dealing with different unit systems (mms, inches, points).
	/// </summary>
	public static class UnitUtilities
	{
		/// <summary>
		/// Convert InDesign measuring unit enum into our type
		/// </summary>
		public static MeasuringUnits IDUnitsToMeasuringUnits(idMeasurementUnits idMu)
		{
			return (MeasuringUnits) idMu;
		}

		const double PICAS_TO_CICEROS = 0.93830809;
		const double INCHES_TO_MM = 25.4;
		const double MM_TO_PICAS = 0.23622047244094488;
		public const double MM_TO_POINTS = 2.8346456692913384;
		public const int RULER_HORZ = 1;
		public const int RULER_VERT = 2;
		private static double ConvertStringValueToMmUnits(string value, MeasuringUnits defaultMeasuringSystem)
		{
			try
			{
				// "0" returns early because it has no unit and needs no default suffix.
				if (value == "" || value == "0") return 0;
				// Only work with lowercase
				value = value.ToLowerInvariant();
				// Add default units in the case when none are provided
				if (Regex.Matches(value, "[a-z]").Count == 0)
					value += GetMeasuringUnitSuffix(defaultMeasuringSystem);
				// Parse incoming string as number and unit string
				var finalsString = Regex.Match(value, @"^([-,\.0-9 ]*)[a-z]").Groups[1].Value.Replace(" ", "");
				double dVar1 = ParseUtilities.ParseDouble(finalsString);
				// The order of these checks matters because they use Contains. "picas" must be
				// tested before "pica", and both before the bare "p", which also matches "pt" and
				// "po". "pt" and "po" are checked before it for that reason.
				if (value.Contains("mm") || value.Contains("mi"))
					return dVar1;
				if (value.Contains("pt") || value.Contains("po"))
					return ConvertUnits(dVar1, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
				if (value.Contains("picas"))
					return (dVar1 * 12 + ParseUtilities.ParseDouble(value.Substring(value.IndexOf("picas", StringComparison.Ordinal) + "picas".Length))) / MM_TO_POINTS;
				if (value.Contains("pica"))
					return (dVar1 * 12 + ParseUtilities.ParseDouble(value.Substring(value.IndexOf("pica", StringComparison.Ordinal) + "pica".Length))) / MM_TO_POINTS;
				if (value.Contains("p"))
					return (dVar1 * 12 + ParseUtilities.ParseDouble(value.Substring(value.IndexOf("p", StringComparison.Ordinal) + 1))) / MM_TO_POINTS;
				if (value.Contains("in"))
					return ConvertUnits(dVar1, MeasuringUnits.MuInches, MeasuringUnits.MuMillimeters);
				if (value.Contains("cm") || value.Contains("ce"))
					return ConvertUnits(dVar1, MeasuringUnits.MuCentimeters, MeasuringUnits.MuMillimeters);
			}
			catch
			{
				ErrorUtils.LogParameters("value", value);
				throw;
			}
			// Reached when the string carries letters that match none of the units above, for
			// example "em" or "%".
			ErrorUtils.LogParameters(value, defaultMeasuringSystem);
			throw new ArgumentException("value");
		}

	/// <summary>
	/// Returns the measuring unit for a unit suffix
	/// </summary>
	public static MeasuringUnits ConvertSuffixToMeasuringUnit(string suffix)
	{
		// Accepts both short and long spellings. Two-letter prefixes such as "mi" and "ce" match
		// the units above.
		switch (suffix.ToLowerInvariant())
		{
			case "in":
			case "ins":
			case "inches":
				return MeasuringUnits.MuInches;
			case "pt":
			case "pts":
			case "po":
			case "points":
				return MeasuringUnits.MuPoints;
			case "p":
			case "pica":
			case "picas":
				return MeasuringUnits.MuPicas;
			case "mm":
			case "mi":
			case "mms":
			case "millimeters":
				return MeasuringUnits.MuMillimeters;
			case "cm":
			case "ce":
			case "cms":
			case "centimeters":
				return MeasuringUnits.MuCentimeters;
			case "%":
				return MeasuringUnits.MuPercent;
			case "em":
				return MeasuringUnits.MuEm;
			default:
				ErrorUtils.LogParameters(suffix);
				throw new ArgumentException("suffix");
		}
	}


		/// <summary>
		/// Returns a string represnetation of a measuring unit for InDesign
		/// </summary>
		public static string GetMeasuringUnitSuffix(MeasuringUnits mu)
		{
			switch (mu)
			{
				case MeasuringUnits.MuInches:
				case MeasuringUnits.MuInchesDecimal:
					return "in";
				case MeasuringUnits.MuMillimeters:
					return "mm";
				case MeasuringUnits.MuPoints:
					return "pt";
				case MeasuringUnits.MuCentimeters:
					return "cm";
				case MeasuringUnits.MuPicas:
					return "p";
				case MeasuringUnits.MuPercent:
					return "%";
				case MeasuringUnits.MuEm:
					return "em";
			}
			ErrorUtils.LogParameters(mu);
			throw new ArgumentException("mu");
		}

		/// <param name="value">A unit-independend value as double</param>
		private static string FormatNumberWithUnits(double value, MeasuringUnits mu)
		{
			// Picas use the 3p6 form instead of a number plus suffix. The value passed in must
			// already be in points.
			if (mu == MeasuringUnits.MuPicas)
				return FormatPointsToPicas(value);
			return
				value.ToString("0.###", CultureInfo.InvariantCulture) + " " +
				GetMeasuringUnitSuffix(mu);
		}

		/// <summary>
		/// Converts the given unit-including strin ginto the given target unit.
		/// </summary>
		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits, int rulerOrientation, Document idDoc)
		{
			// No conversion needed
			if (defaultUnits == MeasuringUnits.MuPercent && targetUnits == MeasuringUnits.MuPercent || defaultUnits == MeasuringUnits.MuNone && targetUnits == MeasuringUnits.MuNone)
				return ParseUtilities.ParseDoublePercent(input);
			// Every other input goes through millimetres, so a unit with no path to millimetres
			// throws.
			return ConvertUnits(ConvertStringValueToMmUnits(input, defaultUnits), MeasuringUnits.MuMillimeters, targetUnits, rulerOrientation, idDoc);
		}

		/// <param name="defaultValue">If the value is null or empty, the default value will be returned</param>
		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits, double defaultValue)
		{
			if (string.IsNullOrEmpty(input))
				return defaultValue;
			return ConvertStringValueToUnits(input, defaultUnits, targetUnits, 1, null);
		}

		/// <summary>
		/// Convert a value from one measuring system to another
		/// </summary>
		/// <param name="input">Accepts values that have unit suffixes or just number values if a defaultUnits is provided.</param>
		/// <param name="defaultUnits">The units we should assume if no units are specified in the input string</param>
		/// <param name="targetUnits">The units that are needed when the method is done</param>
		/// <returns>A double value with no unit suffix</returns>
		public static double ConvertStringValueToUnits(string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits)
		{
			return ConvertStringValueToUnits(input, defaultUnits, targetUnits, 1, null);
		}

		public static string ConvertPercentValueToString(double value, MeasuringUnits inputMeasurementUnits, double oneHundredPercentValueInMms)
		{
			switch (inputMeasurementUnits)
			{
				case MeasuringUnits.MuPercent:
					// value is a fraction, so 0.5 formats as "50 %".
					return (string.Format(CultureInfo.InvariantCulture, "{0:##0.##}", (value * 100))) + " %";
				case MeasuringUnits.MuMillimeters:
					// value is a fraction of the 100% length, e.g. 0.5 of 210 mm gives "105 mm".
					return (string.Format(CultureInfo.InvariantCulture, "{0:###0.##}", (oneHundredPercentValueInMms * value))) + " mm";
				case MeasuringUnits.MuCentimeters:
					return (string.Format(CultureInfo.InvariantCulture, "{0:###0.##}", (oneHundredPercentValueInMms * value / 10))) + " cm";
				case MeasuringUnits.MuInches:
					return (string.Format(CultureInfo.InvariantCulture, "{0:##0.##}", (oneHundredPercentValueInMms * value / INCHES_TO_MM))) + " in";
				case MeasuringUnits.MuPoints:
					return (string.Format(CultureInfo.InvariantCulture, "{0:###0.##}", (oneHundredPercentValueInMms * value * MM_TO_POINTS))) + " pt";
				case MeasuringUnits.MuPicas:
					return FormatPointsToPicas(oneHundredPercentValueInMms * value * MM_TO_POINTS);
			}
			ErrorUtils.LogParameters("value", value, "inputMeasurementUnits", inputMeasurementUnits, "oneHundredPercentValueInMms", oneHundredPercentValueInMms);
			throw new NotImplementedException("Unknown measurement unit: " + inputMeasurementUnits);
		}

		private static string FormatPointsToPicas(double points)
		{
			// 42 pt gives 42 % 12 = 6 and (42 - 6) / 12 = 3, so the result is "3p6". A negative
			// input gives a negative remainder.
			double floatingPicas = points % 12;
			return ((int)(points - floatingPicas) / 12) + "p" +
				floatingPicas.ToString("0.##", CultureInfo.InvariantCulture);
		}

		public static string ConvertStringValueToMeasurementSystemAsFormattedString(string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits)
		{
			return FormatNumberWithUnits(ConvertStringValueToUnits(input, defaultUnits,
				targetUnits == MeasuringUnits.MuPicas ? MeasuringUnits.MuPoints : targetUnits), targetUnits);
		}
		public static bool ValidMeasurementUnits(idMeasurementUnits measurementUnits)
		{
			switch (measurementUnits)
			{
				case idMeasurementUnits.idMillimeters:
				case idMeasurementUnits.idInches:
				case idMeasurementUnits.idCentimeters:
				case idMeasurementUnits.idPicas:
				case idMeasurementUnits.idPoints:
				case idMeasurementUnits.idInchesDecimal:
				case idMeasurementUnits.idCiceros:
				case idMeasurementUnits.idCustom:
					return true;
			}
			return false;
		}

		private static double ConvertMmsToUnits(double mms, MeasuringUnits measurementUnits, int rulerOrientation = 1, Document idDoc = null)
		{
			// Ruler units are resolved from the document's view preferences, falling back to the
			// active InDesign document when none is passed.
			if (measurementUnits == MeasuringUnits.MuRulerUnits)
			{
				if (idDoc == null) idDoc = PAGlobal.IDApp.ActiveDocument;
				measurementUnits = GetRulerUnits(rulerOrientation, idDoc);
			}
			switch (measurementUnits)
			{
				case MeasuringUnits.MuCentimeters:
					return mms / 10;
				case MeasuringUnits.MuCiceros:
					return mms * MM_TO_PICAS * PICAS_TO_CICEROS;
				case MeasuringUnits.MuInches:
				case MeasuringUnits.MuInchesDecimal:
					return mms / INCHES_TO_MM;
				case MeasuringUnits.MuMillimeters:
					return mms;
				case MeasuringUnits.MuPicas:
					return mms * MM_TO_PICAS;
				case MeasuringUnits.MuPoints:
				// Custom ruler units are treated as points.
				case MeasuringUnits.MuCustom:
					return mms * MM_TO_POINTS;
				default:
					throw new InvalidPADataException("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical.",
						Localizer.Str("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical."));
			}
		}
		/// <summary>Convert a string value into a normalized width or height value</summary>
		public static double ConvertStringValueToUnits(string value, MeasuringUnits measurementUnits, double maxRulerUnitsValue)
		{
			// A percent input returns a share of maxRulerUnitsValue and ignores measurementUnits.
			// Other input is read as millimetres and then converted.
			if (value.Contains("%"))
			{
				return maxRulerUnitsValue * ParseUtilities.ParseDoublePercent(value) / 100;
			}
			return ConvertMmsToUnits(ConvertStringValueToUnits(value, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters), measurementUnits);
		}

		/// <summary>Get the ruler measuring units of the document for the given ruler orientation</summary>
		private static MeasuringUnits GetRulerUnits(int rulerOrientation, Document idDoc)
		{
			// Then we have to get the unit type from the Document prefs.
			ViewPreferences pref = idDoc.ViewPreferences;
			// Any orientation other than RULER_VERT reads the horizontal ruler.
			return UnitUtilities.IDUnitsToMeasuringUnits((rulerOrientation == RULER_VERT ?
					pref.VerticalMeasurementUnits : pref.HorizontalMeasurementUnits));
		}

		private static double ConvertUnitsToMms(double value, MeasuringUnits measurementUnits, int rulerOrientation = 1, Document idDoc = null)
		{
			// Resolves ruler units the same way as GetRulerUnits, so the two must stay in step.
			if (measurementUnits == MeasuringUnits.MuRulerUnits)
			{
				if (idDoc == null) idDoc = PAGlobal.IDApp.ActiveDocument;
				// Then we have to get the unit type from the Document prefs.
				ViewPreferences pref = idDoc.ViewPreferences;
				measurementUnits = IDUnitsToMeasuringUnits((rulerOrientation == RULER_VERT ?
					pref.VerticalMeasurementUnits : pref.HorizontalMeasurementUnits));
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
				case MeasuringUnits.MuPoints:
				case MeasuringUnits.MuCustom:
					return value / MM_TO_POINTS;
				default:
					throw new InvalidPADataException("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical.",
						Localizer.Str("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical."));
			}
		}

			/// <summary>
			/// Convert an em value to a percent by dividing be ten.
			/// </summary>
			public static double EmToPercent(double em) { return em/10;}


			/// <summary>
			/// Convert a percent value to an em value by multiplying by ten.
			/// </summary>
			public static double PercentToEm(double percent) { return percent*10;}

		public static double ConvertUnits(double value, MeasuringUnits from, MeasuringUnits to, int rulerOrientation, Document idDoc)
		{
			var converted = ConvertMmsToUnits(ConvertUnitsToMms(value, from, rulerOrientation, idDoc), to, rulerOrientation, idDoc);
			// The result is rounded after the round trip through millimetres.
			return MathUtilities.PrettyDarnCloseRound(converted);
		}

		public static double ConvertUnits(double value, MeasuringUnits from, MeasuringUnits to)
		{
			// The overloads with no orientation use the horizontal ruler and the active document.
			return ConvertUnits(value, from, to, 1, null);
		}

		public static void UpdateDefaultUnitsInTextBox(Control ctl, MeasuringUnits mus)
		{
			if (ctl.Text == "") return;
			// The Tag holds the last committed text. It is advanced only when the text was
			// unchanged, so an edit still in progress still differs from the Tag after a unit is
			// added.
			bool sameAsPrev = ctl.Text.Equals(ctl.Tag);
			string finalString = ParseUtilities.AddDefaultUnitIfNecessary(ctl.Text, mus);
			if (ctl.Text != finalString)
			{
				ctl.Text = finalString;
				if (sameAsPrev)
					ctl.Tag = finalString;
			}
		}
	}
}
