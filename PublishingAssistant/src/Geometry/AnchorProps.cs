using InDesign;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Geometry
{
    /// <summary>
    /// Anchor properties of an <see cref="IAnchorable"/> object
    /// </summary>
    public readonly struct AnchorProps
    {
        #region Constructors

        /// <summary>
        /// Every argument may be null; a null field means SetAnchorProps leaves that property of
        /// the anchorable as it is.
        /// </summary>
        public AnchorProps(Vector? offset, idAnchoredRelativeTo? anchorXRef,
            idVerticallyRelativeTo? anchorYRef,
            IDAnchorPointExtensions.XAnchorPoint? xAnchorPoint,
            IDAnchorPointExtensions.YAnchorPoint? yAnchorPoint)
        {
            AnchorOffset = offset;
            AnchorXRef = anchorXRef;
            AnchorYRef = anchorYRef;
            AnchorPointX = xAnchorPoint;
            AnchorPointY = yAnchorPoint;
        }
        #endregion

        #region Properties

        public idAnchoredRelativeTo? AnchorXRef { get; }

        public idVerticallyRelativeTo? AnchorYRef { get; }

        public Vector? AnchorOffset { get; }

        public IDAnchorPointExtensions.XAnchorPoint? AnchorPointX { get; }

        public IDAnchorPointExtensions.YAnchorPoint? AnchorPointY { get; }

        #endregion

        #region Factory methods

        /// <summary>
        /// All fields are null, so applying this value changes nothing. It equals
        /// default(AnchorProps), since a struct's nullable fields start as null.
        /// </summary>
        public static AnchorProps Empty()
        {
            return new AnchorProps(null, null, null, null, null);
        }

        #endregion
        /// <summary>
        /// Construct default value for <see cref="AnchorProps"/>
        ///
        /// The default value will be:
        ///
        ///     anchorable.AnchorOffset = new Vector(0, 0);
        ///     anchorable.AnchorXRef = idAnchoredRelativeTo.idColumnEdge;
        ///     anchorable.AnchorYRef = idVerticallyRelativeTo.idLineBaseline;
        ///     anchorable.AnchorPointX = XAnchorPoint.Centre;
        ///     anchorable.AnchorPointY = YAnchorPoint.Top;
        /// </summary>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public static AnchorProps Default()
        {
            // Unlike Empty, every field is set, so applying this value overwrites all five anchor
            // properties.
            return new AnchorProps(
                new Vector(0, 0),
                idAnchoredRelativeTo.idColumnEdge,
                idVerticallyRelativeTo.idLineBaseline,
                IDAnchorPointExtensions.XAnchorPoint.Centre,
                IDAnchorPointExtensions.YAnchorPoint.Top);
        }

        /// <summary>
        /// Create a new <see cref="AnchorProps"/> value like the old one but with a different
        /// <see cref="AnchorOffset"/> value
        /// </summary>
        /// <param name="offset">the new offset to use</param>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public AnchorProps WithOffset(Vector offset)
        {
            // The With methods take non-nullable values, so they can set a field but never clear
            // it back to null; only the constructor can do that. The value they are called on is
            // not changed.
            return new AnchorProps(offset, AnchorXRef, AnchorYRef, AnchorPointX, AnchorPointY);
        }

        /// <summary>
        /// Create a new <see cref="AnchorProps"/> value like the old one but with a different
        /// <see cref="AnchorXRef"/> value
        /// </summary>
        /// <param name="anchorXRef">the new x reference to use</param>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public AnchorProps WithAnchorXRef(idAnchoredRelativeTo anchorXRef)
        {
            return new AnchorProps(AnchorOffset, anchorXRef, AnchorYRef, AnchorPointX, AnchorPointY);
        }

        /// <summary>
        /// Create a new <see cref="AnchorProps"/> value like the old one but with a different
        /// <see cref="AnchorYRef"/> value
        /// </summary>
        /// <param name="anchorYRef">the new y reference to use</param>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public AnchorProps WithAnchorYRef(idVerticallyRelativeTo anchorYRef)
        {
            return new AnchorProps(AnchorOffset, AnchorXRef, anchorYRef, AnchorPointX, AnchorPointY);
        }

        /// <summary>
        /// Create a new <see cref="AnchorProps"/> value like the old one but with a different
        /// <see cref="AnchorPointX"/> value
        /// </summary>
        /// <param name="xAnchorPoint">the new x anchor point to use</param>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public AnchorProps WithXAnchorPoint(IDAnchorPointExtensions.XAnchorPoint xAnchorPoint)
        {
            return new AnchorProps(AnchorOffset, AnchorXRef, AnchorYRef, xAnchorPoint, AnchorPointY);
        }
        /// <summary>
        /// Create a new <see cref="AnchorProps"/> value like the old one but with a different
        /// <see cref="AnchorPointY"/> value
        /// </summary>
        /// <param name="yAnchorPoint">the new y anchor point to use</param>
        /// <returns>new <see cref="AnchorProps"/> with the described value</returns>
        public AnchorProps WithYAnchorPoint(IDAnchorPointExtensions.YAnchorPoint yAnchorPoint)
        {
            return new AnchorProps(AnchorOffset, AnchorXRef, AnchorYRef, AnchorPointX, yAnchorPoint);
        }

        /// <summary>
        /// Set the <see cref="IAnchorable"/>'s anchor properties, possibly adjusting it.
        /// 
        /// If the anchor struct holds `null` for any value, it will be left unchanged.
        /// </summary>
        /// <param name="anchorable">the anchorable object to operate on</param>
        /// <returns>the given anchorable object</returns>
        public IAnchorable SetAnchorProps(IAnchorable anchorable)
        {
            // Each write happens only for a set field; a null field skips the write and the
            // anchorable keeps its current value for that property.
            if (AnchorXRef != null)
            {
                anchorable.AnchorXRef = AnchorXRef.Value;
            }

            if (AnchorYRef != null)
            {
                anchorable.AnchorYRef = AnchorYRef.Value;
            }

            if (AnchorOffset != null)
            {
                anchorable.AnchorOffset = AnchorOffset.Value;
            }

            if (AnchorPointX != null)
            {
                anchorable.AnchorPointX = AnchorPointX.Value;
            }

            if (AnchorPointY != null)
            {
                anchorable.AnchorPointY = AnchorPointY.Value;
            }

            // The same object is returned, not a copy, so calls can be chained.
            return anchorable;

        }
    }
}
