/*
 * Test helpers that strip newlines, whitespace between XML tags, or all whitespace, so strings can
 * be compared regardless of layout.
 */
using System.Text.RegularExpressions;

namespace PtxUtils.UnitTestHelpers
{
	public static class TestStringExtensions
	{
		public static string RemoveNewLines(
			this string xml)
		{
			// CRLF is removed before lone LF; in the other order the CR of each pair would remain.
			// A lone CR is never removed.
			xml = xml.Replace("\r\n", string.Empty);
			xml = xml.Replace("\n", string.Empty);
			return xml;
		}

		public static string RemoveWhitespaceBetweenXmlElements(
			this string value)
		{
			// Removes only whitespace runs between a closing > and the next <, so whitespace
			// inside text content is kept.
			return Regex.Replace(value, @">\s+<", "><");
		}

		public static string RemoveWhitespace(
			this string value)
		{
			return Regex.Replace(value, @"\s+", "");
		}
	}
}
