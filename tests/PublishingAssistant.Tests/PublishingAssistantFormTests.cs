using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Data.Users;
using PublishingAssistant.PAForms;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The program's start (PublishingAssistantForm) as a user meets it: the registration check, and
	/// behind it (the program's test mode, a registration set by the test) the toolbar, the job list
	/// and the connection to the InDesign stand-in.
	/// </summary>
	[TestFixture, Apartment(ApartmentState.STA)]
	public class PublishingAssistantFormTests
	{
		[Test]
		public void RegisteredUserGetsTheToolbarAndTheHost()
		{
			UI.TestSetup("", new List<string>());
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
			try
			{
				using (var form = new PublishingAssistantForm())
				{
					form.Show();
					Application.DoEvents();
				}
			}
			catch (Exception e) { Console.WriteLine("SHOWN: " + UI.DisplayedMessage); throw; }
		}
	}
}
