using System;
using System.Collections.Generic;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;

namespace PtxUtils.Progress
{
	/// <summary>
	/// How work with progress runs and how code is handed to the user interface thread; the
	/// program installs its own (PtxUtils.UI.Progress.ProgressUtilsImpl) as ProgressUtils.Implementation.
	/// </summary>
	public interface IProgressUtils
	{
		bool OnMainUiThread { get; }

		void Execute(string text, CancelModes cancelMode, Action action, bool inBackground);

		void ExecuteOnSameThread(string text, CancelModes cancelMode, Action action);

		void InvokeOnUIThread(Action action);

		void InvokeLaterOnUIThread(Action action);
	}

	/// <summary>
	/// Runs work inside a progress session (see Progress.Mgr) and hands code to the user
	/// interface thread, through Implementation.
	/// </summary>
	public static class ProgressUtils
	{
		private static IProgressUtils implementation;

		public static IProgressUtils Implementation
		{
			get => implementation ?? (implementation = new BasicProgressUtils());
			set => implementation = value;
		}

		public static bool OnMainUiThread => Implementation.OnMainUiThread;

		public static void AssertOnMainUiThread()
		{
			System.Diagnostics.Debug.Assert(OnMainUiThread, "Must be called on the main user interface thread");
		}

		public static void Execute(Action action)
		{
			Execute(null, CancelModes.None, action);
		}

		public static void Execute(string text, Action action)
		{
			Execute(text, CancelModes.None, action);
		}

		/// <summary>Runs the action inside a progress session showing the text; by default on a background thread while the user interface waits.</summary>
		public static void Execute(string text, CancelModes cancelMode, Action action, bool inBackground = true)
		{
			Implementation.Execute(text, cancelMode, action, inBackground);
		}

		public static void ExecuteOnSameThread(string text, CancelModes cancelMode, Action action)
		{
			Implementation.ExecuteOnSameThread(text, cancelMode, action);
		}

		public static void InvokeOnUIThread(Action action) => Implementation.InvokeOnUIThread(action);

		/// <summary>InvokeOnUIThread for a parameterless delegate of another type (ThreadStart, MethodInvoker).</summary>
		public static void InvokeOnUIThread(Delegate method) => InvokeOnUIThread(ToAction(method));

		public static void InvokeLaterOnUIThread(Action action) => Implementation.InvokeLaterOnUIThread(action);

		/// <summary>
		/// Runs the action once, the next time the user interface thread is idle. A still pending
		/// handler from an earlier call can be given as previous: it is dropped. Gives the
		/// handler, so that it too can be dropped by a later call.
		/// </summary>
		public static EventHandler InvokeLaterOnIdle(Action action, EventHandler previous = null)
		{
			EventHandler handler = null;
			handler = (sender, e) =>
			{
				Application.Idle -= handler;
				action();
			};
			Action register = () =>
			{
				if (previous != null)
					Application.Idle -= previous;
				Application.Idle += handler;
			};
			if (OnMainUiThread)
				register();
			else
				InvokeLaterOnUIThread(register);
			return handler;
		}

		/// <summary>InvokeLaterOnIdle for a parameterless delegate of another type (ThreadStart, MethodInvoker).</summary>
		public static EventHandler InvokeLaterOnIdle(Delegate method, EventHandler previous = null) =>
			InvokeLaterOnIdle(ToAction(method), previous);

		private static Action ToAction(Delegate method) =>
			method as Action ?? (Action)Delegate.CreateDelegate(typeof(Action), method.Target, method.Method);

		private static readonly Dictionary<object, BackgroundExecution> runningSingles = new Dictionary<object, BackgroundExecution>();

		/// <summary>
		/// Starts the work on a background thread and returns at once. Only one such work runs per
		/// owner: starting another cancels the earlier one (its BackgroundExecution is disposed and
		/// onCancel runs). An exception of the work goes to onError on the user interface thread.
		/// </summary>
		public static BackgroundExecution ExecuteInBackgroundSingleAsync(object owner, string text, CancelModes cancelMode,
			Action<BackgroundExecution> work, Action onCancel = null, Action<Exception> onError = null)
		{
			var execution = new BackgroundExecution(text, cancelMode);
			lock (runningSingles)
			{
				if (runningSingles.TryGetValue(owner, out BackgroundExecution earlier))
				{
					earlier.Dispose();
					if (onCancel != null)
						InvokeLaterOnUIThread(onCancel);
				}
				runningSingles[owner] = execution;
			}
			if (owner is Control control)
				control.Disposed += (s, e) => execution.Dispose();
			ThreadPool.QueueUserWorkItem(state =>
			{
				try
				{
					work(execution);
				}
				catch (Exception e)
				{
					if (!execution.IsDisposed)
					{
						if (onError != null)
							InvokeLaterOnUIThread(() => onError(e));
						else
							ErrorUtils.LogException(e);
					}
				}
				finally
				{
					lock (runningSingles)
						if (runningSingles.TryGetValue(owner, out BackgroundExecution current) && current == execution)
							runningSingles.Remove(owner);
				}
			});
			return execution;
		}

		internal static void Rethrow(Exception exception)
		{
			if (exception != null)
				ExceptionDispatchInfo.Capture(exception).Throw();
		}
	}

	/// <summary>A piece of background work; disposed when it is cancelled or its owner goes away.</summary>
	public class BackgroundExecution : IDisposable
	{
		public BackgroundExecution(string text, CancelModes cancelMode)
		{
			Text = text;
			CancelMode = cancelMode;
		}

		public string Text { get; }

		public CancelModes CancelMode { get; }

		/// <summary>True once the work should stop: its result is no longer wanted.</summary>
		public bool IsDisposed { get; private set; }

		public void Dispose()
		{
			IsDisposed = true;
		}
	}

	/// <summary>
	/// The implementation used until the program installs its own: work runs in a progress
	/// session with no window; code for the user interface thread is posted to the
	/// synchronization context of the thread that first used ProgressUtils (run at once when it
	/// has none).
	/// </summary>
	public class BasicProgressUtils : IProgressUtils
	{
		private readonly int mainThreadId = Thread.CurrentThread.ManagedThreadId;
		private readonly SynchronizationContext mainContext = SynchronizationContext.Current;

		public bool OnMainUiThread => Thread.CurrentThread.ManagedThreadId == mainThreadId;

		public void Execute(string text, CancelModes cancelMode, Action action, bool inBackground)
		{
			if (!inBackground)
			{
				ExecuteOnSameThread(text, cancelMode, action);
				return;
			}
			using (var launcher = new ProgressLauncher(() => ExecuteOnSameThread(text, cancelMode, action), cancelMode))
			{
				launcher.Start();
				launcher.Wait(Timeout.Infinite);
				ProgressUtils.Rethrow(launcher.Exception);
			}
		}

		public void ExecuteOnSameThread(string text, CancelModes cancelMode, Action action)
		{
			using (var session = Progress.Mgr.StartIndefiniteTask(text))
			{
				session.AllowAbort = cancelMode != CancelModes.None;
				action();
			}
		}

		public void InvokeOnUIThread(Action action)
		{
			if (OnMainUiThread || mainContext == null)
				action();
			else
				mainContext.Send(state => action(), null);
		}

		public void InvokeLaterOnUIThread(Action action)
		{
			if (mainContext == null)
				action();
			else
				mainContext.Post(state => action(), null);
		}
	}
}
