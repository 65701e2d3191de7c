using System.Windows.Forms;

namespace HelpSystem
{
	/// <summary>Opens the help of a topic for the parts of the program that know only the topic's link.</summary>
	public static class HelpSystemAccess
	{
		/// <summary>Shows the help browser on the topic, beside the form.</summary>
		public static void ShowHelpBrowserWindow(Form owningForm, string helpLink)
		{
			HelpBrowserForm.ShowStandAloneHelp(owningForm, helpLink);
		}
	}
}
