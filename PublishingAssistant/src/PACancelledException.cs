using System;
using System.Diagnostics;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace PublishingAssistant
{
    /// <summary>
    /// Reports a cancellation with an error icon after logging it.
    /// </summary>
    public class PACancelledException : PAException
	{
        public PACancelledException(string englishMessage,
            string localizedMessage) :
            base(englishMessage, localizedMessage)
        {
        }

        /// <summary>
        /// Reports the exception by showing it to the user and logging it.
        /// </summary>
        public override void ReportToUser()
        {
            Trace.Assert(ProgressUtils.OnMainUiThread);
            // Record the exception for debugging.
            ErrorUtils.LogException(this);

            // The Hand icon marks this cancellation as an error, unlike the Asterisk used for a
            // quiet cancel.
            UI.TestableMessageBox(englishMessage, localizedMessage, Localizer.Str("Publishing Assistant"),
                                  MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }
    }

	public class QuietPACancel : PAException
    {
        public QuietPACancel(string englishMessage = "",
            string localizedMessage = "") :
            base(englishMessage, localizedMessage)
        {
        }

        /// <summary>
        /// Reports the exception by showing it to the user and logging it.
        /// </summary>
        public override void ReportToUser()
        {
            // Reporting shows a message box, so it has to run on the main UI thread.
            Trace.Assert(ProgressUtils.OnMainUiThread);
            // Record the exception for debugging.
            ErrorUtils.LogException(this);

            // messageForReporting might be zero length for a quiet cancel.
            if (!String.IsNullOrWhiteSpace(this.localizedMessage))
            {
                UI.TestableMessageBox(englishMessage, localizedMessage, Localizer.Str("Publishing Assistant"),
                                      MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
    }

    public class PACorruptedFileException : PAException
    {
        public PACorruptedFileException(string englishMessage,
            string localizedMessage) :
            base(englishMessage, localizedMessage)
        {
        }
    }
}
