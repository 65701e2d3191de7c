/*
 * Gives callers typed InDesign objects from dynamic values: each method passes its argument
 * through Unwrap and casts the result to one fixed type. The methods share no state and can be
 * called in any order.
 */
using InDesign;
using JetBrains.Annotations;

namespace PublishingAssistant
{
	internal static partial class d
	{
		/// <summary>
		/// UsedImplicitly stops JetBrains analysis from flagging these methods as unused when it
		/// sees no caller.
		/// </summary>
		[UsedImplicitly]
		public static Panels p4s(dynamic o)
		{
			// Since o is dynamic, the Unwrap call binds at run time, and a result of the wrong
			// type makes the cast throw then, not at compile time.
			return (Panels)Unwrap(o);
		}
		[UsedImplicitly]
		public static Panel p3l(dynamic o)
		{
			return (Panel)Unwrap(o);
		}
		[UsedImplicitly]
		public static Paragraph p7h(dynamic o)
		{
			return (Paragraph)Unwrap(o);
		}
		[UsedImplicitly]
		public static Paragraphs p8s(dynamic o)
		{
			return (Paragraphs)Unwrap(o);
		}
		[UsedImplicitly]
		public static ParagraphStyle p12e(dynamic o)
		{
			return (ParagraphStyle)Unwrap(o);
		}
		[UsedImplicitly]
		public static ParagraphStyles p13s(dynamic o)
		{
			return (ParagraphStyles)Unwrap(o);
		}
		[UsedImplicitly]
		public static PDF pdf(dynamic o)
		{
			return (PDF)Unwrap(o);
		}
		[UsedImplicitly]
		public static PDFPlacePreference p16e(dynamic o)
		{
			return (PDFPlacePreference)Unwrap(o);
		}
		[UsedImplicitly]
		public static PDFExportPreference p17e(dynamic o)
		{
			return (PDFExportPreference)Unwrap(o);
		}
		[UsedImplicitly]
		public static Polygon p5n(dynamic o)
		{
			return (Polygon)Unwrap(o);
		}
		[UsedImplicitly]
		public static Polygons p6s(dynamic o)
		{
			return (Polygons)Unwrap(o);
		}
		[UsedImplicitly]
		public static Preferences p9s(dynamic o)
		{
			return (Preferences)Unwrap(o);
		}
		[UsedImplicitly]
		public static Rectangle r7e(dynamic o)
		{
			return (Rectangle)Unwrap(o);
		}
	}
}
