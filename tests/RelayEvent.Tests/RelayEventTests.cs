/*
 * Starts the built RelayEvent.exe through the running host process, then checks that the default
 * value of a current-user registry key reads idEvt.
 */
using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using NUnit.Framework;

namespace RelayEvent.Tests
{
	[TestFixture]
	public class RelayEventTests
	{
		[Test]
		public void Run_WritesEventValueToRegistry()
		{
			// Deletes the key first, with no error if it is absent, so a stale value cannot pass
			// the test.
			Registry.CurrentUser.DeleteSubKeyTree(@"Software\DrateVex\PA", false);

			string exe = Path.Combine(TestContext.CurrentContext.TestDirectory, "RelayEvent.exe");
			var start = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, "\"" + exe + "\"")
				{ UseShellExecute = false, RedirectStandardError = true };
			using (var process = Process.Start(start))
			{
				// Reads standard error to the end before waiting, so a full pipe cannot stall the
				// child.
				process.StandardError.ReadToEnd();
				process.WaitForExit();
			}

			using (var key = Registry.CurrentUser.OpenSubKey(@"Software\DrateVex\PA"))
				Assert.That(key?.GetValue(""), Is.EqualTo("idEvt"));
		}
	}
}
