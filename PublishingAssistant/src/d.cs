// ReSharper disable InconsistentNaming
#pragma warning disable 1591
// ReSharper disable MemberCanBeMadeStatic.Global

using System.Runtime.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;
namespace PublishingAssistant
{
    public static partial class d
    {
        /// <summary>
        /// Each method turns an untyped object into one InDesign type by passing it to Unwrap as
        /// dynamic and casting the result. Because the argument is dynamic, the Unwrap overload is
        /// picked at runtime from o's actual type, not its static object type. None of the methods
        /// share state, so they can be called in any order.
        /// </summary>
        public static /*unwrapped*/ InDesign.Documents d7s(object o) {
            return (InDesign.Documents)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.DocumentPreference d16e(object o) {
            // The cast from the dynamic result is also bound at runtime, so a value of the wrong
            // type fails at this call rather than later where it is used.
            return (InDesign.DocumentPreference)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.DocumentPreset d12t(object o) {
            return (InDesign.DocumentPreset)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.DocumentPresets d13s(object o) {
            return (InDesign.DocumentPresets)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.EPS eps(object o) {
            return (InDesign.EPS)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Event e3t(object o) {
            return (InDesign.Event)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Events e4s(object o) {
            // Returns the collection type; e3t returns the single Event.
            return (InDesign.Events)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.EventListener e11r(object o) {
            return (InDesign.EventListener)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.EventListeners e12s(object o) {
            return (InDesign.EventListeners)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.FindChangeTextOption f18n(object o) {
            return (InDesign.FindChangeTextOption)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Font f2t(object o) {
            return (InDesign.Font)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Fonts f3s(object o) {
            // Returns the collection type; f2t returns the single Font.
            return (InDesign.Fonts)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Graphic g5c(object o) {
            return (InDesign.Graphic)Unwrap((dynamic)o);
        }
        public static /*unwrapped*/ InDesign.Graphics g6s(object o) {
            // Returns the collection type; g5c returns the single Graphic.
            return (InDesign.Graphics)Unwrap((dynamic)o);
        }
    }
}
#pragma warning restore 1591
// ReSharper restore InconsistentNaming
