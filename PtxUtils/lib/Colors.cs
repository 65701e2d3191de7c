using System;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;

namespace PtxUtils
{
	/// <summary>Converts colors to and from the forms HTML and CSS write them in.</summary>
	public static class Colors
	{
		public static string ConvertToRgbString(Color color) => "rgb(" + color.R + ", " + color.G + ", " + color.B + ")";

		/// <summary>Reads "rgb(r, g, b)", "#rrggbb", "#rgb" or a color name; Color.Empty when unreadable.</summary>
		public static Color ConvertFromHtmlColorString(string text)
		{
			if (string.IsNullOrWhiteSpace(text))
				return Color.Empty;
			var match = Regex.Match(text, @"rgba?\(\s*(\d+)\s*,\s*(\d+)\s*,\s*(\d+)", RegexOptions.IgnoreCase);
			if (match.Success)
				return Color.FromArgb(Clamp(match.Groups[1].Value), Clamp(match.Groups[2].Value), Clamp(match.Groups[3].Value));
			try
			{
				return ColorTranslator.FromHtml(text.Trim());
			}
			catch (Exception)
			{
				return Color.Empty;
			}
		}

		private static int Clamp(string value) => Math.Min(255, int.Parse(value, CultureInfo.InvariantCulture));
	}
}
