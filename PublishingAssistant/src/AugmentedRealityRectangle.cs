/*
 * Holds one rectangle's bounds and turns it into a JSON object for the augmented-reality output.
 * Page size and the anchor and colour counters are static and shared by all instances. NewPage
 * must therefore be called for each page before its rectangles are saved, and SaveRectangle must
 * be called in output order because it advances the counters.
 */
using System;
using Newtonsoft.Json.Linq;

namespace PublishingAssistant
{
	public class AugmentedRealityRectangle
	{
		readonly double left;
		readonly double right;
		readonly double top;
		readonly double bottom;
		readonly double fontSize;
		private static double pageWidth;
		private static double pageHeight;
		private static int anchorIndex = 0;
		readonly bool first;
		private static readonly string[] colors = {"blue", "blue", "blue", "blue", "blue", 
			                                 "blue", "blue", "blue", "blue", "blue", 
			                                 "blue", "blue", "blue", "blue" };
		private static int colorIndex = 0;
		private string book;

		public AugmentedRealityRectangle(double left, double right, double top, double bottom, double fontSize, bool first, string book)
		{
			this.left = left;
			this.right = right;
			this.top = top;
			this.bottom = bottom;
			this.fontSize = fontSize;
			this.first = first;
			this.book = book;
		}

		public static void NewPage(double pageWidthValue, double pageHeightValue)
		{
			anchorIndex = 0;
			colorIndex = 0;
			pageWidth = pageWidthValue;
			pageHeight = pageHeightValue;
		}


		public JObject SaveRectangle()
		{
			var jRect = new JObject();
			var halfFontSize = fontSize/2;
			// Offsets are taken from the page centre with y pointing up, padded by half the font
			// size and divided by page height. For example, left 50, page width 400, page height
			// 600 and font size 4 give x = (50-200-2)/600 = -0.25333.
			jRect["x"] = Math.Round((left - pageWidth/2 - halfFontSize)/pageHeight, 5);
			jRect["y"] = Math.Round((pageHeight/2 - top + halfFontSize)/pageHeight, 5);
			if (first)
			{
				// Only first rectangles advance the anchor, so a continuation rectangle shares the
				// anchor of the rectangle before it.
				++anchorIndex;
				colorIndex = (colorIndex + 1) % colors.Length;
			}

			var root = new JObject();
			root["book"] = book;
			// Placeholders that EndSection in AugmentedReality later replaces with the section's
			// range.
			root["startChapter"] = "0";
			root["endChapter"] = "0";
			root["startVerse"] = "0";
			root["endVerse"] = "0";
			root["anchor"] = anchorIndex;
			root["showanchor"] = first;
			// Sizes are scaled by 4 and widened by one font size, half on each side, matching the
			// offset's padding.
			root["width"] = Math.Round((right - left) * 4 + halfFontSize*2, 1);
			root["height"] = Math.Round((bottom - top) * 4 + halfFontSize*2, 1);
			// After NewPage the index starts at 0, and it wraps back to the start at the end
			// of the array.
			root["color"] = colors[colorIndex];
			root["offset"] = jRect;
			return root;
		}
	}
}
