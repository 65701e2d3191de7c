using System;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	public partial class PublishingAssistantForm : Form
	{
		/// <summary>
		/// Reports the exception and relaunches the main form, so a failed operation always ends
		/// back at the main window with its options.
		/// </summary>
		internal static void HandleUnexpectedException(Exception e, OperationOptions options)
		{
			ErrorReporter.Default.ReportException(e);
			PAUtilities.CleanupAndRelaunchMainForm(options);
		}

		internal static void HandleInDesignException(
			System.Runtime.InteropServices.COMException e,
			OperationOptions options)
		{
			// Only these two COM error codes are treated as a locked object; every other
			// COMException is reported and the main form relaunched.
			if (e.ErrorCode == 11274 || e.ErrorCode == 774)
			{
				// A locking problem seems rare, but probably will never be eliminated completely.
				// We need to give the user a chance to fix this themselves when it happens.
				new InvalidPADataException(
					"This operation failed because an InDesign object is locked. " +
						"Unlock it and try the operation again.",
					Localizer.Str("This operation failed because an InDesign object is locked. " +
						"Unlock it and try the operation again.")).
					ReportToUser();
				PAUtilities.CleanupAndRelaunchMainForm(options);

				// Returns so the lock case is not also sent to the error reporter.
				return;
			}

			ErrorReporter.Default.ReportException(e);
			PAUtilities.CleanupAndRelaunchMainForm(options);
		}
	}
}
