/*
 * Splits an InDesign anchor point into separate horizontal and vertical parts and rebuilds it, so
 * callers can change one axis while keeping the other. Decompose maps each of the nine anchor
 * constants to an (x, y) pair and Combine maps a pair back. The SetTo..., WithX and WithY helpers
 * run a value through Decompose, replace one part, and hand the new pair to Combine. A value
 * outside the nine handled cases decomposes as top-left, so every helper built on Decompose treats
 * such a value as top-left.
 */
using InDesign;

namespace PublishingAssistant.Extensions
{
    public static class IDAnchorPointExtensions
    {
        /// <summary>
        /// Column of the nine-point anchor grid; YAnchorPoint below is the row.
        /// </summary>
        public enum XAnchorPoint { Left, Centre, Right }
        public enum YAnchorPoint { Top, Centre, Bottom }

        /// <summary>
        /// Maps each of the nine anchor constants to its column and row; for example
        /// idRightCenterAnchor gives (Right, Centre).
        /// </summary>
        public static (XAnchorPoint x, YAnchorPoint y) Decompose(this idAnchorPoint anchorPoint)
        {
            switch (anchorPoint)
            {
                case idAnchorPoint.idTopLeftAnchor: return (XAnchorPoint.Left, YAnchorPoint.Top);
                case idAnchorPoint.idTopCenterAnchor: return (XAnchorPoint.Centre, YAnchorPoint.Top);
                case idAnchorPoint.idTopRightAnchor: return (XAnchorPoint.Right, YAnchorPoint.Top);
                case idAnchorPoint.idLeftCenterAnchor: return (XAnchorPoint.Left, YAnchorPoint.Centre);
                case idAnchorPoint.idCenterAnchor: return (XAnchorPoint.Centre, YAnchorPoint.Centre);
                case idAnchorPoint.idRightCenterAnchor: return (XAnchorPoint.Right, YAnchorPoint.Centre);
                case idAnchorPoint.idBottomLeftAnchor: return (XAnchorPoint.Left, YAnchorPoint.Bottom);
                case idAnchorPoint.idBottomCenterAnchor: return (XAnchorPoint.Centre, YAnchorPoint.Bottom);
                case idAnchorPoint.idBottomRightAnchor: return (XAnchorPoint.Right, YAnchorPoint.Bottom);
                // Any other value falls back to top-left, the same fallback Combine uses, so
                // Decompose followed by Combine always yields one of the nine constants.
                default: return (XAnchorPoint.Left, YAnchorPoint.Top);
            }
        }

        /// <summary>
        /// Inverse of Decompose: the outer switch picks the column and the inner switch picks the
        /// row; for example (Left, Bottom) reaches idBottomLeftAnchor.
        /// </summary>
        public static idAnchorPoint Combine(this (XAnchorPoint x, YAnchorPoint y) xy)
        {
            switch (xy.Item1)
            {
                case XAnchorPoint.Centre:
                    switch (xy.Item2)
                    {
                        case YAnchorPoint.Centre: return idAnchorPoint.idCenterAnchor;
                        case YAnchorPoint.Top: return idAnchorPoint.idTopCenterAnchor;
                        case YAnchorPoint.Bottom: return idAnchorPoint.idBottomCenterAnchor;
                    }
                    break;
                case XAnchorPoint.Left:
                    switch (xy.Item2)
                    {
                        case YAnchorPoint.Centre: return idAnchorPoint.idLeftCenterAnchor;
                        case YAnchorPoint.Top: return idAnchorPoint.idTopLeftAnchor;
                        case YAnchorPoint.Bottom: return idAnchorPoint.idBottomLeftAnchor;
                    }
                    break;
                case XAnchorPoint.Right:
                    switch (xy.Item2)
                    {
                        case YAnchorPoint.Centre: return idAnchorPoint.idRightCenterAnchor;
                        case YAnchorPoint.Top: return idAnchorPoint.idTopRightAnchor;
                        case YAnchorPoint.Bottom: return idAnchorPoint.idBottomRightAnchor;
                    }
                    break;
            }
            // Reached only when a part holds a value outside the declared enum members, such as a
            // cast integer; the result is then top-left.
            return idAnchorPoint.idTopLeftAnchor;
        }

        /// Does not do a safety check to see if the existing x is valid. Most methods here should be this way.
        public static idAnchorPoint SetToLeft(this idAnchorPoint anchorPoint) =>
            Combine((XAnchorPoint.Left, anchorPoint.Decompose().y));

        public static idAnchorPoint SetToRight(this idAnchorPoint anchorPoint) =>
            Combine((XAnchorPoint.Right, anchorPoint.Decompose().y));

        public static idAnchorPoint SetToCentreX(this idAnchorPoint anchorPoint) =>
            Combine((XAnchorPoint.Centre, anchorPoint.Decompose().y));

        /// <summary>
        /// The column is kept and only the row changes; for example idBottomRightAnchor becomes
        /// idTopRightAnchor.
        /// </summary>
        public static idAnchorPoint SetToTop(this idAnchorPoint anchorPoint) =>
            Combine((anchorPoint.Decompose().x, YAnchorPoint.Top));

        public static idAnchorPoint SetToBottom(this idAnchorPoint anchorPoint) =>
            Combine((anchorPoint.Decompose().x, YAnchorPoint.Bottom));

        public static idAnchorPoint SetToCentreY(this idAnchorPoint anchorPoint) =>
            Combine((anchorPoint.Decompose().x, YAnchorPoint.Centre));

        /// <summary>
        /// Each shorthand decomposes the whole anchor on every call and keeps one part.
        /// </summary>
        public static XAnchorPoint X(this idAnchorPoint anchorPoint) => anchorPoint.Decompose().x;
        public static YAnchorPoint Y(this idAnchorPoint anchorPoint) => anchorPoint.Decompose().y;

        /// <summary>
        /// Same as the SetTo helpers but with the new column passed in; WithY below does the same
        /// for the row.
        /// </summary>
        public static idAnchorPoint WithX(this idAnchorPoint anchorPoint, XAnchorPoint xAnchorPoint)
            => Combine((xAnchorPoint, anchorPoint.Decompose().y));

        public static idAnchorPoint WithY(this idAnchorPoint anchorPoint, YAnchorPoint yAnchorPoint)
            => Combine((anchorPoint.Decompose().x, yAnchorPoint));
    }
}
