/*
 * Works on rectangles given as InDesign geometric bounds (double arrays ordered top, left, bottom,
 * right) and on the Bounds type. The intersection, area, column-overlap and near-equality tests
 * build on one another, and near-equality is delegated to MathUtilities. The margin routines
 * rewrite only the left and right edges, using a page's side, bounds and margin preferences. The
 * array forms write into the array passed in, while the Bounds forms return the result of
 * WithLeft/WithRight. The note-frame routines snap those edges to a page margin or a body column,
 * and AdjustHeaderMargins writes the adjusted edges back to a header frame.
 */
using System;
using System.Runtime.InteropServices;
using System.Linq;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using NetLoc;
using Paratext.Data;

namespace PublishingAssistant.Utilities
{
	public static class GeometryUtilities
	{
		/// <summary>
		/// COM error code that AdjustHeaderMargins compares with COMException.ErrorCode to detect a
		/// locked frame.
		/// </summary>
		private const int FRAME_LOCKED_ERROR = 11274;

		public static double[] GbIntersection(double[] gb1, double[] gb2)
		{
			// Uses same format as InnDesign GeometriBounds (y1, x1, y2, x2)
			//   and returns an array of the above format

			var rect = new double[4];
			// Each overlap edge is the inner one of the pair: the larger top and left, the smaller
			// bottom and right. Example: [0,0,10,10] with [5,5,20,20] gives [5,5,10,10].
			rect[0] = Math.Max(gb1[0], gb2[0]);
			rect[2] = Math.Min(gb1[2], gb2[2]);
			rect[1] = Math.Max(gb1[1], gb2[1]);
			rect[3] = Math.Min(gb1[3], gb2[3]);

			// The test is strict, so rectangles that only share an edge or a corner give null
			// rather than a zero-area rectangle.
			if (rect[2] - rect[0] <= 0f || rect[3] - rect[1] <= 0f)
			{
				return null; //no intersection
			}

			return rect;
		}

		/// <summary>
		/// When there is no intersection the result is 0, so it is never negative; the example
		/// above gives 5 * 5 = 25.
		/// </summary>
		public static double GbIntersectionArea(double[] gb1, double[] gb2)
		{
			var intersection = GbIntersection(gb1, gb2);
			if (intersection == null)
			{
				return 0;
			}
			return GbArea(intersection);
		}

		public static bool GbInColumn(double[] gb1, double[] gb2)
		{
			// Only the horizontal spans are compared, and strictly, so spans 0–10 and 10–20 do not
			// count as one column.
			return (gb1[1] < gb2[3] && gb2[1] < gb1[3]);
		}

		public static bool GbsArePrettyDarnClose(double[] gb1, double[] gb2)
		{
			// All four coordinates must agree within MathUtilities' relative tolerance.
			return MathUtilities.PrettyDarnClose(gb1[0], gb2[0]) &&
				   MathUtilities.PrettyDarnClose(gb1[1], gb2[1]) &&
				   MathUtilities.PrettyDarnClose(gb1[2], gb2[2]) &&
				   MathUtilities.PrettyDarnClose(gb1[3], gb2[3]);
		}

		public static bool GbsSidesArePrettyDarnClose(double[] gb1, double[] gb2)
		{
			return MathUtilities.PrettyDarnClose(gb1[1], gb2[1]) &&
				   MathUtilities.PrettyDarnClose(gb1[3], gb2[3]);
		}

		public static bool GbIsAbove(double[] belowRect, double[] aboveRect)
		{
			// True when belowRect's top value is strictly greater than aboveRect's bottom value.
			return belowRect[0] > aboveRect[2] && aboveRect[0] < belowRect[2];
		}

		public static double GbArea(double[] gb)
		{
			// Height times width, with no check, so bounds whose bottom is less than the top give
			// a negative area.
			return (gb[2] - gb[0]) * (gb[3] - gb[1]);
		}

		public static void AdjustGbLeftRightMargins(InDesign.Page pg, double[] gb, bool docIsRTL)
		{
			AdjustGbLeftRightMargins(gb, pg.IDBounds(), pg.Side, pg.MarginPreferences.IDLeft(), pg.MarginPreferences.IDRight(), docIsRTL);
		}

		/// <summary>
		/// Only gb[1] and gb[3] change. On a right-hand page in an RTL document, a frame whose left
		/// edge is at or past the page's left edge gets margins measured from the page's own edges.
		/// Otherwise the left edge is the bare left margin and the right edge is the page width
		/// minus the right margin. Example: a page spanning x 0..400 with margins 36 and 24 gives
		/// 36..376.
		/// </summary>
		public static void AdjustGbLeftRightMargins(double[] gb, double[] pageGb, InDesign.idPageSideOptions pageSide, double leftPageMargin, double rightPageMargin, bool docIsRTL)
		{
			if (pageSide == InDesign.idPageSideOptions.idRightHand)
			{
				if (docIsRTL && gb[1] >= pageGb[1])
				{
					gb[1] = pageGb[1] + leftPageMargin;
					gb[3] = pageGb[3] - rightPageMargin;
				}
				else
				{
					gb[1] = leftPageMargin;
					gb[3] = pageGb[3] - pageGb[1] - rightPageMargin;
				}
			}
			else
			{
				// Every side other than right-hand swaps the margins: the right margin sets the
				// left edge, and the left margin is subtracted from the page's right edge.
				gb[1] = rightPageMargin;
				gb[3] = pageGb[3] - leftPageMargin;
			}
		}

