using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	// The handlers the page tools' exception catching (PublishingAssistantForm.PageTools.cs) hands to.
	public partial class PublishingAssistantForm
	{
		/// <summary>
		/// An error from the layout host: when the host is gone (disconnected, no RPC server) the
		/// user is told and the connection is dropped, else it is reported as any other; then the
		/// main form starts again.
		/// </summary>
		private static void HandleCOMException(COMException ex, OperationOptions options)
		{
			ErrorUtils.LogException(ex);
			if (PAUtilities.ObjectDisconnectedOrNoRPCServer(ex))
			{
				PAGlobal.IDApp = null;
				UI.TestableMessageBox("InDesign is not responding. Please start InDesign again and try again.",
					Localizer.Str("InDesign is not responding. Please start InDesign again and try again."),
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			else
			{
				ExceptionReporter.MyExceptionReporter(ex);
			}
			PAUtilities.CleanupAndRelaunchMainForm(options);
		}

		/// <summary>Any other error: reported (logged and shown), then the main form starts again.</summary>
		private static void HandleNonCOMException(Exception ex, OperationOptions options)
		{
			Debug.WriteLine($"{ex.GetType().Name}: {ex.Message}");
			ExceptionReporter.MyExceptionReporter(ex);
			PAUtilities.CleanupAndRelaunchMainForm(options);
		}
	}
}
