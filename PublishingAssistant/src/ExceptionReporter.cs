using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;

namespace PublishingAssistant
{
	/// <summary>
	/// The program's handlers of exceptions no code caught (set up at start by the C# and VB main
	/// forms through Paratext's ErrorReporter): a PA exception reports itself to the user; any
	/// other is logged and shown with its message.
	/// </summary>
	public static class ExceptionReporter
	{
		public static void MyExceptionReporter(Exception exception)
		{
			if (exception == null)
				return;
			if (exception is PAException paException)
			{
				paException.ReportToUser();
				return;
			}
			ErrorUtils.LogException(exception);
			Trace.TraceError(exception.ToString());
			UI.TestableMessageBox(
				"Publishing Assistant encountered an unexpected problem: " + exception.Message,
				Localizer.Str("Publishing Assistant encountered an unexpected problem:") + " " + exception.Message,
				Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		public static void MyThreadExceptionHandler(object sender, ThreadExceptionEventArgs e) =>
			MyExceptionReporter(e.Exception);

		public static void MyUnknownExceptionHandler(object sender, UnhandledExceptionEventArgs e) =>
			MyExceptionReporter(e.ExceptionObject as Exception);
	}
}
