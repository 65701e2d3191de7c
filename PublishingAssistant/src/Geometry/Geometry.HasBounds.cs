/*
 * Lets callers read and replace one Bounds value on any implementing object.
 */
using InDesign;
using PublishingAssistant.Scripture;

namespace PublishingAssistant.Geometry
{
	public interface IHasBounds
	{
		Bounds Bounds { get; set; }
	}
}
