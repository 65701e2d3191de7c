using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using Newtonsoft.Json.Linq;
using PublishingAssistant.Utilities;
using PtxUtils;

namespace PublishingAssistant
{
	public class PODCalculator
	{
		/// <summary>
		/// This contains the list of standard trim sizes (in mm) that we're going to allow users to select from
		/// </summary>
		/// <returns></returns>
		public static List<Size> PageSizes()
		{
			// A new list is built on every call, so callers may modify the result without
			// affecting later calls.
			return new List<Size>()
			{
				new Size(140, 210), new Size(148, 210), new Size(150, 230), new Size(155, 230), new Size(170, 240)
			};
		}

		public static int MinimumEdgeSpace  // measurement is in millimeters
		{
			get
			{
				return 5;	// there is no rationale for this number. We can change it any time we get guidance to do so.
			}
		}

		public static readonly int EDGE_SPACE_TOP_INDEX = 0;
		public static readonly int EDGE_SPACE_INNER_INDEX = 1;
		public static readonly int EDGE_SPACE_BOTTOM_INDEX = 2;
		public static readonly int EDGE_SPACE_OUTER_INDEX = 3;

		public int CustomWidth;
		public int CustomHeight;

		/// <summary>
		/// This goes through the string constructor so both entry points use the same conversion
		/// into whole millimetres.
		/// </summary>
		public PODCalculator(Size customSize) : this(customSize.Width.ToString(),
			customSize.Height.ToString())
		{
		}

