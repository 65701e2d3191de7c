/*
 * Turns loosely typed objects into typed InDesign text, frame, style, variable, wrap and view
 * references. Each method passes its argument to Unwrap through a dynamic call, so the Unwrap
 * overload is picked at run time from the argument's actual type. It then casts the result, which
 * throws if the result is not the requested type.
 */
namespace PublishingAssistant
{
    public static partial class d
    {
        public static InDesign.TextColumns t9s(object o) => (InDesign.TextColumns)(Unwrap((dynamic)o));
        public static InDesign.TextDefault t9t(object o) => (InDesign.TextDefault)(Unwrap((dynamic)o));
        /// <summary>
        /// An IDTextFrame is first swapped for its backing text frame, and the method recurses so
        /// that nested wrappers are peeled one layer per call.
        /// </summary>
        public static InDesign.TextFrame t7e(object o)
        {
            // The as operator yields null for any other type and for null input, and those cases
            // take the general path below.
            IDTextFrame idTextFrame = o as IDTextFrame;
            if (idTextFrame != null) return t7e(idTextFrame.GetBackingTextFrame());

            return ((InDesign.TextFrame)(Unwrap((dynamic)o)));
        }
        public static InDesign.TextFramePreference t17e(object o) => (InDesign.TextFramePreference)(Unwrap((dynamic)o));
        public static InDesign.TextFrames t8s(object o) => (InDesign.TextFrames)(Unwrap((dynamic)o));
        public static InDesign.TextPath t6h(object o) => (InDesign.TextPath)(Unwrap((dynamic)o));
        public static InDesign.TextPaths t7s(object o) => (InDesign.TextPaths)(Unwrap((dynamic)o));
        public static InDesign.Texts te2s(object o) => (InDesign.Texts)(Unwrap((dynamic)o));
        public static InDesign.TextStyleRange t12e(object o) => (InDesign.TextStyleRange)(Unwrap((dynamic)o));
        public static InDesign.TextStyleRanges t13s(object o) => (InDesign.TextStyleRanges)(Unwrap((dynamic)o));
        public static InDesign.TextVariable t10e(object o) => (InDesign.TextVariable)(Unwrap((dynamic)o));
        public static InDesign.TextVariables t11s(object o) => (InDesign.TextVariables)(Unwrap((dynamic)o));
        public static InDesign.TextWrapPreference t16e(object o) => (InDesign.TextWrapPreference)(Unwrap((dynamic)o));
        public static InDesign.ViewPreference v12e(object o) => (InDesign.ViewPreference)(Unwrap((dynamic)o));
    }
}
