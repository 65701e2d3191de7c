/*
 * Turns one row of a job-spec configuration table, given as a string array in a fixed column
 * order, into a read-only description of a spec: its name and type, which values and units it
 * allows, its bounds, and its reference font and default style names. The constructor reads each
 * cell by the index constants. GetValidMeasuringUnits later derives the units a value may use from
 * the permit flags and the default unit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
public class JobSpecsConfigurationEntry
{
	/// <summary>
	/// Each index is the previous one plus one, so the columns run 0 through 14. Inserting a column
	/// shifts every later index, and a row with fewer than 15 cells makes the constructor throw
	/// IndexOutOfRangeException.
	/// </summary>
	private const int NAME_INDEX = 0;
	private const int TYPE_INDEX = NAME_INDEX + 1;
	private const int NULLABLE_INDEX = TYPE_INDEX + 1;
	private const int ZERO_INDEX = NULLABLE_INDEX + 1;
	private const int NEGATIVE_INDEX = ZERO_INDEX + 1;
	private const int STANDARD_UNITS_INDEX = NEGATIVE_INDEX + 1;
	private const int FRACTIONS_INDEX = STANDARD_UNITS_INDEX + 1;
	private const int PERCENT_INDEX = FRACTIONS_INDEX + 1;
	private const int EM_INDEX = PERCENT_INDEX + 1;
	private const int LINE_INDEX = EM_INDEX + 1;
	private const int DEFAULT_UNIT_INDEX = LINE_INDEX + 1;
	private const int MIN_INDEX = DEFAULT_UNIT_INDEX + 1;
	private const int MAX_INDEX = MIN_INDEX + 1;
	private const int STYLE_REFERENCE_FONT_INDEX = MAX_INDEX + 1;
	private const int DEFAULT_STYLE_NAME_INDEX = STYLE_REFERENCE_FONT_INDEX + 1;
	public readonly string Name;
	public readonly SpecType Type;
	public readonly bool Nullable;
	public readonly bool PermitNormalUnits;
	public readonly bool PermitEm;
	public readonly bool PermitLines;
	public readonly bool PermitPercent;
	public readonly bool PermitFraction;
	public readonly bool PermitNegative;
	public readonly bool PermitZero;
	public readonly MeasuringUnits DefaultUnit;
	public readonly double MinValue;
	public readonly double MaxValue;
	public readonly string ReferenceFontName;
	public readonly string DefaultStyleName;
		
	public JobSpecsConfigurationEntry(string[] inputRow)
	{
		Name = inputRow[NAME_INDEX];
		Type = GetSpecTypeFromString(inputRow[TYPE_INDEX]);
		Nullable = GetBoolFromString(inputRow[NULLABLE_INDEX]);
		PermitZero = GetBoolFromString(inputRow[ZERO_INDEX]);
		PermitNegative = GetBoolFromString(inputRow[NEGATIVE_INDEX]);
		PermitNormalUnits = GetBoolFromString(inputRow[STANDARD_UNITS_INDEX]);
		PermitFraction = GetBoolFromString(inputRow[FRACTIONS_INDEX]);
		PermitPercent = GetBoolFromString(inputRow[PERCENT_INDEX]);
		PermitEm = GetBoolFromString(inputRow[EM_INDEX]);
		PermitLines = GetBoolFromString(inputRow[LINE_INDEX]);
		DefaultUnit = ParseMeasuringUnit(inputRow[DEFAULT_UNIT_INDEX]);
		// A null or empty bound leaves that side open. For example, cells "" and "72" give
		// MinValue = Double.MinValue and MaxValue = 72.
		MinValue = string.IsNullOrEmpty(inputRow[MIN_INDEX])
			? Double.MinValue
			: ParseUtilities.ParseDouble(inputRow[MIN_INDEX]);
		MaxValue = string.IsNullOrEmpty(inputRow[MAX_INDEX])
			? Double.MaxValue
			: ParseUtilities.ParseDouble(inputRow[MAX_INDEX]);
		ReferenceFontName = inputRow[STYLE_REFERENCE_FONT_INDEX];
		DefaultStyleName = inputRow[DEFAULT_STYLE_NAME_INDEX];
	}

	/// <summary>
	/// Only exactly "1" is true; "true", " 1" or an empty cell all give false.
	/// </summary>
	private bool GetBoolFromString(string input)
	{
		// "1" represents TRUE
		return input == "1";
	}

	private static MeasuringUnits ParseMeasuringUnit(string specString)
	{
		MeasuringUnits parsedUnit;
		// An unrecognised or empty cell falls back to MuNone instead of throwing.
		if (!Enum.TryParse<MeasuringUnits>(specString, out parsedUnit))
		{
			return MeasuringUnits.MuNone;
		}
		return parsedUnit;
	}

	private static SpecType GetSpecTypeFromString(string specString)
	{
		// Unlike the unit column, an unknown type name is a hard error. Matching is exact and
		// case-sensitive against the enum member names.
		switch (specString)
		{
				case nameof(SpecType.FontFamily): return SpecType.FontFamily;
				case nameof(SpecType.FontStyle): return SpecType.FontStyle;
				case nameof(SpecType.Measurement): return SpecType.Measurement;
				case nameof(SpecType.Number): return SpecType.Number;
				case nameof(SpecType.String): return SpecType.String;
				case nameof(SpecType.Unvalidatable): return SpecType.Unvalidatable;
				case nameof(SpecType.YesNo): return SpecType.YesNo;
				case nameof(SpecType.Calculated): return SpecType.Calculated;
				default:
				throw new ArgumentException(specString + " is not a valid spec type.");
		}
	}

	/// <summary>
	/// Units are added in the order standard set, Em, Lines, Percent. Degrees and per-mille have no
	/// flag and appear only as the default unit. For example, PermitEm=1, PermitPercent=1 and
	/// DefaultUnit=MuDegrees give [MuEm, MuPercent, MuDegrees].
	/// </summary>
	public MeasuringUnits[] GetValidMeasuringUnits()
	{
		var validUnits = new List<MeasuringUnits>();
		if (PermitNormalUnits)
		{
			validUnits.AddRange(ParseUtilities.VALID_MEASUREMENTS);
		}
		if (PermitEm)
		{
			validUnits.Add(MeasuringUnits.MuEm);
		}
		if (PermitLines)
		{
			validUnits.Add(MeasuringUnits.MuLines);
		}
		if (PermitPercent)
		{
			validUnits.Add(MeasuringUnits.MuPercent);
		}

		if (DefaultUnit == MeasuringUnits.MuDegrees || DefaultUnit == MeasuringUnits.MuPerMille)
		{
			validUnits.Add(DefaultUnit);
		}
		return validUnits.ToArray();
	}
}
}
