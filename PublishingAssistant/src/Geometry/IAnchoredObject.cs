namespace PublishingAssistant.Geometry
{
	/// <summary>
	/// This interface provides the AnchorOffset and anchor related properties for 
	/// being able to establish the correct location of a text anchor.
	/// </summary>
	public interface IAnchorable
	{
		/* AnchorOffset contains the anchor's X and Y offsets in the anchored object's
			* coordinate space
			*/
		Vector? AnchorOffset { get; set; }
		// X and Y offsets in the anchored object's extent
		double? AnchorXOffset { get; set; }
		/// <summary>
		/// Both offsets are nullable, so a missing offset stays distinct from an offset of zero.
		/// Read Value only after checking HasValue.
		/// </summary>
		double? AnchorYOffset { get; set; }
		// horizontal/vertical reference points relative to the anchored object
		InDesign.idAnchoredRelativeTo AnchorXRef { get; set; }
		InDesign.idVerticallyRelativeTo AnchorYRef { get; set; }
		// anchor position in the anchored object's extent, relative to the bounding box
		InDesign.idAnchorPoint AnchorPoint { get; set; }
		// horizontal/vertical anchor point (these are derived from AnchorPoint, do not change one without changing the other)
		Extensions.IDAnchorPointExtensions.XAnchorPoint AnchorPointX { get; set; }
		Extensions.IDAnchorPointExtensions.YAnchorPoint AnchorPointY { get; set; }

		/// <summary>
		/// Only a getter is declared, so anchoring cannot be switched on or off through this
		/// interface.
		/// </summary>
		bool IsAnchored { get; }
	}

	/// <summary>
	/// The basic interface for placing items into ID documents.
	/// </summary>
	public interface IHasBounds
	{
		Bounds Bounds { get; set; }
	}

}
