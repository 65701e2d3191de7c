/*
 * Converts objects of unknown static type into typed InDesign objects, one method per target type,
 * each passing its argument to Unwrap and casting the result. Because the argument is cast to
 * dynamic, the Unwrap overload is chosen at runtime from the object's actual type, and the cast to
 * the target type is also resolved at runtime.
 */
namespace PublishingAssistant
{
    using JetBrains.Annotations;
    
    
    public static partial class d
    {
        
        /// <summary>
        /// UsedImplicitly tells JetBrains analyzers that the member is reached without a visible
        /// static reference, so it is not reported as unused; every converter here carries it for
        /// that reason.
        /// </summary>
        [UsedImplicitly()]
        public static global::InDesign.GraphicLine ToGraphicLine(object o)
        {
            // With dynamic binding, if Unwrap returns something not convertible to GraphicLine,
            // the failure is a runtime exception at this line rather than a compile error. Each
            // method below follows this pattern with only the target type changed.
            return (global::InDesign.GraphicLine)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.GridPreference ToGridPreference(object o)
        {
            return (global::InDesign.GridPreference)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.Group ToGroup(object o)
        {
            return (global::InDesign.Group)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.Groups ToGroups(object o)
        {
            return (global::InDesign.Groups)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.HiddenText ToHiddenText(object o)
        {
            return (global::InDesign.HiddenText)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.HiddenTexts ToHiddenTexts(object o)
        {
            return (global::InDesign.HiddenTexts)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.Image ToImage(object o)
        {
            return (global::InDesign.Image)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.Images ToImages(object o)
        {
            return (global::InDesign.Images)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.ImportedPage ToImportedPage(object o)
        {
            return (global::InDesign.ImportedPage)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.InsertionPoint ToInsertionPoint(object o)
        {
            return (global::InDesign.InsertionPoint)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.InsertionPoints ToInsertionPoints(object o)
        {
            return (global::InDesign.InsertionPoints)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.JPEGExportPreference ToJPEGExportPreference(object o)
        {
            return (global::InDesign.JPEGExportPreference)Unwrap((dynamic)o);
        }
        
        [UsedImplicitly()]
        public static global::InDesign.KinsokuTable ToKinsokuTable(object o)
        {
            // A converter for another type repeats this body, with that type in both the return
            // type and the cast.
            return (global::InDesign.KinsokuTable)Unwrap((dynamic)o);
        }
    }
}
