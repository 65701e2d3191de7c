using System;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Utilities for Math
	/// </summary>
	public static class MathUtilities
	{
		/// <summary>
		/// 10E-11 is 1e-10, not 1e-11.
		/// </summary>
		private const double PRETTY_DARN_CLOSE_TOLERANCE = 10E-11;

		/// <summary>
		/// Returns true if the two doubles differ by less than the given variance.
		/// </summary>
		public static bool DoubleEquals(double a, double b, double variance)
		{
			// Strict less-than: a difference exactly equal to the variance counts as unequal, and
			// a zero variance never matches.
			return Math.Abs(a - b) < variance;
		}
		/// <summary>
		/// Returns true if the two doubles are nearly equal, according to an arbitrary tolerance that
		/// I thought was pretty reasonable.
		/// </summary>
		public static bool PrettyDarnClose(double a, double b)
		{
			// logic came from "The Art of Computer Programming, Volume II: Seminumerical Algorithms"
			// (I2)
			double tolerance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(Math.Max(Math.Abs(a), Math.Abs(b)), 1);
			// The tolerance scales with the larger magnitude but never drops below 1e-10; for
			// a=1000, b=1000.00000005 the tolerance is 1e-7, so they count as equal.
			return DoubleEquals(a, b, tolerance);
		}

		/// <summary>
		/// Rounds the double only if it's PrettyDarnClose to a round number.
		/// </summary>
		public static double PrettyDarnCloseRound(double a)
		{
			// Uses a itself rather than its absolute value, so every negative input gets the
			// minimum 1e-10 tolerance.
			double variance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(a, 1);
			return Math.Abs(a - Math.Round(a)) < variance ? Math.Round(a) : a;
		}

		/// <summary>
		/// Rounds down if PrettyDarnClose
		/// </summary>
		public static double PrettyDarnCloseFloor(double a)
		{
			double variance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(a, 1);
			// Nudges up before flooring so 2.99999999999 floors to 3 while 2.9 still floors to 2.
			return Math.Floor(a + variance);
		}
	}
}
