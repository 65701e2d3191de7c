/*
 * Checks that ProgressLauncher runs its counting action only after Start. Wait(ms) must report
 * success only when the action has finished within the sleep plus the wait time. Each timing case
 * runs under both settings of the static DisableAsyncDelegates flag.
 */
using System.Threading;
using NUnit.Framework;
using PtxUtils.Progress;

namespace PtxUtils
{
	[TestFixture]
	public class ProgressLauncherTests
	{
		[Test]
		public void Wait_StartHasBeenCalledReturnsFalse()
		{
			int counter = 0;
			// Use using in test to have Dispose called in case ending test before thread terminates
			using (ProgressLauncher launcher = new ProgressLauncher(()=>counter++, CancelModes.Cancelable))
			{
				// Start is never called, so Wait is expected to time out with false and the action
				// must not have run.
				Assert.IsFalse(launcher.Wait(200));
				Assert.AreEqual(0, counter);
			}
		}

		/// <summary>
		/// Each case is action length, sleep before Wait, Wait timeout, expected result, flag
		/// value. For example, with 500, 300, 10 Wait gives up at 310 ms, before the 500 ms action
		/// ends, so the result is false.
		/// </summary>
		[TestCase(50, 0, 200, true, true)]
		[TestCase(500, 0, 10, false, true)]
		[TestCase(50, 300, 200, true, true)]
		[TestCase(500, 300, 10, false, true)]
		[TestCase(50, 0, 200, true, false)]
		[TestCase(500, 0, 10, false, false)]
		[TestCase(50, 300, 200, true, false)]
		[TestCase(500, 300, 10, false, false)]
		public void Wait_StartedNotUsingAsyncDelegates(int msActionLength, int msDelayBeforeCallingWait, int msWaitTime, bool expectedSuccess, bool useAsynDelegates)
		{
			ProgressLauncher.DisableAsyncDelegates = useAsynDelegates;
			try
			{
				int counter = 0;
				// Use using in test to have Dispose called in case ending test before thread terminates
				using (ProgressLauncher launcher = new ProgressLauncher(() =>
				{
					Thread.Sleep(msActionLength);
					counter++;
				}, CancelModes.Cancelable))
				{
					Assert.IsFalse(launcher.Completed, "We should't be complete we haven't started yet");
					launcher.Start();
					Thread.Sleep(msDelayBeforeCallingWait);
					Assert.AreEqual(expectedSuccess, launcher.Wait(msWaitTime));
					Assert.AreEqual(expectedSuccess, counter == 1);
					Assert.AreEqual(expectedSuccess, launcher.Completed);
				}
			}
			finally
			{
				// The flag is static and shared by all tests, so it is reset here even when an
				// assertion fails.
				ProgressLauncher.DisableAsyncDelegates = false;
			}
		}
	}
}
