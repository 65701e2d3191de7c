/*
 * Reads and writes sizing settings of InDesign object styles: the height and width in the
 * transform attribute options, and the fixed text column width in the text frame preferences.
 * Getters return null when the matching setting is disabled unless getIfDisabled is true, and the
 * Set... methods enable the setting by default before writing and return the style for chaining.
 * The transform options object and its width and height are reached through IDO, and
 * GetEnableTransformAttributes and HasEnableTransformAttributes treat one specific COM error code
 * as the property being unavailable.
 */
using InDesign;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace PublishingAssistant.Extensions
{
    public static class IDObjectStyleExtensions
    {
        public static ParagraphStyle IDAppliedParagraphStyle(this ObjectStyle o) => (ParagraphStyle)o.AppliedParagraphStyle;

        public static string IDFillColorName(this ObjectStyle o) => ((object)o.FillColor).ColorName();

        public static InDesign.Document IDParent(this ObjectStyle o) => (InDesign.Document)o.Parent;

        /// <summary>
        /// Reading EnableTransformAttributes can throw a COMException; for the error code checked
        /// here the method returns false, and any other COM error is rethrown. DebuggerNonUserCode
        /// marks the method as not user code, so the debugger does not step into it.
        /// </summary>
        [DebuggerNonUserCode]
        public static bool GetEnableTransformAttributes(this ObjectStyle style)
        {
            try
            {
                return style.EnableTransformAttributes;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == -2147352573)
                    return false;
                throw;
            }
        }

        public static double? GetHeight(this ObjectStyle style, bool getIfDisabled = false)
        {
            // For example, with transform attributes disabled and getIfDisabled false, useHeight
            // is false and null is returned even when a height is stored.
            var useHeight = style.GetEnableTransformAttributes() || getIfDisabled;
            // Unlike GetWidth, the stored height is read before the enabled check is applied, so
            // the options object is queried in every case.
            var transformHeight = style.GetTransformAttrHeight();
            return transformHeight.HasValue && useHeight ? transformHeight : default;
        }

        public static double? GetTextColumnWidth(this ObjectStyle style, bool getIfDisabled = false)
        {
            // The fixed width counts only when fixed column width is on; with getIfDisabled true
            // the general-options flag is ignored, but UseFixedColumnWidth still has to be true.
            if ((style.EnableTextFrameGeneralOptions && style.TextFramePreferences.UseFixedColumnWidth) || getIfDisabled)
            {
                if (style.TextFramePreferences.UseFixedColumnWidth)
                    return (double)style.TextFramePreferences.TextColumnFixedWidth;
            }
            return default;
        }

        public static object GetTransformAttributeOptions(this ObjectStyle style) => IDO.GetTransformAttributeOptions(style);

        private static double? GetTransformAttrHeight(this ObjectStyle style)
        {
            var transformAttrOptions = style.GetTransformAttributeOptions();
            // A style without a transform options object yields null rather than an error.
            if (transformAttrOptions == null) return default;

            var result = IDO.GetTransformAttrHeight(transformAttrOptions);
            return result;
        }

        private static double? GetTransformAttrWidth(this ObjectStyle style)
        {
            var transformAttrOptions = style.GetTransformAttributeOptions();
            if (transformAttrOptions == null) return default;

            var result = IDO.GetTransformAttrWidth(transformAttrOptions);
            return result;
        }

        public static double? GetWidth(this ObjectStyle style, bool getIfDisabled = false)
        {
            var useWidth = style.GetEnableTransformAttributes() || getIfDisabled;
            if (!useWidth) return default;

            var transformWidth = style.GetTransformAttrWidth();
            return transformWidth;
        }

        public static bool HasWidth(this ObjectStyle style, bool getIfDisabled = false) => style.GetWidth(getIfDisabled) != null;

        /// <summary>
        /// Reports only whether the property can be read: true even when its value is false, and
        /// false for the handled COM error code.
        /// </summary>
        [DebuggerNonUserCode]
        public static bool HasEnableTransformAttributes(this ObjectStyle style)
        {
            try
            {
                var x = style.EnableTransformAttributes;
                return true;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == -2147352573)
                    return false;
                throw;
            }
        }

        public static bool HasTransformAttributeOptions(this ObjectStyle style) => style.GetTransformAttributeOptions() != null;

        public static bool HasTransformAttrHeight(this ObjectStyle style) => style.GetTransformAttrHeight() != null;

        public static bool HasTransformAttrWidth(this ObjectStyle style) => style.GetTransformAttrWidth() != null;

        public static ObjectStyle SetHeight(this ObjectStyle style, double heightInDocumentUnits, bool enableTransformAttributes = true)
        {
            // By default transform attributes are turned on first, so GetHeight then reports the
            // written value without needing getIfDisabled.
            if (enableTransformAttributes)
                style.EnableTransformAttributes = true;

            // Held as dynamic, so the call to IDO.SetTransformAttrHeight is bound at runtime.
            dynamic transformAttributeOptions = style.GetTransformAttributeOptions();
            IDO.SetTransformAttrHeight(transformAttributeOptions, heightInDocumentUnits);

            return style;
        }

        public static ObjectStyle SetTextColumnWidth(this ObjectStyle style, double widthInDocumentUnits, bool enableTextFrameGeneralOptions = true)
        {
            if (enableTextFrameGeneralOptions)
                style.EnableTextFrameGeneralOptions = true;

            // Fixed column width is switched on whatever enableTextFrameGeneralOptions says, so
            // GetTextColumnWidth with getIfDisabled can read the width back.
            style.TextFramePreferences.UseFixedColumnWidth = true;
            style.TextFramePreferences.TextColumnFixedWidth = widthInDocumentUnits;

            return style;
        }

        public static ObjectStyle SetWidth(this ObjectStyle style, double widthInDocumentUnits, bool enableTransformAttributes = true)
        {
            if (enableTransformAttributes)
                style.EnableTransformAttributes = true;

            dynamic transformAttributeOptions = style.GetTransformAttributeOptions();
            IDO.SetTransformAttrWidth(transformAttributeOptions, widthInDocumentUnits);

            return style;
        }

        public static ObjectStyle DisableTextFrameGeneralOptions(this ObjectStyle style)
        {
            style.EnableTextFrameGeneralOptions = false;
            return style;
        }

        /// <summary>
        /// Turns transform attributes off without clearing stored values; GetHeight and GetWidth
        /// then return null unless getIfDisabled is true.
        /// </summary>
        public static ObjectStyle DisableTransformAttributeOptions(this ObjectStyle style)
        {
            style.EnableTransformAttributes = false;
            return style;
        }

        /// <summary>
        /// Reads the anchor point from the style's anchored object settings; the
        /// IDAnchorPointExtensions helpers can split or change it.
        /// </summary>
        public static idAnchorPoint AnchorPoint(this ObjectStyle oStyle) => oStyle.AnchoredObjectSettings.AnchorPoint;
    }
}
