namespace PublishingAssistant
{
    /// <summary>
    /// Short helpers that unwrap a dynamic InDesign object and cast it to its typed interface
    /// </summary>
    public static partial class d
    {
        /// <summary>Casts to an InDesign LanguageWithVendors</summary>
        public static InDesign.LanguageWithVendors l17s(dynamic o)
        {
            // Because the argument is dynamic, the Unwrap call is bound at run time and the cast
            // is checked only then. An object that does not support the interface throws
            // InvalidCastException here rather than failing to compile.
            return (InDesign.LanguageWithVendors)Unwrap(o);
        }

        /// <summary>Casts to an InDesign Layer</summary>
        public static InDesign.Layer l3r(dynamic o)
        {
            // A null result from Unwrap casts to a null Layer without throwing, so callers must
            // check for null themselves.
            return (InDesign.Layer)Unwrap(o);
        }

        /// <summary>Casts to InDesign Layers</summary>
        public static InDesign.Layers l4s(dynamic o)
        {
            // The collection and the single item are separate interfaces, so a Layer passed here
            // fails the cast, and Layers fails in l3r.
            return (InDesign.Layers)Unwrap(o);
        }

        /// <summary>Casts to an InDesign LayoutWindow</summary>
        public static InDesign.LayoutWindow l10w(dynamic o)
        {
            return (InDesign.LayoutWindow)Unwrap(o);
        }

        /// <summary>Casts to an InDesign Library</summary>
        public static InDesign.Library l5y(dynamic o)
        {
            return (InDesign.Library)Unwrap(o);
        }

        /// <summary>Casts to InDesign Libraries</summary>
        public static InDesign.Libraries l7s(dynamic o)
        {
            return (InDesign.Libraries)Unwrap(o);
        }

        /// <summary>Casts to an InDesign LibraryPanel</summary>
        public static InDesign.LibraryPanel l10l(dynamic o)
        {
            return (InDesign.LibraryPanel)Unwrap(o);
        }

        /// <summary>Casts to an InDesign Line</summary>
        public static InDesign.Line l2e(dynamic o)
        {
            return (InDesign.Line)Unwrap(o);
        }

        /// <summary>Casts to InDesign Lines</summary>
        public static InDesign.Lines l2es(dynamic o)
        {
            // This is the collection form, distinct from l2e, so the two must not be swapped.
            return (InDesign.Lines)Unwrap(o);
        }

        /// <summary>Casts to an InDesign Link</summary>
        public static InDesign.Link l2k(dynamic o)
        {
            return (InDesign.Link)Unwrap(o);
        }

        /// <summary>Casts to InDesign Links</summary>
        public static InDesign.Links l2ks(dynamic o)
        {
            // This is the collection form, distinct from l2k, so the two must not be swapped.
            return (InDesign.Links)Unwrap(o);
        }

        /// <summary>Casts to an InDesign MarginPreference</summary>
        public static InDesign.MarginPreference m14e(dynamic o)
        {
            return (InDesign.MarginPreference)Unwrap(o);
        }

        /// <summary>Casts to an InDesign MasterSpread</summary>
        public static InDesign.MasterSpread m10d(dynamic o)
        {
            return (InDesign.MasterSpread)Unwrap(o);
        }

        /// <summary>Casts to InDesign MasterSpreads</summary>
        public static InDesign.MasterSpreads m11s(dynamic o)
        {
            return (InDesign.MasterSpreads)Unwrap(o);
        }
    }
}
