/*
 * Tolerance-based comparisons of doubles, all built on PrettyDarnClose, plus an extension-method
 * form of string.IsNullOrWhiteSpace.
 */
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	public static class PrimitiveExtensions
	{
		public static bool IsVeryCloseTo(this double d, double other)
		{
			return d.PrettyDarnClose(other);
		}

		public static bool IsVeryCloseTo(this double d, double other, double tolerance)
		{
			return d.PrettyDarnClose(other, tolerance);
		}

		/// <summary>
		/// A value just below other, but within the tolerance, still counts, because closeness is
		/// checked before the strict comparison.
		/// </summary>
		public static bool IsVeryCloseToOrGreaterThan(this double d, double other)
		{
			return d.IsVeryCloseTo(other) || d > other;
		}

		public static bool IsVeryCloseToOrLessThan(this double d, double other)
		{
			return d.IsVeryCloseTo(other) || d < other;
		}

		public static bool IsNullOrWhiteSpace(this string s)
		{
			return string.IsNullOrWhiteSpace(s);
		}
	}
}
