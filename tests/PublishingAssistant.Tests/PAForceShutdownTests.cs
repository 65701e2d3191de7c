/*
 * Runs the force-shutdown tool as a separate process, first with nothing running and then against
 * a started Publishing Assistant, and checks that the program exits afterwards.
 */
using System.Diagnostics;
using System.IO;
using NUnit.Framework;

namespace PublishingAssistant.Tests
{
	/// <summary>PAForceShutdown (009) on a running Publishing Assistant, each started as the README says (mono X.exe).</summary>
	[TestFixture]
	public class PAForceShutdownTests
	{
		/// <summary>
		/// The executable running this test process starts each program, with the .exe given as its
		/// argument.
		/// </summary>
		private static readonly string Mono = Process.GetCurrentProcess().MainModule.FileName;

		private static Process Start(string exe) => Process.Start(new ProcessStartInfo(Mono, exe)
			{ WorkingDirectory = TestContext.CurrentContext.TestDirectory, UseShellExecute = false, RedirectStandardOutput = true });

		private static string RunForceShutdown()
		{
			using (var shutdown = Start("PAForceShutdown.exe"))
			{
				// Output is read to the end before waiting, so a full redirected pipe cannot stall
				// the child.
				var output = shutdown.StandardOutput.ReadToEnd();
				shutdown.WaitForExit();
				return output;
			}
		}

		[Test]
		public void ForceShutdownEndsTheRunningProgram()
		{
			Assert.That(RunForceShutdown(), Does.Contain("Publishing Assistant is not running."));
			using (var program = Start("PublishingAssistant.exe"))
			{
				try
				{
					Assert.That(program.WaitForExit(3000), Is.False, "the program stopped by itself");
					Assert.That(RunForceShutdown(), Does.Not.Contain("not running"));
					Assert.That(program.WaitForExit(20000), "the program is still running");
				}
				finally
				{
					// Kill it here so a failed assertion does not leave the program running.
					if (!program.HasExited)
						program.Kill();
				}
			}
		}
	}
}