		public PODCalculator(string customWidth, string customHeight)
		{
			CustomWidth = Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(customWidth, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuMillimeters));
			CustomHeight = Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(customHeight, MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuMillimeters));
		}

		public bool PageSizeOkay(int pageWidth, int pageHeight)
		{
			// The custom size must match exactly in both dimensions; rotated sizes are not
			// accepted. The standard list is checked the same way.
			if (pageWidth == CustomWidth && pageHeight == CustomHeight) return true;	// they can have the size they requested over on the home page
			return PageSizes().Any(podPageSize => podPageSize.Width == pageWidth && podPageSize.Height == pageHeight);
		}

		public static string FormatPageSize(Size pageSize)
		{
			return FormatPageSize(pageSize.Width, pageSize.Height);
		}

		public static string FormatPageSize(int pageWidth, int pageHeight)
		{
			// Example: 148 and 210 give "148 mm  x  210 mm", with two spaces around the x, which
			// matches the entries from FormattedPageSizes.
			return pageWidth.ToString() + " mm  x  " + pageHeight.ToString() + " mm";
		}

		public static List<string> FormattedPageSizes()
		{
			return (PageSizes().Select(FormatPageSize)).ToList();
		}

		/// <summary>
		/// Find the best available trim size selection from the ones that POD has available
		/// </summary>
		/// <param name="pageWidth"></param>
		/// <param name="pageHeight"></param>
		/// <returns></returns>
		public string ClosestFormattedPageSize(int pageWidth, int pageHeight, bool sayCustom)
		{
			var podSize = ClosestDefaultPageSize(new Size(pageWidth, pageHeight));
			var closestPODSquareDistance = SquareDistance(pageWidth, pageHeight, podSize.Width, podSize.Height);
			// get the text version of this PODPageSize
			string podSelection = FormatPageSize(podSize);
			// Is the direct user entry closer than the closest POD size?
			if (SquareDistance(pageWidth, pageHeight, CustomWidth, CustomHeight) < closestPODSquareDistance)
			{
				if (sayCustom)
				{
					// The sayCustom flag returns the literal label instead of the dimensions, for
					// lists that hold a "Custom" entry.
					podSelection = "Custom";
				}
				else
				{
					podSelection = FormatPageSize(new Size(CustomWidth, CustomHeight));
				}
			}

			return podSelection;
		}

		/// <summary>
		/// This computes the trim size from the current POD options that is closest to the specified inputSize
		/// It's not set up to handle the Custom page size that the user can set up on the home tab.
		/// </summary>
		/// <returns>Size with Width and Height in mm</returns>
		public static Size ClosestDefaultPageSize(Size inputSize)
		{
			// get the trim size closest to the specified inputSize
			Size podSize = default(Size);
			var closestPODSquareDistance = double.MaxValue;
			foreach (Size pageSize in PageSizes())
			{
				var pageSquareDistance = SquareDistance(inputSize.Width, inputSize.Height, pageSize.Width, pageSize.Height);
				// A strict less-than means ties keep the earlier entry in PageSizes. Because the
				// list is never empty, the result is always one of the standard sizes.
				if (pageSquareDistance < closestPODSquareDistance)
				{
					// this PODPageSize is closer than the previous one
					closestPODSquareDistance = pageSquareDistance;
					podSize = pageSize;
				}
			}

			return podSize;
		}


		/// <summary>
		/// Example: 150x225 is 4 + 225 = 229 from 148x210 and 0 + 25 = 25 from 150x230. Doubles
		/// keep the squares from overflowing int.
		/// </summary>
		private static double SquareDistance(int pageWidth, int pageHeight, int sizeWidth, int sizeHeight)
		{
			// computes the "distance" between to sizes by adding the squares of the differences in width and height
			var widthDiff = (double) (pageWidth - sizeWidth);
			var heightDiff = (double) (pageHeight - sizeHeight);
			return widthDiff*widthDiff + heightDiff*heightDiff;
		}

		/// <summary>
		/// recalculate the edge space for the larger trim size
		/// 
		/// all math in this class is done in mm
		///  
		/// </summary>
		/// <returns>Double array of the new edge measurements: top, inner, bottom, outer</returns>
		public static double[] RecalculateEdgeSpace(System.Drawing.Size originalDimensions, System.Drawing.Size targetDimensions,
			double[] originalEdgeSpace, double[] targetEdgeSpace, bool adjustVertical)
		{
			// Arrays are indexed by the EDGE_SPACE_* constants (top, inner, bottom, outer), so
			// both edge arrays need at least four entries. Text area is the page size minus the
			// two facing edges.
			var originalTextAreaWidth = originalDimensions.Width - originalEdgeSpace[EDGE_SPACE_INNER_INDEX]
			                    - originalEdgeSpace[EDGE_SPACE_OUTER_INDEX];
			var originalTextAreaHeight = originalDimensions.Height - originalEdgeSpace[EDGE_SPACE_TOP_INDEX]
			                    - originalEdgeSpace[EDGE_SPACE_BOTTOM_INDEX];
			var targetTextAreaWidth = targetDimensions.Width - targetEdgeSpace[EDGE_SPACE_INNER_INDEX]
			                    - targetEdgeSpace[EDGE_SPACE_OUTER_INDEX];
			var targetTextAreaHeight = targetDimensions.Height - targetEdgeSpace[EDGE_SPACE_TOP_INDEX]
			                    - targetEdgeSpace[EDGE_SPACE_BOTTOM_INDEX];

			// calculate the scaling factor that will be used to scale the original trim page to the larger trim page
			var widthScale = originalTextAreaWidth/originalTextAreaHeight;

			double[] adjustedEdgeSpace = new double[4];
			if (adjustVertical)
			{
				// the original page is shorter than the target page, so the text area of the original needs to grow to cover the target page
				// adjust top and bottom to scale original trim page to larger trim size; 
				// left and right (inner/outer) stay the same.
				var verticalTargetEdgeTextHeight = targetTextAreaWidth/widthScale;
				adjustedEdgeSpace[EDGE_SPACE_TOP_INDEX] = targetEdgeSpace[EDGE_SPACE_TOP_INDEX];
				adjustedEdgeSpace[EDGE_SPACE_BOTTOM_INDEX] = targetDimensions.Height - targetEdgeSpace[EDGE_SPACE_TOP_INDEX]
				                                             - verticalTargetEdgeTextHeight;
				adjustedEdgeSpace[EDGE_SPACE_INNER_INDEX] = targetEdgeSpace[EDGE_SPACE_INNER_INDEX];
				adjustedEdgeSpace[EDGE_SPACE_OUTER_INDEX] = targetEdgeSpace[EDGE_SPACE_OUTER_INDEX];
			}
			else
			{
				// the original page is narrower than the target page, so the text area of the original needs to grow to cover the target page
				// adjust inner and outer to scale original trim page to larger trim size
				// top and bottom are okay as they are
				var horizontalTargetEdgeTextWidth = targetTextAreaHeight*widthScale;
				adjustedEdgeSpace[EDGE_SPACE_TOP_INDEX] = targetEdgeSpace[EDGE_SPACE_TOP_INDEX];
				adjustedEdgeSpace[EDGE_SPACE_BOTTOM_INDEX] = targetEdgeSpace[EDGE_SPACE_BOTTOM_INDEX];
				adjustedEdgeSpace[EDGE_SPACE_INNER_INDEX] = targetEdgeSpace[EDGE_SPACE_INNER_INDEX];
				adjustedEdgeSpace[EDGE_SPACE_OUTER_INDEX] = targetDimensions.Width - targetEdgeSpace[EDGE_SPACE_INNER_INDEX]
				                                            - horizontalTargetEdgeTextWidth;
			}

			return adjustedEdgeSpace;
		}

		public static double CalculateScalingFactor(System.Drawing.Size originalDimensions, System.Drawing.Size targetDimensions,
			double[] originalEdgeSpace, double[] targetEdgeSpace)
		{
			var horizontalScalingFactor = (targetDimensions.Width - targetEdgeSpace[EDGE_SPACE_INNER_INDEX] -
			                               targetEdgeSpace[EDGE_SPACE_OUTER_INDEX]) /
			                              (originalDimensions.Width - originalEdgeSpace[EDGE_SPACE_INNER_INDEX] -
			                               originalEdgeSpace[EDGE_SPACE_OUTER_INDEX]);
			var verticalScalingFactor = (targetDimensions.Height - targetEdgeSpace[EDGE_SPACE_TOP_INDEX] -
			                             targetEdgeSpace[EDGE_SPACE_BOTTOM_INDEX]) /
			                            (originalDimensions.Height - originalEdgeSpace[EDGE_SPACE_TOP_INDEX] -
			                             originalEdgeSpace[EDGE_SPACE_BOTTOM_INDEX]);
			// these should be the same, but there is some rounding (I assume), so let's make sure the results are close enough.
			if (Math.Abs(horizontalScalingFactor - verticalScalingFactor) > 0.01)
			{
				ErrorUtils.FirstTimeTraceFail(
					"PODCalculator 140"); // if this assertion fails then the proportions of the old and new don't match up
			}

			// average the two values to get the actual scale factor
			return (horizontalScalingFactor + verticalScalingFactor)/2;
		}

		/// <summary>
		/// This calculates how much additional space should be added on each edge after the text has been scaled
		/// from the original trim size to the new target size.
		/// </summary>
		/// <returns>Double array of the additional measurements: top, inner, bottom, outer</returns>
		public static double[] CalculateAdditionalEdgeSpace(System.Drawing.Size originalDimensions, System.Drawing.Size targetDimensions,
			double[] originalEdgeSpace, double[] targetEdgeSpace)
		{
			var scale = CalculateScalingFactor(originalDimensions, targetDimensions, originalEdgeSpace, targetEdgeSpace);
			var scaledOriginalEdgeSpace = new double[4];
			var additionalEdgeSpace = new double[4];

			// compute a set of scaled original edges and a set of additional edges
			// return null if the target page has less edge space than scaled original page and additional edge space would be negative.

			for (var i = 0; i <= 3; i++)
			{
				scaledOriginalEdgeSpace[i] = originalEdgeSpace[i]*scale;
				additionalEdgeSpace[i] = targetEdgeSpace[i] - scaledOriginalEdgeSpace[i];
				if (additionalEdgeSpace[i] < 0)
				{
					return null;
				}
			}

			return additionalEdgeSpace;
		}
	}
}
