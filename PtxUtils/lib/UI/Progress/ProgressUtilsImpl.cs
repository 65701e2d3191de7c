using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using PtxUtils.Progress;

namespace PtxUtils.UI.Progress
{
	/// <summary>
	/// The WinForms implementation of ProgressUtils: work runs on a background thread while a
	/// progress window shows Progress.Mgr's text and bar (with a Cancel button where the work
	/// may be cancelled); code for the user interface thread goes through a control made on
	/// that thread. Errors in code handed to the user interface thread go to HandleError (or
	/// are thrown there when nothing handles them). Make it on the user interface thread.
	/// </summary>
	public class ProgressUtilsImpl : IProgressUtils
	{
		private readonly int mainThreadId = Thread.CurrentThread.ManagedThreadId;
		private readonly Control marshaller = new Control();

		public ProgressUtilsImpl()
		{
			marshaller.CreateControl();
			var unused = marshaller.Handle;
		}

		/// <summary>Receives the exceptions of actions run on the user interface thread.</summary>
		public event Action<Exception> HandleError;

		public bool OnMainUiThread => Thread.CurrentThread.ManagedThreadId == mainThreadId;

		public void Execute(string text, CancelModes cancelMode, Action action, bool inBackground)
		{
			if (!inBackground || !OnMainUiThread)
			{
				ExecuteOnSameThread(text, cancelMode, action);
				return;
			}
			using (var launcher = new ProgressLauncher(() => WithSession(text, cancelMode, action), cancelMode))
			using (var window = new ProgressWindow(text, cancelMode))
			{
				launcher.Start();
				// The window shows only when the work takes a moment.
				if (!launcher.Wait(300))
				{
					window.Show(Form.ActiveForm);
					while (!launcher.Wait(50))
					{
						window.UpdateFromManager();
						Application.DoEvents();
					}
					window.Close();
				}
				ProgressUtils.Rethrow(launcher.Exception);
			}
		}

		public void ExecuteOnSameThread(string text, CancelModes cancelMode, Action action)
		{
			Cursor.Current = Cursors.WaitCursor;
			try
			{
				WithSession(text, cancelMode, action);
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}

		public void InvokeOnUIThread(Action action)
		{
			if (OnMainUiThread)
				Run(action);
			else
				marshaller.Invoke((Action)(() => Run(action)));
		}

		public void InvokeLaterOnUIThread(Action action)
		{
			marshaller.BeginInvoke((Action)(() => Run(action)));
		}

		private void Run(Action action)
		{
			try
			{
				action();
			}
			catch (Exception e) when (HandleError != null)
			{
				HandleError(e);
			}
		}

		private static void WithSession(string text, CancelModes cancelMode, Action action)
		{
			using (var session = PtxUtils.Progress.Progress.Mgr.StartIndefiniteTask(text))
			{
				session.AllowAbort = cancelMode != CancelModes.None;
				action();
			}
		}

		/// <summary>The window that shows the progress of running work.</summary>
		private class ProgressWindow : Form
		{
			private readonly Label label = new Label { Dock = DockStyle.Top, Height = 40, AutoEllipsis = true };
			private readonly ProgressBar bar = new ProgressBar { Dock = DockStyle.Top, Height = 20, Maximum = 1000 };
			private readonly Button cancel = new Button { Text = NetLoc.Localizer.Str("Cancel"), Dock = DockStyle.Bottom };

			public ProgressWindow(string text, CancelModes cancelMode)
			{
				Text = Application.ProductName;
				FormBorderStyle = FormBorderStyle.FixedDialog;
				ControlBox = false;
				ShowInTaskbar = false;
				StartPosition = FormStartPosition.CenterParent;
				ClientSize = new Size(360, 100);
				Padding = new Padding(10);
				label.Text = text;
				if (cancelMode == CancelModes.CancelIsOK)
					cancel.Text = NetLoc.Localizer.Str("OK");
				cancel.Visible = cancelMode != CancelModes.None;
				cancel.Click += (sender, e) => PtxUtils.Progress.Progress.Mgr.Cancel();
				Controls.Add(bar);
				Controls.Add(label);
				Controls.Add(cancel);
			}

			public void UpdateFromManager()
			{
				var mgr = PtxUtils.Progress.Progress.Mgr;
				label.Text = mgr.CurrentText ?? label.Text;
				bar.Style = mgr.HasDefiniteSession ? ProgressBarStyle.Continuous : ProgressBarStyle.Marquee;
				bar.Value = (int)(Math.Max(0, Math.Min(1, mgr.AbsValue)) * 1000);
				cancel.Enabled = !mgr.Cancelled && mgr.CurrentAllowAbort;
			}
		}
	}
}
