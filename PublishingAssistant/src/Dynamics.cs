/*
 * Converts loosely typed dynamic values into specific InDesign types. Each helper in class d
 * passes its argument to Unwrap and casts the result to one named InDesign type, so callers regain
 * static typing after working through dynamic access.
 */
namespace PublishingAssistant
{
	public static partial class d
	{
		/// <summary>
		/// The cast is checked at run time, so if Unwrap returns something that is not a
		/// MatchCharacterStylePreference, the call throws instead of returning a value.
		/// </summary>
		public static InDesign.MatchCharacterStylePreference mc26e(dynamic o) { return (InDesign.MatchCharacterStylePreference)Unwrap(o); }
		public static InDesign.MatchParagraphStylePreference mp26e(dynamic o) { return (InDesign.MatchParagraphStylePreference)Unwrap(o); }
		public static InDesign.NestedGrepStyle n13e(dynamic o) { return (InDesign.NestedGrepStyle)Unwrap(o); }
		public static InDesign.NestedGrepStyles n14s(dynamic o) { return (InDesign.NestedGrepStyles)Unwrap(o); }
		public static InDesign.Note n2e(dynamic o) { return (InDesign.Note)Unwrap(o); }
		public static InDesign.Objects o5s(dynamic o) { return (InDesign.Objects)Unwrap(o); }
		public static InDesign.ObjectStyle o9e(dynamic o) { return (InDesign.ObjectStyle)Unwrap(o); }
		public static InDesign.ObjectStyles o10s(dynamic o) { return (InDesign.ObjectStyles)Unwrap(o); }
		public static InDesign.Page p2e(dynamic o) { return (InDesign.Page)Unwrap(o); }
		/// <summary>
		/// Single-item and collection helpers come in pairs, such as p2e for one Page and p3s for
		/// the Pages collection.
		/// </summary>
		public static InDesign.Pages p3s(dynamic o) { return (InDesign.Pages)Unwrap(o); }
		public static InDesign.PageItems p7s(dynamic o) { return (InDesign.PageItems)Unwrap(o); }
		public static InDesign.Panel p3l(dynamic o) { return (InDesign.Panel)Unwrap(o); }
		public static InDesign.Panels p4s(dynamic o) { return (InDesign.Panels)Unwrap(o); }
		public static InDesign.Paragraph p7h(dynamic o) { return (InDesign.Paragraph)Unwrap(o); }
	} // end of static class d
} // end of namespace PublishingAssistant
