/*
 * Static flags for other code: the logging switches are constant false, and the two test-data
 * switches compare the local date against fixed calendar days.
 */
using System;

namespace PublishingAssistant
{
    public static class Misc
    {
        /// <summary>
        /// Each getter returns a constant, so any branch on these flags takes the false path.
        /// </summary>
        public static bool DoLogging { get { return false; } }
        public static bool DoJavaScriptLogging { get { return false; } }
        public static bool LogLastWords { get { return false; } }

        /// <summary>
        /// DateTime.Today is read on each check, so the result can change between calls when the
        /// local date rolls over midnight.
        /// </summary>
        public static bool TestDataDate { get {
                if (DateTime.Today.Year == 2025) {
                    if (DateTime.Today.Month == 1) {
                        if (DateTime.Today.Day == 25 || DateTime.Today.Day == 24) {
                            return true;
                        }
                    }
                }
            return false;
            } }

        /// <summary>
        /// Same nested year, month and day test against a different pair of days; any other date
        /// falls through to false.
        /// </summary>
        public static bool TestDataAllow01MM { get {
                if (DateTime.Today.Year == 2019) {
                    if (DateTime.Today.Month == 8) {
                        if (DateTime.Today.Day == 21 || DateTime.Today.Day == 22) {
                            return true;
                        }
                    }
                }
                return false;
            } }
    }

}
