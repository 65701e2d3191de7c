/*
 * Exposes read-only global switches: four diagnostic flags that are always false, and three flags
 * that are true only when the local system date falls on one of two hard-coded consecutive days.
 */
using System;

namespace PublishingAssistant
{
    public static class Misc
    {
        /// <summary>
        /// Returns a constant false, so any code that checks it takes the non-logging path.
        /// </summary>
        public static bool DoLogging
        {
            get { return false; }
        }
        public static bool PauseForID
        {
            get { return false; }
        }
        public static bool DoJavaScriptLogging
        {
            get { return false; }
        }
        public static bool LogLastWords
        {
            get { return false; }
        }
        /// <summary>
        /// Re-read from the local DateTime.Today on every access, so within one run the result can
        /// change at midnight.
        /// </summary>
        public static bool TestDataDate
        {
            get
            {
                return (DateTime.Today.Year == 2025 && DateTime.Today.Month == 4 &&
                    (DateTime.Today.Day == 10 || DateTime.Today.Day == 11));
            }
        }
        public static bool TestDataAllow01MM
        {
            get
            {
                return (DateTime.Today.Year == 2025 && DateTime.Today.Month == 3 &&
                    (DateTime.Today.Day == 3 || DateTime.Today.Day == 4));
            }
        }
        public static bool TestDataAllowFormattingChanges
        {
            get
            {
                return (DateTime.Today.Year == 2023 && DateTime.Today.Month == 7 &&
                    (DateTime.Today.Day == 26 || DateTime.Today.Day == 27));
            }
        }
    }
}
