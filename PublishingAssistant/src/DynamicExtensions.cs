using InDesign;

namespace PublishingAssistant
{
    /// <summary>
    /// Methods to allow COM operations to be used in a dynamic, non-typesafe manner.
    /// </summary>
    public static partial class DynamicExtensions
    {
        /// <summary>
        /// Same pattern for every helper: only the explicit cast fixes the static type.
        /// </summary>
        public static InDesign.Tints ToTints(object o)
        {
            // Unwrap is bound at run time, so an object without an Unwrap member throws a binder
            // exception here; a result of another type fails the cast with InvalidCastException.
            return (InDesign.Tints)((dynamic)o).Unwrap();
        }
        public static InDesign.Windows ToWindows(object o)
        {
            return (InDesign.Windows)((dynamic)o).Unwrap();
        }
        public static InDesign.Word ToWord(object o)
        {
            return (InDesign.Word)((dynamic)o).Unwrap();
        }
        public static InDesign.Words ToWords(object o)
        {
            return (InDesign.Words)((dynamic)o).Unwrap();
        }
    }
}
