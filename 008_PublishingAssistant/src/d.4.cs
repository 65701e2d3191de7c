/*
 * Converts loosely typed objects into specific InDesign object-model types, with one static method
 * per type, each passing its argument through Unwrap and casting the result. Because the argument
 * is cast to dynamic, which Unwrap overload runs is chosen at run time from the object's actual
 * type, not its static object type.
 */
using System.Diagnostics.CodeAnalysis;
using InDesign;
using JetBrains.Annotations;

namespace PublishingAssistant
{
	// ReSharper disable once InconsistentNaming
	[SuppressMessage("ReSharper", "InconsistentNaming")]
	internal static partial class d
	{
		/// <summary>
		/// UsedImplicitly keeps JetBrains analysis from flagging these converters as unused.
		/// </summary>
		[UsedImplicitly]
		public static Rectangles r8s(object o)
		{
			// The cast of the dynamic result is also bound at run time, so a result that is not a
			// Rectangles fails only when called.
			return (Rectangles)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Row row(object o)
		{
			return (Row)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Rows r2s(object o)
		{
			return (Rows)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Spread s4d(object o)
		{
			return (Spread)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Story s3y(object o)
		{
			return (Story)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Stories s5s(object o)
		{
			return (Stories)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static StrokeStyle s9e(object o)
		{
			return (StrokeStyle)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static StrokeStyles s10s(object o)
		{
			return (StrokeStyles)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Swatch s4h(object o)
		{
			return (Swatch)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Swatches s6s(object o)
		{
			return (Swatches)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Table t3e(object o)
		{
			return (Table)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static Tables t4s(object o)
		{
			return (Tables)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static TabStop t5p(object o)
		{
			return (TabStop)Unwrap((dynamic)o);
		}

		[UsedImplicitly]
		public static TableStyle t8e(object o)
		{
			return (TableStyle)Unwrap((dynamic)o);
		}
	}
}
