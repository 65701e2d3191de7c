using Paratext.Data.Feedback;

namespace PublishingAssistant.Feedback
{
	/// <summary>
	/// The program's problem-tracker settings, which it hands to the feedback manager at start-up
	/// (PublishingAssistantForm) and which PAForceShutdown hands to the problem-report tool.
	/// </summary>
	public class PATrackerManager : ITrackerManager
	{
		public string ApplicationName => "Publishing Assistant";
	}
}
