/*
 * Checks registration and licence rules, project permissions that depend on them, and the
 * TextMapper rules-file reader. Registration is static state, so TearDown clears it after every
 * test. The permissions test reloads the project after registering so that the new user is taken
 * into account.
 */
using System.IO;
using System.Text;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.RegistryServerAccess;
using Paratext.Data.Users;

namespace ParatextData.Tests
{
	/// <summary>Licence checks, project roles and changes tables.</summary>
	[TestFixture]
	public class RulesTests
	{
		[TearDown]
		public void Unregister() => RegistrationInfo.SetRegistration(null);

		[Test]
		public void Registration_NotValidUnlessATestSetsOne_AndTheServerRefuses()
		{
			// Before any test registers someone, the default user is invalid.
			Assert.That(RegistrationInfo.DefaultUser.IsValid, Is.False);
			Assert.That(RegistrationInfo.IsValid, Is.False);
			RegistrationInfo.ChangeRegistrationData(new RegistrationData("Someone", "CODE") { Email = "a@b.c" });
			Assert.That(RegistrationInfo.DefaultUser.IsValid, Is.False, "changing data registers nobody");

			RegistrationInfo.SetRegistration(new ParatextUser("Tester", "CODE", licenses: UserLicenseFlags.None));
			Assert.That(RegistrationInfo.DefaultUser.IsValid, Is.False, "a registration without a licence is refused");
			RegistrationInfo.SetRegistration(new ParatextUser("Tester", "CODE", licenses: UserLicenseFlags.ParatextPro));
			Assert.That(RegistrationInfo.IsValid, Is.True);

			// The first argument is null, so the registry server cannot be contacted; validation
			// fails and the server reports itself unavailable even with a valid local licence.
			RegistryServer.Initialize(null, RegistrationInfo.DefaultUser);
			Assert.That(RegistryServer.Default.ValidateRegistration(), Is.False);
			Assert.That(RegistryServer.IsAvailable, Is.False);
		}

		[Test]
		public void Permissions_RegisteredUserAdministersAProjectWithoutUsers_NobodyElseHasARole()
		{
			// SMP is opened straight from the shared sample folder; book 8 is RUT.
			var scrText = new ScrText(Path.Combine(ScrTextTests.SampleProjectsFolder, "SMP"));
			Assert.That(scrText.Permissions.HaveRoleNotObserver, Is.False);
			Assert.That(scrText.Permissions.CanEdit(8), Is.False);
			Assert.That(scrText.Permissions.LicenseType, Is.EqualTo(ProjectLicenseType.NoLicense));

			RegistrationInfo.SetRegistration(new ParatextUser("Tester", "CODE", licenses: UserLicenseFlags.Paratext));
			// Reload is needed so the permissions are re-read for the newly registered user.
			scrText.Reload();
			Assert.That(scrText.Permissions.AmAdministrator, Is.True);
			Assert.That(scrText.Permissions.CanEdit(8), Is.True);
		}

		[Test]
		public void TextMapper_ReadsQuotedRulesInOrder_AndFlagsBadLines()
		{
			string file = Path.GetTempFileName();
			try
			{
				File.WriteAllLines(file, new[]
				{
					"# comment", "", "\"(\\w+) (\\w+)\" > \"\\2 \\1\"  # swap", "'a' > 'b'", "not a rule", "\"(\" > \"x\"",
				}, Encoding.UTF8);
				var mapper = new TextMapper();
				var rules = mapper.ReadMap(file, Encoding.UTF8);
				// Only the two well-formed rules are kept; the two bad lines set errorsEncountered
				// but do not stop reading.
				Assert.That(rules.Count, Is.EqualTo(2));
				Assert.That(mapper.errorsEncountered, Is.True);
				// Rules run in file order: "cat dog" is first swapped to "dog cat", then 'a' > 'b'
				// turns it into "dog cbt".
				Assert.That(mapper.MapText(rules, "cat dog"), Is.EqualTo("dog cbt"));
			}
			finally
			{
				File.Delete(file);
			}
		}
	}
}
