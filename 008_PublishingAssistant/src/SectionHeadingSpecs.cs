/*
 * Holds section heading formatting as strings, each set through a helper that substitutes a
 * default: text fields fall back on the default when the input is null or empty, style fields also
 * turn "Normal" into "Regular", and point measures are converted in points and written as
 * invariant fixed-point text or DEFAULT_STRING.
 */
using System.Globalization;

namespace PublishingAssistant
{
	internal class SectionHeadingSpecs
	{
		/// <summary>
		/// Sentinel compared exactly in SetPointVariable; a converted value equal to it is stored
		/// as DEFAULT_STRING rather than as a number.
		/// </summary>
		public const double DEFAULT_DOUBLE = -4.311873e+06;
		public const string DEFAULT_STRING = "***default***";

		public string Size;
		public string Leading;
		public string SpaceBefore;
		public string SpaceAfter;
		public string Font;
		public string Style;
		public string Alignment;
		public string ReferenceSize;
		public string ReferenceFont;
		public string ReferenceStyle;

		private static string SetStringVariable(string val, string defaultValue)
		{
			return (string.IsNullOrEmpty(val) ? defaultValue : val);
		}

		private static string SetStyleVariable(string val, string defaultValue)
		{
			string temp = SetStringVariable(val, defaultValue);
			// The substitution runs after the default is applied, so a default of "Normal" also
			// becomes "Regular".
			return (temp == "Normal" ? "Regular" : temp);
		}

		private static string SetPointVariable(string val, double defaultValue)
		{
			double temp = Utilities.UnitUtilities.ConvertStringValueToUnits(val, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints,
				defaultValue);
			// The exact comparison matches only that same double; any other value, such as 12, is
			// written as "12.000000" in the invariant culture, so the decimal point never depends
			// on locale.
			return (temp == DEFAULT_DOUBLE ? DEFAULT_STRING : temp.ToString("F6", CultureInfo.InvariantCulture));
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

		public void SetSpaceAfter(string val, double defaultValue)
		{
			SpaceAfter = SetPointVariable(val, defaultValue);
		}

		public void SetStyle(string val, string defaultValue)
		{
			Style = SetStyleVariable(val, defaultValue);

			PALog.Progress(nameof(SetStyle), nameof(Style), Style);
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

			PALog.Progress(nameof(SetReferenceStyle), nameof(ReferenceStyle), ReferenceStyle);
		}
	}
}
