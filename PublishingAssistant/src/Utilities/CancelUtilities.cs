using System.Windows.Forms;
using NetLoc;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
    /// <summary>
    /// Handles cancelling of long-running operations.
    ///
    /// WARNING: This class and its users assume a single-threaded environment!
    /// Static variables are used for global access.
    /// If any part of this codebase becomes multithreaded, this will need to be made thread-safe
    /// (e.g. by using thread-local storage or passing instance references).
    /// </summary>
    public class CancelUtilities
    {
        public static bool ProgressCancel;
        private static bool blockClicking;

        public static bool BlockClicking
        {
            get { return blockClicking; }
            set
            {
                blockClicking = value;
            }
        }

        public static void CheckCancel()
        {
            // Skip cancel checks during tests (any automated tests should be too quick to need them).
            // If a test needs to specifically test cancel, it can set TestMode = false.
            if (UI.TestMode) return;

            // The flag is cleared before throwing so the next long operation does not cancel
            // itself straight away.
            if (SafeCheckCancel())
            {
                ProgressCancel = false;
                throw new PACancelledException("User cancelled the operation.", Localizer.Str("User cancelled the operation.", "", "", ""));
            }
        }

        public static bool SafeCheckCancel()
        {
            // The pending UI messages must be pumped first, or a Cancel click would never reach
            // the flag while this thread is busy.
            DoEventsWithoutClicking();
            return ProgressCancel;
        }

        public static void DoEventsWithoutClicking()
        {
            // Callers are expected to set BlockClicking beforehand, since DoEvents lets other
            // clicks run in the middle of the operation; the check only traces and still pumps
            // messages.
            if (!BlockClicking)
                ErrorUtils.FirstTimeTraceFail("Clicking should already be blocked. #3");
            Application.DoEvents();
        }
    }
}
