namespace PublishingAssistant {
    using JetBrains.Annotations;
    using System.Runtime.CompilerServices;
    using InDesign;
    
    
    /// <summary>
    /// This class is used to convert wrapped objects into their corresponding InDesign types.
    /// </summary>
    internal static partial class InDesignTypeConversions {
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TabStops"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TabStops t6s(dynamic o) {
            return (TabStops)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TaggedTextImportPreference"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TaggedTextImportPreference t25e(dynamic o) {
            return (TaggedTextImportPreference)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.Text"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static Text t2t(dynamic o) {
            return (Text)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextColumn"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextColumn t8n(dynamic o) {
            return (TextColumn)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextColumns"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextColumns t9s(dynamic o) {
            return (TextColumns)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextDefault"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextDefault t9t(dynamic o) {
            return (TextDefault)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextFrame"/></c>, possibly
        /// by unwrapping the object into that type.
        /// 
        /// It has special case handling for <c><see cref="IDTextFrame"/></c>, unwrapping
        /// those types differently than in normal ways.
        /// </summary>
        [UsedImplicitly]
        public static TextFrame t7e(dynamic o) {
            var asIdTextFrame = o as IDTextFrame;
            if (asIdTextFrame != null) return t7e(asIdTextFrame.GetBackingTextFrame());
            
            return (TextFrame)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextFramePreference"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextFramePreference t17e(dynamic o) {
            return (TextFramePreference)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextFrames"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextFrames t8s(dynamic o) {
            return (TextFrames)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextPath"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextPath t6h(dynamic o) {
            return (TextPath)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextPaths"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextPaths t7s(dynamic o) {
            return (TextPaths)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.Texts"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static Texts te2s(dynamic o) {
            return (Texts)Unwrap(o);
        }
        
        /// <summary>
        /// This method converts the object <paramref name="o"/> into an
        /// object of type <c><see cref="InDesign.TextStyleRange"/></c>, possibly
        /// by unwrapping the object into that type.
        /// </summary>
        [UsedImplicitly]
        public static TextStyleRange t12e(dynamic o) {
            return (TextStyleRange)Unwrap(o);
        }
    }
}
