namespace PublishingAssistant.Interfaces
{
	/// <summary>A frame of a study Bible page of the VB program (ClsSBFrame).</summary>
	public interface ISBFrame
	{
		bool ThisFrameGetsBalanced { get; }
		double DefaultLeadingInRulerUnits { get; }
	}
}
