/*
 * Describes how an object is anchored: its offsets, the references those offsets are measured
 * from, and the anchor point, which can be given whole or as separate X and Y parts.
 */
namespace PublishingAssistant.Geometry
{
    public interface IAnchorable
    {
        /// <summary>
        /// The offsets are nullable, so an implementer can report that no offset is set.
        /// </summary>
        Vector? AnchorOffset { get; set; }
        double? AnchorXOffset { get; set; }
        double? AnchorYOffset { get; set; }

        InDesign.idAnchoredRelativeTo AnchorXRef { get; set; }
        InDesign.idVerticallyRelativeTo AnchorYRef { get; set; }
        InDesign.idAnchorPoint AnchorPoint { get; set; }
        PublishingAssistant.Extensions.IDAnchorPointExtensions.XAnchorPoint AnchorPointX { get; set; }
        PublishingAssistant.Extensions.IDAnchorPointExtensions.YAnchorPoint AnchorPointY { get; set; }
        /// <summary>
        /// IsAnchored has only a getter, so the implementer decides when it is true.
        /// </summary>
        bool IsAnchored { get; }
    }
}