		public static Bounds AdjustLeftRightMargins(Bounds bounds, InDesign.Page page, bool docIsRtl)
		{
			InDesign.idPageSideOptions pageSide = page.Side;
			var leftPageMargin = page.MarginPreferences.IDLeft();
			var rightPageMargin = page.MarginPreferences.IDRight();
			// getting the page bounds might have side effects
			var pageBounds = page.GetBounds();
			return AdjustLeftRightMargins(bounds, pageBounds, leftPageMargin, rightPageMargin, pageSide, docIsRtl);
		}

		public static Bounds AdjustLeftRightMargins(Bounds bounds, Bounds pageBounds, double leftPageMargin,
			double rightPageMargin, InDesign.idPageSideOptions pageSide, bool docIsRtl)
		{
			if (pageSide == InDesign.idPageSideOptions.idRightHand)
			{
				if (docIsRtl && bounds.Left >= pageBounds.Left)
				{
					return bounds.WithLeft(pageBounds.Left + leftPageMargin)
						.WithRight(pageBounds.Right - rightPageMargin);
				}

				// pageBounds.Width takes the place of pageGb[3] - pageGb[1] in the array form.
				return bounds.WithLeft(leftPageMargin).WithRight(pageBounds.Width - rightPageMargin);
			}

			return bounds.WithLeft(rightPageMargin).WithRight(pageBounds.Right - leftPageMargin);
		}

		public static void AdjustGbLeftRightNoteFrameMargins(InDesign.Page pg, double[] gb, PADocPreferences docprefs, IDTextFrame tf)
		{
			if (!PAUtilities.NoteFrameIsNotPageWide(docprefs))
			{
				//note frame is page wide
				AdjustGbLeftRightMargins(pg, gb, docprefs.RTL);
			}
			else
			{
				//note frame is either inside or outside col
				AdjustGbInsideColOutsideColNoteFrameMargins(pg, gb, docprefs, tf);
			}

		}

		public static void AdjustGbInsideColOutsideColNoteFrameMargins(InDesign.Page pg, double[] gb, PADocPreferences docprefs, IDTextFrame tf)
		{
			// Only the first two body frames are read, so the page must have at least two;
			// ordering them by left edge identifies the left and right columns.
			var bodyFrames = IDUtilities.GetBodyFrames(pg);
			IDTextFrame leftColFrame;
			IDTextFrame rightColFrame;
			if (bodyFrames[0].IDGeometricBound(1) < bodyFrames[1].IDGeometricBound(1))
			{
				leftColFrame = bodyFrames[0];
				rightColFrame = bodyFrames[1];
			}
			else
			{
				leftColFrame = bodyFrames[1];
				rightColFrame = bodyFrames[0];
			}

			if (pg.Side == InDesign.idPageSideOptions.idLeftHand)
			{
				//on Left Hand Pages the inside column is the right one
				if (docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfInsideCol || docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfRightCol)
				{
					gb[1] = rightColFrame.IDGeometricBound(1);
					gb[3] = rightColFrame.IDGeometricBound(3);
				}
				else
				{
					gb[1] = leftColFrame.IDGeometricBound(1);
					gb[3] = leftColFrame.IDGeometricBound(3);
				}
				// Because of this early return, the RTL shift further down applies only to pages
				// that are not left-hand.
				return;
			}

			if (docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfInsideCol || docprefs.NoteFrameStyle == NoteFrameStylesEnum.NfLeftCol)
			{
				gb[1] = leftColFrame.IDGeometricBound(1); //left position is inside Col Left Position
				gb[3] = leftColFrame.IDGeometricBound(3); //right position is insideCol Right position
			}
			else
			{
				gb[1] = rightColFrame.IDGeometricBound(1);
				gb[3] = rightColFrame.IDGeometricBound(3);
			}

			//more logic for Facing Pages
			if (docprefs.RTL && tf != null)
			{
				var noteFramePageName = IDUtilities.MyParentPage(tf).Name;
				// When the note frame sits on a different page than pg, pg's left bound is added
				// to both edges, offsetting the column positions by that amount.
				if (noteFramePageName != pg.Name)
				{
					gb[1] = gb[1] + pg.IDBound(1);
					gb[3] = gb[3] + pg.IDBound(1);
				}
			}
		}

		public static void AdjustHeaderMargins(IDTextFrame headerFrame, bool rtl)
		{
			//Frame adjusted for left-right page Margins.
			var rectbounds = headerFrame.IDGeometricBounds();
			// The adjusted bounds start as a copy of the frame's current bounds, so top and bottom
			// keep their values.
			AdjustGbLeftRightMargins(headerFrame.ParentPage, rectbounds, rtl);
			// The bounds are written back only when an edge has moved beyond tolerance, so a
			// header that needs no change is never assigned.
			if (!MathUtilities.PrettyDarnClose(rectbounds[1], headerFrame.IDGeometricBound(1)) ||
				!MathUtilities.PrettyDarnClose(rectbounds[3], headerFrame.IDGeometricBound(3)))
			{
				try
				{
					headerFrame.GeometricBounds = rectbounds;
				}
				catch (COMException e)
				{

					// A locked frame is reported as an InvalidPADataException carrying the English
					// text and its localized form. Any other COM error is rethrown with its
					// original stack by the bare throw.
					if (e.ErrorCode == FRAME_LOCKED_ERROR)
					{
						throw new InvalidPADataException(
							"You cannot update the header while the frame is locked.",
							Localizer.Str("You cannot update the header while the frame is locked."));


					}

					throw;
				}
			}
		}

	}
}
