using System;
using System.Threading;

namespace PtxUtils.Progress
{
	/// <summary>
	/// Runs an action on another thread once Start is called; Wait tells whether it ended in
	/// time. An exception of the action is kept in Exception.
	/// </summary>
	public class ProgressLauncher : IDisposable
	{
		private readonly Action action;
		private readonly ManualResetEvent done = new ManualResetEvent(false);
		private bool started;

		public ProgressLauncher(Action action, CancelModes cancelMode)
		{
			this.action = action;
			CancelMode = cancelMode;
		}

		/// <summary>When set, the action runs on a thread of its own instead of the thread pool.</summary>
		public static bool DisableAsyncDelegates { get; set; }

		public CancelModes CancelMode { get; }

		public bool Completed { get; private set; }

		public Exception Exception { get; private set; }

		public void Start()
		{
			if (started)
				return;
			started = true;
			if (DisableAsyncDelegates)
				new Thread(Run) { IsBackground = true, Name = "ProgressLauncher" }.Start();
			else
				ThreadPool.QueueUserWorkItem(state => Run());
		}

		/// <summary>Waits up to the milliseconds for the action to end; true when it has (false when never started).</summary>
		public bool Wait(int milliseconds)
		{
			return started && done.WaitOne(milliseconds);
		}

		private void Run()
		{
			try
			{
				action();
			}
			catch (Exception e)
			{
				Exception = e;
			}
			finally
			{
				Completed = true;
				done.Set();
			}
		}

		/// <summary>Waits for a started action to end.</summary>
		public void Dispose()
		{
			if (started)
				done.WaitOne();
			done.Dispose();
		}
	}
}
