/*
 * Checks update-version logic: numeric comparison of dotted version strings, whether an update
 * applies to a product by name and version range, and a synchronous update check against an
 * unreachable server.
 */
using NUnit.Framework;
using Paratext.Base;

namespace ParatextBase.Tests
{
	[TestFixture]
	public class UpdateTests
	{
		[TestCase("6.2.0.0", "6.2", 0)]
		[TestCase("6.10", "6.9.9", 1)]
		[TestCase("5.0.49.3", "5.0.50.0", -1)]
		public void CompareVersions_ComparesPartsAsNumbers(string a, string b, int expected)
		{
			Assert.AreEqual(expected, System.Math.Sign(UpdateInfo.CompareVersions(a, b)));
		}

		[Test]
		public void DoesUpdateApply_OnlyToTheProductInsideTheVersionRange()
		{
			var update = new UpdateInfo.Update { Product = "PublishingAssistant7.0", FromVersion = "7.0.1", ToVersion = "7.0.5" };

			// 7.0.2 lies between 7.0.1 and 7.0.5, so it applies; 7.0.5 itself does not, so the
			// upper bound is excluded; 7.0.0 is below the start; a different product name never
			// matches.
			Assert.IsTrue(UpdateInfo.DoesUpdateApply(update, new UpdateInfo.Product("PublishingAssistant7.0", "7.0.2")));
			Assert.IsFalse(UpdateInfo.DoesUpdateApply(update, new UpdateInfo.Product("PublishingAssistant7.0", "7.0.5")));
			Assert.IsFalse(UpdateInfo.DoesUpdateApply(update, new UpdateInfo.Product("PublishingAssistant7.0", "7.0.0")));
			Assert.IsFalse(UpdateInfo.DoesUpdateApply(update, new UpdateInfo.Product("Other", "7.0.2")));
		}

		[Test]
		public void CheckForUpdateSync_ServerNotReachable_ReportsFailure()
		{
			// Setup registers the product and an update address that cannot be reached, so the
			// synchronous check has no server to answer.
			UpdateInfo.Setup("Publishing Assistant", "http://updates.example/PublishingAssistant/UpdateInfoBeta7.0.xml", null,
				new[] { new UpdateInfo.Product("PublishingAssistant7.0", "7.0.0.0") });

			Assert.IsFalse(UpdaterForm.CheckForUpdateSync(UpdateInfo.Priorities.Any));
			// The failure is also recorded in LastQuerySuccessful, not only in the returned value.
			Assert.IsFalse(UpdateInfo.LastQuerySuccessful);
		}
	}
}
