/*
 * Converts loosely typed objects into specific InDesign scripting types: each helper passes its
 * argument through Unwrap and casts the result to one target type. The helpers share no state, so
 * callers may use them in any order.
 */
namespace PublishingAssistant
{
    public static partial class d
    {
        public static InDesign.GraphicLine AsGraphicLine(object o)
        {
            // Casting to dynamic means the Unwrap overload is chosen at run time from the
            // argument's actual type. The cast to GraphicLine is also checked only then, so a
            // mismatched object fails when the call runs, not at compile time.
            return (InDesign.GraphicLine)Unwrap((dynamic)o);
        }
        public static InDesign.GridPreference AsGridPreference(object o)
        {
            return (InDesign.GridPreference)Unwrap((dynamic)o);
        }
        public static InDesign.Group AsGroup(object o)
        {
            return (InDesign.Group)Unwrap((dynamic)o);
        }
        public static InDesign.Groups AsGroups(object o)
        {
            return (InDesign.Groups)Unwrap((dynamic)o);
        }
        public static InDesign.HiddenText AsHiddenText(object o)
        {
            return (InDesign.HiddenText)Unwrap((dynamic)o);
        }
        public static InDesign.HiddenTexts AsHiddenTexts(object o)
        {
            return (InDesign.HiddenTexts)Unwrap((dynamic)o);
        }
        public static InDesign.Image AsImage(object o)
        {
            return (InDesign.Image)Unwrap((dynamic)o);
        }
        public static InDesign.Images AsImages(object o)
        {
            return (InDesign.Images)Unwrap((dynamic)o);
        }
        public static InDesign.ImportedPage AsImportedPage(object o)
        {
            return (InDesign.ImportedPage)Unwrap((dynamic)o);
        }
        public static InDesign.InsertionPoint AsInsertionPoint(object o)
        {
            return (InDesign.InsertionPoint)Unwrap((dynamic)o);
        }
        public static InDesign.InsertionPoints AsInsertionPoints(object o)
        {
            return (InDesign.InsertionPoints)Unwrap((dynamic)o);
        }
        public static InDesign.JPEGExportPreference AsJPEGExportPreference(object o)
        {
            return (InDesign.JPEGExportPreference)Unwrap((dynamic)o);
        }
        public static InDesign.KinsokuTable AsKinsokuTable(object o)
        {
            return (InDesign.KinsokuTable)Unwrap((dynamic)o);
        }
        /// <summary>
        /// Collection types such as KinsokuTables get their own helper beside the single-item
        /// KinsokuTable, because the two casts target different types.
        /// </summary>
        public static InDesign.KinsokuTables AsKinsokuTables(object o)
        {
            return (InDesign.KinsokuTables)Unwrap((dynamic)o);
        }
    }
}
