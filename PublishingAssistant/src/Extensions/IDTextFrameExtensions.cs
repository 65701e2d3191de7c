/*
 * Helpers for InDesign text frames that read contents, colour names and bounds, and wrap threaded
 * neighbour frames. IDStrokeInset works out how far the stroke reaches into the frame in the
 * document's vertical and horizontal units.
 */
using InDesign;

using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	public static class IDTextFrameExtensions
	{
		public static string IDContents(this InDesign.TextFrame o)
		{
			return o.Contents.ToString();
		}

		public static string IDFillColorName(this TextFrame o)
		{
			return o.FillColor.ColorName();
		}

		public static double[] IDGeometricBounds(this TextFrame o)
		{
			return (double[])IDClassUtilities.DoubleArray(o.GeometricBounds);
		}

		/// <summary>
		/// At either end of a thread this returns null; otherwise it returns a new IDTextFrame
		/// wrapper.
		/// </summary>
		public static IDTextFrame IDNextTextFrame(this TextFrame o)
		{
			if (o.NextTextFrame != null)
			{
				return new IDTextFrame(o.NextTextFrame);
			}

			return null;
		}

		public static TextFrame IDOverride(this TextFrame o, Page page)
		{
			return (TextFrame)o.Override(page);
		}

		public static IDTextFrame IDPreviousTextFrame(this TextFrame o)
		{
			if (o.PreviousTextFrame != null)
			{
				return new IDTextFrame(o.PreviousTextFrame);
			}

			return null;
		}

		public static string IDStrokeColorName(this TextFrame o)
		{
			return o.StrokeColor.ColorName();
		}

		/// <summary>
		/// The result has the vertical inset at positions 0 and 2 and the horizontal inset at 1 and
		/// 3. For example, a 2-unit centred stroke with all units the same gives {1, 1, 1, 1}.
		/// </summary>
		public static double[] IDStrokeInset(this TextFrame o)
		{
			if (o.StrokeAlignment == idStrokeAlignment.idOutsideAlignment)
			{
				return new double[4];
			}

			var strokeWeight = o.IDStrokeWeight();
			// The "None" colour test applies only near weight 1, so a heavier stroke with no
			// colour still gives a nonzero inset.
			if (strokeWeight.PrettyDarnClose(1) && o.IDStrokeColorName() == "None")
			{
				return new double[4];
			}

			// The parent document supplies the unit preferences used to convert the stroke weight.
			var document = o.IDParentUntilClassEncountered<Document>();
			var top = UnitUtilities.ConvertUnits(
				strokeWeight,
				document.ViewPreferences.StrokeMeasurementUnits.IDUnitsToMeasuringUnits(),
				document.ViewPreferences.VerticalMeasurementUnits.IDUnitsToMeasuringUnits()
			);
			var left = UnitUtilities.ConvertUnits(
				strokeWeight,
				document.ViewPreferences.StrokeMeasurementUnits.IDUnitsToMeasuringUnits(),
				document.ViewPreferences.HorizontalMeasurementUnits.IDUnitsToMeasuringUnits()
			);
			if (o.StrokeAlignment == idStrokeAlignment.idInsideAlignment)
			{
				return new double[] { top, left, top, left };
			}

			// Any alignment other than inside or outside gets half the weight on each side.
			return new double[] { top / 2, left / 2, top / 2, left / 2 };
		}

		public static double IDStrokeWeight(this TextFrame o)
		{
			return (double)o.StrokeWeight;
		}

		public static void UnsetTextFrameGeneralOptions(this TextFrame textFrame)
		{
			textFrame.ClearOverrides();
		}

		public static TextFrame MoveToPage(this TextFrame tf, Page page, bool rtl)
		{
			return (TextFrame) IDO.MoveToPage(tf, page, rtl);
		}
	}
}
