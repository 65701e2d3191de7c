using System;
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    /// <summary>Wrapper class for concepts that appear in both Color and Swatch with slightly different interfaces.</summary>
    public class IDSwatch
    {
        /// <summary>
        /// Holds either an InDesign Color or Swatch, or null when built from the object constructor
        /// with safe set to true.
        /// </summary>
        private readonly object swatch;

        public string Name
        {
            // Prefers the Color's name; if the backing object is neither Color nor Swatch,
            // GetAsSwatch returns null and this throws.
            get { return GetAsColor() == null ? GetAsSwatch().Name : GetAsColor().Name; }
        }

        public IDSwatch(InDesign.Color color)
        {
            if (color == null) throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
            swatch = color;
        }

        public IDSwatch(InDesign.Swatch color)
        {
            if (color == null) throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
            swatch = color;
        }

        /// <summary>
        /// With safe true, a null or unsupported object leaves the backing object null instead of
        /// throwing.
        /// </summary>
        public IDSwatch(object o, bool safe = false)
        {
            if (o == null)
            {
                if (!safe) throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
            }
            else if (o is Color)
            {
                swatch = o;
            }
            else if (o is Swatch)
            {
                swatch = o;
            }
            else if (o is IDSwatch)
            {
                // Unwraps another IDSwatch so wrappers never nest; the result shares that
                // wrapper's backing object.
                var swatch = (IDSwatch) o;
                this.swatch = swatch.GetBackingSwatch();
            }
            else if (!safe)
            {
                PADebug.LogObject(o);
                throw new ArgumentException("IDSwatch can only be initialized with a Color or a Swatch. You passed in a " + DebugUtilities.GetTypeName(o));
            }
        }

        /// <summary>Return the IDSwatch backing object.</summary>
        public object GetBackingSwatch()
        {
            return swatch;
        }

        /// <summary>Try to return a Color object. Will return null if not a compatible object.</summary>
        public InDesign.Color GetAsColor()
        {
            return swatch as InDesign.Color;
        }

        /// <summary>Try to return a Swatch object. Will return null if not a compatible object.</summary>
        public InDesign.Swatch GetAsSwatch()
        {
            return swatch as InDesign.Swatch;
        }
    }
}
