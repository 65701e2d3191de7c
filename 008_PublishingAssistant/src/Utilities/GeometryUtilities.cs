using InDesign;
using System;

namespace PublishingAssistant.Utilities
{
	public static class GeometryUtilities
	{
		/// <summary>
		/// Given two rectangular IdGeometricBounds objects, calculate the rectangular
		/// intersection of them and return it in a new IdGeometricBounds object.  If there
		/// is no intersection, return null.
		/// </summary>
		/// <returns></returns>
		public static double[] GbIntersection(double[] gb1, double[] gb2)
		{
			double[] ret = new double[4];
			ret[0] = Math.Max(gb1[0], gb2[0]);
			ret[2] = Math.Min(gb1[2], gb2[2]);
			ret[1] = Math.Max(gb1[1], gb2[1]);
			ret[3] = Math.Min(gb1[3], gb2[3]);
			if ((ret[2] - ret[0] <= 0) || (ret[3] - ret[1] <= 0))
			{
				return null;
			}
			return ret;
		}

		public static double GbIntersectionArea(double[] gb1, double[] gb2)
		{
			double[] ans = GbIntersection(gb1, gb2);
			if (ans == null)
			{
				return (0);
			}
			return GbArea(ans);
		}

		/// <summary>
		/// True when the horizontal spans overlap by more than a point; edges that merely touch
		/// give false.
		/// </summary>
		public static bool GbInColumn(double[] gb1, double[] gb2)
		{
			return (gb1[1] < gb2[3] && gb2[1] < gb1[3]);
		}

		public static bool GbsArePrettyDarnClose(double[] gb1, double[] gb2)
		{
			if (!MathUtilities.PrettyDarnClose(gb1[0], gb2[0]))
			{
				return false;
			}

			if (!MathUtilities.PrettyDarnClose(gb1[1], gb2[1]))
			{
				return false;
			}

			if (!MathUtilities.PrettyDarnClose(gb1[2], gb2[2]))
			{
				return false;
			}

			if (!MathUtilities.PrettyDarnClose(gb1[3], gb2[3]))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Compares only the left and right edges.
		/// </summary>
		public static bool GbsSidesArePrettyDarnClose(double[] gb1, double[] gb2)
		{
			return (MathUtilities.PrettyDarnClose(gb1[1], gb2[1]) && MathUtilities.PrettyDarnClose(gb1[3], gb2[3]));
		}

		/// <summary>
		/// Check to see if the belowRect basically sits on top of the aboveRect.  Won't work
		/// for rectangles completely one on top of the other.
		/// </summary>
		/// <param name="belowRect"></param>
		/// <param name="aboveRect"></param>
		/// <returns></returns>
		public static bool GbIsAbove(double[] belowRect, double[] aboveRect)
		{
			// True when belowRect's top is under aboveRect's bottom, and aboveRect's top is above
			// belowRect's bottom. Larger values lie further down the page.
			return belowRect[0] > aboveRect[2] && aboveRect[0] < belowRect[2];
		}

		public static double GbArea(double[] gb)
		{
			return ((gb[2] - gb[0]) * (gb[3] - gb[1]));
		}
	}
}
