using Paratext.Data.ProblemReporter;
using PtxUtils;

namespace PublishingAssistant
{
    /// <summary>
    /// A trace listener that prints nothing to the console. For developers, a failure is also
    /// raised as an exception.
    /// </summary>
    class PAReportProblemTraceListener : ReportProblemTraceListener
    {
        /// <summary>
        /// Override this so it doesn't print to the console
        /// </summary>
        public override void Write(string message)
        {

        }

        /// <summary>
        /// Override this so it doesn't print to the console
        /// </summary>
        public override void WriteLine(string message)
        {
        }

        /// <summary>
        /// The base handling always runs first. The extra throw only happens for developers.
        /// </summary>
        public override void Fail(string message, string detailMessage)
        {
            base.Fail(message, detailMessage);
            if (PADeveloper.IsDeveloper)
            {
                try
                {
                    // The exception is caught at once, so it only reaches a debugger that breaks
                    // on thrown exceptions and never stops the program.
                    throw new TraceFailException("Hmmph.");
                }
                catch
                {
                    // If we're throwing an exception within a background thread, it crashes the
                    // app rather than going to the debugger. So we use this logic to elevate it
                    // so the debugger catches it. Yay.
                }
            }
        }

    }
}
