/*
 * Converts a loosely typed object into one InDesign scripting type per method, covering types from
 * Paragraphs through Spread. Each method passes its argument to Unwrap as dynamic, so the Unwrap
 * overload is picked at run time from the object's actual type, and then converts the result to
 * the method's return type.
 */
using InDesign;

namespace PublishingAssistant
{
    public static partial class d
    {
        public static Paragraphs p8s(object o)
        {
            // Because the argument is dynamic, both the call to Unwrap and the conversion to
            // Paragraphs are bound at run time, so a result of the wrong type throws when the
            // method runs rather than failing to compile.
            return (Paragraphs)Unwrap((dynamic)o);
        }

        public static ParagraphStyle p12e(object o)
        {
            return (ParagraphStyle)Unwrap((dynamic)o);
        }

        public static ParagraphStyles p13s(object o)
        {
            return (ParagraphStyles)Unwrap((dynamic)o);
        }

        public static PDF pdf(object o)
        {
            return (PDF)Unwrap((dynamic)o);
        }

        public static PDFPlacePreference p16e(object o)
        {
            return (PDFPlacePreference)Unwrap((dynamic)o);
        }

        public static PDFExportPreference p17e(object o)
        {
            return (PDFExportPreference)Unwrap((dynamic)o);
        }

        public static Polygon p5n(object o)
        {
            return (Polygon)Unwrap((dynamic)o);
        }

        public static Polygons p6s(object o)
        {
            return (Polygons)Unwrap((dynamic)o);
        }

        public static Preferences p9s(object o)
        {
            return (Preferences)Unwrap((dynamic)o);
        }

        /// <summary>
        /// The namespace prefix binds this Rectangle to the InDesign type even if another type
        /// named Rectangle is in scope.
        /// </summary>
        public static InDesign.Rectangle r7e(object o)
        {
            return (InDesign.Rectangle)Unwrap((dynamic)o);
        }

        public static Rectangles r8s(object o)
        {
            return (Rectangles)Unwrap((dynamic)o);
        }

        public static Row row(object o)
        {
            return (Row)Unwrap((dynamic)o);
        }

        public static Rows r2s(object o)
        {
            return (Rows)Unwrap((dynamic)o);
        }

        public static Spread s4d(object o)
        {
            return (Spread)Unwrap((dynamic)o);
        }
    }
}
