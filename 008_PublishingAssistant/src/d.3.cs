/*
 * Converts a dynamically typed value into a statically typed InDesign object model type. Each
 * method passes its argument to the shared Unwrap helper and casts the result to one fixed
 * InDesign type, covering master spreads, style preferences, nested GREP styles, notes, object
 * styles, pages and page items. Callers can then move from late-bound dynamic access to
 * compile-time member checking.
 */
using JetBrains.Annotations;

namespace PublishingAssistant
{
    internal static partial class d
    {
        /// <summary>
        /// UsedImplicitly keeps JetBrains code inspection from flagging these methods as unused
        /// when no direct reference to them is visible.
        /// </summary>
        [UsedImplicitly]
        public static InDesign.MasterSpread m10d(dynamic o)
        {
            // The explicit cast fails at run time if Unwrap yields an object of another type, so a
            // mismatch surfaces here rather than at later member access.
            return (InDesign.MasterSpread)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.MasterSpreads m11s(dynamic o)
        {
            return (InDesign.MasterSpreads)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.MatchCharacterStylePreference mc26e(dynamic o)
        {
            return (InDesign.MatchCharacterStylePreference)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.MatchParagraphStylePreference mp26e(dynamic o)
        {
            return (InDesign.MatchParagraphStylePreference)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.NestedGrepStyle n13e(dynamic o)
        {
            return (InDesign.NestedGrepStyle)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.NestedGrepStyles n14s(dynamic o)
        {
            return (InDesign.NestedGrepStyles)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.Note n2e(dynamic o)
        {
            return (InDesign.Note)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.Objects o5s(dynamic o)
        {
            return (InDesign.Objects)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.ObjectStyle o9e(dynamic o)
        {
            return (InDesign.ObjectStyle)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.ObjectStyles o10s(dynamic o)
        {
            return (InDesign.ObjectStyles)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.Page p2e(dynamic o)
        {
            return (InDesign.Page)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.Pages p3s(dynamic o)
        {
            return (InDesign.Pages)Unwrap(o);
        }

        [UsedImplicitly]
        public static InDesign.PageItems p7s(dynamic o)
        {
            return (InDesign.PageItems)Unwrap(o);
        }
    }
}
