/*
 * Finds the cautious rate by bisection: BetaInv halves [0, 1] until the beta distribution function
 * I_x(a, b) reaches Confidence. RegularizedIncompleteBeta builds I_x from a LogGamma prefactor and
 * ContinuedFraction, mirroring to 1 - I_(1-x)(b, a) on the side where the fraction converges
 * slowly.
 */
using System;

namespace PtxUtils
{
	/// <summary>
	/// A cautious estimate of a rate from counts: the lower end of the 95% interval of the rate
	/// after k hits in n trials, i.e. the 5% point of the Beta(k, n - k + 1) distribution.
	/// </summary>
	public static class BetaInvFunction
	{
		public const double Confidence = 0.05;

		public static double BetaInv(int k, int n)
		{
			if (k <= 0 || n <= 0)
				return 0.0;
			// Capping k at n keeps b at least 1; k of zero or less, or n of zero or less, returns
			// 0 above.
			k = Math.Min(k, n);
			double a = k, b = n - k + 1;
			double low = 0, high = 1;
			// Sixty halvings shrink the bracket from width 1 to 2^-60.
			for (int i = 0; i < 60; i++)
			{
				double mid = (low + high) / 2;
				// I_x rises with x, so a value below Confidence puts the root above mid.
				if (RegularizedIncompleteBeta(mid, a, b) < Confidence)
					low = mid;
				else
					high = mid;
			}
			return (low + high) / 2;
		}

		/// <summary>I_x(a, b), by its continued fraction.</summary>
		private static double RegularizedIncompleteBeta(double x, double a, double b)
		{
			if (x <= 0)
				return 0;
			if (x >= 1)
				return 1;
			double front = Math.Exp(LogGamma(a + b) - LogGamma(a) - LogGamma(b) + a * Math.Log(x) + b * Math.Log(1 - x));
			if (x < (a + 1) / (a + b + 2))
				return front * ContinuedFraction(x, a, b) / a;
			return 1 - front * ContinuedFraction(1 - x, b, a) / b;
		}

		private static double ContinuedFraction(double x, double a, double b)
		{
			const double tiny = 1e-300;
			// Lentz's method; tiny stands in for a zero denominator so no step divides by zero.
			double c = 1, d = 1 - (a + b) * x / (a + 1);
			d = 1 / (Math.Abs(d) < tiny ? tiny : d);
			double result = d;
			for (int m = 1; m <= 300; m++)
			{
				double numerator = m * (b - m) * x / ((a + 2 * m - 1) * (a + 2 * m));
				d = 1 + numerator * d;
				d = 1 / (Math.Abs(d) < tiny ? tiny : d);
				c = 1 + numerator / c;
				c = Math.Abs(c) < tiny ? tiny : c;
				result *= d * c;
				// The odd term of the fraction follows the even term above it in each round.
				numerator = -(a + m) * (a + b + m) * x / ((a + 2 * m) * (a + 2 * m + 1));
				d = 1 + numerator * d;
				d = 1 / (Math.Abs(d) < tiny ? tiny : d);
				c = 1 + numerator / c;
				c = Math.Abs(c) < tiny ? tiny : c;
				double step = d * c;
				result *= step;
				// Stops once a step changes the product by under 1e-12; otherwise gives the
				// product after 300 rounds.
				if (Math.Abs(step - 1) < 1e-12)
					break;
			}
			return result;
		}

		/// <summary>ln Γ(x) (Lanczos approximation).</summary>
		private static double LogGamma(double x)
		{
			double[] coefficients =
			{
				76.18009172947146, -86.50532032941677, 24.01409824083091,
				-1.231739572450155, 0.1208650973866179e-2, -0.5395239384953e-5
			};
			double y = x, tmp = x + 5.5;
			tmp -= (x + 0.5) * Math.Log(tmp);
			double series = 1.000000000190015;
			foreach (var coefficient in coefficients)
				series += coefficient / ++y;
			return -tmp + Math.Log(2.5066282746310005 * series / x);
		}
	}
}
