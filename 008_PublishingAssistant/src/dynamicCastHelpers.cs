/*
 * Converts loosely typed dynamic values into specific InDesign object types. Each method hands its
 * argument to the shared Unwrap helper and casts the result to one fixed type.
 */
using JetBrains.Annotations;
using InDesign;

namespace PublishingAssistant {
	internal static partial class dynamicCastHelpers
	{
		/// <summary>
		/// UsedImplicitly keeps JetBrains tooling from flagging this method as unused when no code
		/// calls it directly.
		/// </summary>
		[UsedImplicitly]
		public static KinsokuTables k11s(dynamic o)
		{
			// Because o is dynamic, the Unwrap call and the cast are bound at run time, so a value
			// of the wrong type fails only when this runs.
			return (KinsokuTables)Unwrap(o);
		}
		[UsedImplicitly]
		public static LanguageWithVendors l17s(dynamic o)
		{
			return (LanguageWithVendors)Unwrap(o);
		}
		[UsedImplicitly]
		public static Layer l3r(dynamic o)
		{
			return (Layer)Unwrap(o);
		}
		[UsedImplicitly]
		public static Layers l4s(dynamic o)
		{
			return (Layers)Unwrap(o);
		}
		[UsedImplicitly]
		public static LayoutWindow l10w(dynamic o)
		{
			return (LayoutWindow)Unwrap(o);
		}
		[UsedImplicitly]
		public static Library l5y(dynamic o)
		{
			return (Library)Unwrap(o);
		}
		[UsedImplicitly]
		public static Libraries l7s(dynamic o)
		{
			return (Libraries)Unwrap(o);
		}
		[UsedImplicitly]
		public static LibraryPanel l10l(dynamic o)
		{
			return (LibraryPanel)Unwrap(o);
		}
		[UsedImplicitly]
		public static Line l2e(dynamic o)
		{
			return (Line)Unwrap(o);
		}
		[UsedImplicitly]
		public static Lines l2es(dynamic o)
		{
			return (Lines)Unwrap(o);
		}
		[UsedImplicitly]
		public static Link l2k(dynamic o)
		{
			return (Link)Unwrap(o);
		}
		[UsedImplicitly]
		public static Links l2ks(dynamic o)
		{
			return (Links)Unwrap(o);
		}
		[UsedImplicitly]
		public static MarginPreference m14e(dynamic o)
		{
			// If Unwrap returns null, the cast yields null rather than throwing.
			return (MarginPreference)Unwrap(o);
		}
	}
}
