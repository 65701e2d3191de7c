using System;
using PublishingAssistant.Geometry;

namespace PublishingAssistant.Utilities
{
	public static class MathUtilities
	{
		/// <summary>
		/// Relative tolerance: it is scaled by the larger magnitude, but never by less than 1.
		/// </summary>
		private const double PRETTY_DARN_CLOSE_TOLERANCE = 0.0000000001;

		public static bool DoubleEquals(double a, double b, double variance)
		{
			// Strict less-than, so a zero variance is never equal.
			return Math.Abs(a - b) < variance;
		}

		public static bool PrettyDarnClose(double a, double b)
		{
			return PrettyDarnClose(a, b, PRETTY_DARN_CLOSE_TOLERANCE);
		}

		public static bool PrettyDarnClose(double a, double b, double tolerance)
		{
			// E.g. comparing 1000 and 1000.0000001 allows a gap of 1e-7, so they count as equal;
			// near zero the allowed gap stays 1e-10.
			var variance = tolerance * Math.Max(Math.Max(Math.Abs(a), Math.Abs(b)), 1);
			return DoubleEquals(a, b, variance);
		}

		public static bool PrettyDarnClose(Point a, Point b)
		{
			return PrettyDarnClose(a, b, PRETTY_DARN_CLOSE_TOLERANCE);
		}

		public static bool PrettyDarnClose(Point a, Point b, double tolerance)
		{
			var xVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.X), Math.Abs(b.X)), 1);
			var yVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.Y), Math.Abs(b.Y)), 1);
			// When using bitwise operator to avoid the compiler's optimization to return as soon as one of these is false.
			// If the two X values are not approx. equal we still want to calculate the Y values to see if the entire point is
			// approx. equal.
			return DoubleEquals(a.X, b.X, xVariance) & DoubleEquals(a.Y, b.Y, yVariance);
		}

		public static bool PrettyDarnClose(Bounds a, Bounds b)
		{
			return PrettyDarnClose(a, b, PRETTY_DARN_CLOSE_TOLERANCE);
		}

		public static bool PrettyDarnClose(Bounds a, Bounds b, double tolerance)
		{
			var leftVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.Left), Math.Abs(b.Left)), 1);
			var rightVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.Right), Math.Abs(b.Right)), 1);
			var topVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.Top), Math.Abs(b.Top)), 1);
			var bottomVariance = tolerance * Math.Max(Math.Max(Math.Abs(a.Bottom), Math.Abs(b.Bottom)), 1);
			// When using bitwise operator to avoid the compiler's optimization to return as soon as one of these is false.
			// If any of these are not approx. equal we still want to calculate the others to see if the entire bounds is
			// approx. equal.
			return DoubleEquals(a.Left, b.Left, leftVariance) & DoubleEquals(a.Right, b.Right, rightVariance) &
				   DoubleEquals(a.Top, b.Top, topVariance) & DoubleEquals(a.Bottom, b.Bottom, bottomVariance);
		}

		public static double PrettyDarnCloseRound(double a)
		{
			// Negative values scale by 1, not by their magnitude.
			var variance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(a, 1);
			return DoubleEquals(a, Math.Round(a), variance) ? Math.Round(a) : a;
		}

		public static double PrettyDarnCloseCeiling(double a)
		{
			var variance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(a, 1);
			// Subtracting the variance stops a value just above a whole number from rounding up,
			// e.g. 3.00000000001 gives 3.
			return Math.Ceiling(a - variance);
		}

		public static double PrettyDarnCloseFloor(double a)
		{
			var variance = PRETTY_DARN_CLOSE_TOLERANCE * Math.Max(a, 1);
			// Adding the variance lets a value just under a whole number count as it, e.g.
			// 2.99999999999 gives 3.
			return Math.Floor(a + variance);
		}

		public static double DoubleFloor(double a, double tolerance)
		{
			var variance = tolerance * Math.Max(a, 1);
			return Math.Floor(a + variance);
		}

		public static bool PrettyDarnCloseToZero(double a, double tolerance = PRETTY_DARN_CLOSE_TOLERANCE)
		{
			// Unlike the other checks, this tolerance is absolute.
			return DoubleEquals(a, 0, tolerance);
		}

		public static bool PrettyDarnCloseToZeroOrGreater(double a, double tolerance = PRETTY_DARN_CLOSE_TOLERANCE)
		{
			return a > 0 || PrettyDarnCloseToZero(a, tolerance);
		}

		//If max < start then go the other way.
		//Will not return a value higher than max or lower than start.
		//If abs(max - start) < one step then it returns start.
		//If max-start just barely respresents a multiple of step but max is not included then it still returns this value
		//  (since mathematically speaking, max is equal to this value), unless max is rounded because Prettydarn close treats
		//  max-start as an even multiple of step
		public static double ModulusFit(double start, double max, double step, double tolerance = PRETTY_DARN_CLOSE_TOLERANCE)
		{
			if (max < start)
			{
				// Mirrors the range so the same downward floor works when max is below start.
				return (-1) * ModulusFit(-start, -max, step, tolerance);
			}
			// E.g. start 10, max 35, step 10 gives floor(2.5) = 2, so 30.
			return DoubleFloor((max - start) / step, tolerance) * step + start;
		}
	}
}
