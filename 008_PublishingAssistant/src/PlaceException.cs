/*
 * Exception types that pass an English and a localized message to PAException.
 * PACancelledException and QuietPACancel override ReportToUser. Each asserts it is running on the
 * main UI thread, logs itself, then shows the localized message in a box: an error box for
 * PACancelledException, an information box for QuietPACancel.
 */
using System;

namespace PublishingAssistant
{
	public class PlaceException : PAException
	{

		public PlaceException(string englishMessage, string localizedMessage)
			: base(englishMessage, localizedMessage)
		{
		}

	}

	public class PACancelledException : PAException
	{ 
		public PACancelledException(string englishMessage, string localizedMessage)
			: base(englishMessage, localizedMessage)
		{
		}


		public override void ReportToUser()
		{
			System.Diagnostics.Trace.Assert(PtxUtils.Progress.ProgressUtils.OnMainUiThread);

			PtxUtils.ErrorUtils.LogException(this);
			System.Windows.Forms.MessageBox.Show(localizedMessage,
				NetLoc.Localizer.Str("Publishing Assistant"),
				System.Windows.Forms.MessageBoxButtons.OK,
				System.Windows.Forms.MessageBoxIcon.Error);
		}
	}

	public class QuietPACancel : PAException
	{
		public QuietPACancel(string englishMessage, string localizedMessage)
			: base(englishMessage, localizedMessage)
		{
		}

		public override void ReportToUser()
		{
			System.Diagnostics.Trace.Assert(PtxUtils.Progress.ProgressUtils.OnMainUiThread);

			PtxUtils.ErrorUtils.LogException(this);
			// A blank localized message makes the cancel silent apart from the log entry.
			if (!string.IsNullOrWhiteSpace(localizedMessage)) { 
				System.Windows.Forms.MessageBox.Show(localizedMessage,
					NetLoc.Localizer.Str("Publishing Assistant"),
					System.Windows.Forms.MessageBoxButtons.OK,
					System.Windows.Forms.MessageBoxIcon.Information);
			}
		}
	}
}
