// Extension methods on the host's text objects that 011's callers use and no extension class of
// 008 or 011 holds (the ID* accessors of the other extension classes, in the same manner).
using System;
using System.Linq;
using InDesign;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	public static class IDTextExtensions
	{
		/// <summary>The paragraph's text without the hidden metadata entries it holds.</summary>
		public static string IDContentsWithoutMetadata(this Paragraph o)
		{
			string contents = o.IDContents();
			foreach (var metadata in o.ExtractTextMetadata(new BreakingChanges()))
				contents = contents.Replace(metadata.FullContents, "").Replace(metadata.Contents, "");
			return contents;
		}

		/// <summary>The leading in points: the set value, or for auto leading the point size times the auto leading percentage.</summary>
		private static double ActualLeading(object leading, double pointSize, double autoLeading) =>
			leading is double d ? d : leading is int i ? i : pointSize * autoLeading / 100;

		public static double IDActualLeading(this Paragraph o) => ActualLeading(o.Leading, Convert.ToDouble(o.PointSize), o.AutoLeading);
		public static double IDActualLeading(this ParagraphStyle o) => ActualLeading(o.Leading, o.PointSize, o.AutoLeading);
		public static double IDActualLeading(this Line o) => ActualLeading((object)o.Leading, Convert.ToDouble(o.PointSize), o.AutoLeading);
		public static double IDCalculatedLeading(this Line o) => IDActualLeading(o);

		public static void IDSetFrameType(this StoryPreference o, int frameType) => IDO.SetFrameType(o, frameType);
		public static void IDSetStoryOrientation(this StoryPreference o, idHorizontalOrVertical orientation) => IDO.SetStoryOrientation(o, orientation);

		/// <summary>Facing pages: the left margin is the inside one, the right margin the outside one.</summary>
		public static double IDInside(this MarginPreference o) => Convert.ToDouble(o.Left);
		public static double IDOutside(this MarginPreference o) => Convert.ToDouble(o.Right);

		/// <summary>The paragraph the insertion point is in.</summary>
		public static Paragraph IDTopParagraph(this InsertionPoint o) => o.Paragraphs.IDFirst();

		/// <summary>The character's contents, "" when they cannot be read.</summary>
		public static string IDSafeContents(this Character o)
		{
			try
			{
				return o.Contents?.ToString() ?? "";
			}
			catch (Exception)
			{
				return "";
			}
		}

		/// <summary>True for the object replacement character that anchors a page item in the text.</summary>
		public static bool IsAnchor(this Character o) => o.IDSafeContents() == "\uFFFC";

		/// <summary>The insertion point's position: its horizontal offset and baseline.</summary>
		public static Point Location(this InsertionPoint o) => new Point(Convert.ToDouble(o.HorizontalOffset), Convert.ToDouble(o.Baseline));

		public static LibraryPanel IDAssociatedPanel(this Library o) => (LibraryPanel)o.AssociatedPanel;
	}
}
