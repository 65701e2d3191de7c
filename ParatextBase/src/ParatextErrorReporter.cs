using System;
using System.Threading;
using System.Windows.Forms;
using Paratext.Data.ProblemReporter;

namespace Paratext.Base
{
	/// <summary>
	/// The program's top-level error reporter: hands each exception to the program's own report
	/// function, and also catches exceptions thrown on the user interface thread.
	/// </summary>
	public class ParatextErrorReporter : ErrorReporter
	{
		private readonly Action<Exception> reportException;

		/// <summary>
		/// Raised for an exception that reached the message loop of the user interface thread.
		/// </summary>
		public event ThreadExceptionEventHandler ApplicationThreadExceptionThrown;

		public ParatextErrorReporter(Action<Exception> reportException)
		{
			this.reportException = reportException;
		}

		public override void ReportException(Exception exception)
		{
			reportException(exception);
		}

		public override void InitializeExceptionHandlers()
		{
			base.InitializeExceptionHandlers();
			Application.ThreadException += (sender, e) =>
			{
				if (ApplicationThreadExceptionThrown != null)
					ApplicationThreadExceptionThrown(sender, e);
				else
					ReportException(e.Exception);
			};
		}
	}
}
