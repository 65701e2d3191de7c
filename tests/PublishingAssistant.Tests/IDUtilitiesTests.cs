using System.Linq;
using InDesign;
using NUnit.Framework;
using Paratext.Data.Users;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Tests
{
	/// <summary>The program's connection to the layout host (here the InDesign stand-in) through its own IDUtilities.</summary>
	[TestFixture]
	public class IDUtilitiesTests
	{
		[SetUp]
		public void SetUp()
		{
			// What the program's start sets up before it reaches the host (PublishingAssistantForm).
			UI.TestSetup();
			PAGlobal.AppSettings = PAGlobal.AppSettings ?? new ApplicationSettings();
			// The host is reached behind the registration check (IDUtilities.CreateIdAppObject).
			RegistrationInfo.SetRegistration(new ParatextUser("Test User", "TEST-CODE", licenses: UserLicenseFlags.PublishingAssistant));
		}

		[TearDown]
		public void TearDown()
		{
			PAGlobal.IDApp = null;
			RegistrationInfo.SetRegistration(ParatextUser.Unregistered);
		}

		[Test]
		public void TheProgramStartsTheHostAndLaysOutADocument()
		{
			Assert.That(IDUtilities.FindOrCreateIdAppObject(new IDApplicationVersion(IDReleases.ID2024, IDRegions.Roman)));
			Assert.That(IDUtilities.IsIDAppRunning());
			Assert.That(PAGlobal.IDVersion.IDRelease, Is.EqualTo(IDReleases.ID2024));

			// As the program makes its documents (PADocument), through the application object it keeps.
			Document doc = PAGlobal.IDApp.Documents.Add(false);
			Page page = doc.Pages.Count > 0 ? doc.Pages.FirstItem() : doc.Pages.Add();
			TextFrame frame = page.TextFrames.Add(System.Type.Missing, idLocationOptions.idUnknown, System.Type.Missing);
			frame.GeometricBounds = new object[] { 36.0, 36.0, 300.0, 200.0 };
			frame.Contents = "In the beginning";

			Assert.That(PAGlobal.IDApp.Documents.Count, Is.EqualTo(1));
			var textFrame = new IDTextFrame(page.TextFrames.FirstItem());
			Assert.That(textFrame.IsValid);
			Assert.That(textFrame.ParentPage.Name, Is.EqualTo(page.Name));
			Assert.That(textFrame.ParentStory.Contents.ToString(), Is.EqualTo("In the beginning"));
		}

		[Test]
		public void AnUnregisteredUserIsRefusedTheHost()
		{
			RegistrationInfo.SetRegistration(ParatextUser.Unregistered);
			Assert.Throws<QuietPACancel>(() => IDUtilities.FindOrCreateIdAppObject(new IDApplicationVersion(IDReleases.ID2024, IDRegions.Roman)));
		}
	}
}
