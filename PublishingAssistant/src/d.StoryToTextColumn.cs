#pragma warning disable 1591

namespace PublishingAssistant
{
    public static partial class d
    {
        /// <summary>
        /// Because o is dynamic, the call to Unwrap binds at run time and yields dynamic, so the
        /// cast is checked only when it runs. A value of another type fails there, not at compile
        /// time, and the same holds for each method below.
        /// </summary>
        public static global::InDesign.Story s3y(dynamic o)
        {
            return ((global::InDesign.Story)(Unwrap(o)));
        }
        
        public static global::InDesign.Stories s5s(dynamic o)
        {
            return ((global::InDesign.Stories)(Unwrap(o)));
        }
        
        public static global::InDesign.StrokeStyle s9e(dynamic o)
        {
            return ((global::InDesign.StrokeStyle)(Unwrap(o)));
        }
        
        public static global::InDesign.StrokeStyles s10s(dynamic o)
        {
            return ((global::InDesign.StrokeStyles)(Unwrap(o)));
        }
        
        public static global::InDesign.Swatch s4h(dynamic o)
        {
            return ((global::InDesign.Swatch)(Unwrap(o)));
        }
        
        public static global::InDesign.Swatches s6s(dynamic o)
        {
            return ((global::InDesign.Swatches)(Unwrap(o)));
        }
        
        /// <summary>
        /// Most types come paired with their collection, such as Table with Tables.
        /// </summary>
        public static global::InDesign.Table t3e(dynamic o)
        {
            return ((global::InDesign.Table)(Unwrap(o)));
        }
        
        public static global::InDesign.Tables t4s(dynamic o)
        {
            return ((global::InDesign.Tables)(Unwrap(o)));
        }
        
        public static global::InDesign.TabStop t5p(dynamic o)
        {
            return ((global::InDesign.TabStop)(Unwrap(o)));
        }
        
        public static global::InDesign.TableStyle t8e(dynamic o)
        {
            return ((global::InDesign.TableStyle)(Unwrap(o)));
        }
        
        public static global::InDesign.TabStops t6s(dynamic o)
        {
            return ((global::InDesign.TabStops)(Unwrap(o)));
        }
        
        public static global::InDesign.TaggedTextImportPreference t25e(dynamic o)
        {
            return ((global::InDesign.TaggedTextImportPreference)(Unwrap(o)));
        }
        
        public static global::InDesign.Text t2t(dynamic o)
        {
            return ((global::InDesign.Text)(Unwrap(o)));
        }
        
        public static global::InDesign.TextColumn t8n(dynamic o)
        {
            return ((global::InDesign.TextColumn)(Unwrap(o)));
        }
    }
}

#pragma warning restore 1591
