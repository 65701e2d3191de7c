/*
 * Converts a dynamic value to a typed InDesign interop object by passing it to Unwrap and casting
 * the result to the requested type. Each method works alone, with no shared state or required call
 * order.
 */
namespace PublishingAssistant {
    public static partial class d {
        /// <summary>
        /// The JetBrains annotation marks these members as used even with no visible callers, so
        /// code analysis does not flag them as unused.
        /// </summary>
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.TextStyleRanges ToTextStyleRanges(dynamic o) {
            // Because o is dynamic, the Unwrap call is bound at runtime, and the cast is checked
            // then too; a result of another type makes it throw.
            return (global::InDesign.TextStyleRanges)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.TextVariable ToTextVariable(dynamic o) {
            return (global::InDesign.TextVariable)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.TextVariables ToTextVariables(dynamic o) {
            return (global::InDesign.TextVariables)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.TextWrapPreference ToTextWrapPreference(dynamic o) {
            return (global::InDesign.TextWrapPreference)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.ViewPreference ToViewPreference(dynamic o) {
            return (global::InDesign.ViewPreference)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Tints ToTints(dynamic o) {
            return (global::InDesign.Tints)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Windows ToWindows(dynamic o) {
            return (global::InDesign.Windows)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Word ToWord(dynamic o) {
            // Word and Words are separate conversions: the single item type and the collection
            // type are not interchangeable in these casts.
            return (global::InDesign.Word)Unwrap(o);
        }
        [JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Words ToWords(dynamic o) {
            return (global::InDesign.Words)Unwrap(o);
        }
    }
}
