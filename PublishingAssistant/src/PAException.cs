using System;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace PublishingAssistant
{
    /// <summary>
    /// Base exception of all exceptions that have a user visible message
    /// </summary>
    public class PAException : Exception
    {
        /// <summary>
        /// Both texts are kept: the English one is passed to the base Exception for logs, and the
        /// localized one is shown to the user.
        /// </summary>
        protected readonly string localizedMessage;
        protected readonly string englishMessage;

        /// <summary>
        /// Initializes a new instance of the <see cref="PAException"> class.
        /// </summary>
        /// <param name="englishMessage">The message to be displayed in English</param>
        /// <param name="localizedMessage">The message to be displayed to a user</param>
        protected PAException(string englishMessage, string localizedMessage)
            : base(englishMessage)
        {
            this.localizedMessage = localizedMessage;
            this.englishMessage = englishMessage;
        }

        public virtual void ReportToUser()
        {
            // A message box must be shown from the UI thread, so calling this from a worker thread
            // fails the assert.
            System.Diagnostics.Trace.Assert(ProgressUtils.OnMainUiThread);
            // The exception is logged before the modal box opens, so the record exists even if the
            // user never closes the dialog.
            ErrorUtils.LogException(this);
            // Both the English and localized texts are passed; the localized one gets the support
            // guidance appended.
            UI.TestableMessageBox(
                englishMessage,
                localizedMessage + "\n\n" + Localizer.Str("If you need assistance, contact your support provider. If you think the above message is mistaken, use Help > Report A Problem."),
                Localizer.Str("Publishing Assistant"),
                MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
