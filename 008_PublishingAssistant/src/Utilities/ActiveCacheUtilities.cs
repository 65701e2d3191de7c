/*
 * Keeps the most recently recorded InDesign document, book, job folder and page as static state.
 * RecordActiveNames and RecordActivePage overwrite this state and trace each change. ZipPath and
 * ScrTextName derive their values from whatever the last record call left.
 */
using System;
using System.IO;
using System.Diagnostics;

namespace PublishingAssistant.Utilities
{
    public static class ActiveCacheUtilities
    {
        public static string LastActiveDocFullName { get; set; }
        public static string LastActiveBookFullName { get; set; }
        public static string LastActiveJobPath { get; set; }
        /// <summary>
        /// Private, and written here only by RecordActivePage, so it serves as a change check for
        /// tracing.
        /// </summary>
        private static string LastActivePage { get; set; }

        /// <summary>
        /// The checks run in priority order: document, then book, then job folder. The job folder
        /// gets a trailing backslash so ParseScrTextName finds a separator after the project name.
        /// Returns null when no recorded path lies under the settings folder.
        /// </summary>
        public static string ZipPath
        {
            get
            {
                if (LastActiveDocFullName != null && LastActiveDocFullName.StartsWith(PAGlobal.SettingsFolder, StringComparison.CurrentCultureIgnoreCase))
                    return LastActiveDocFullName;
                if (LastActiveBookFullName != null && LastActiveBookFullName.StartsWith(PAGlobal.SettingsFolder, StringComparison.CurrentCultureIgnoreCase))
                    return LastActiveBookFullName;
                if (LastActiveJobPath != null && LastActiveJobPath.StartsWith(PAGlobal.SettingsFolder, StringComparison.CurrentCultureIgnoreCase))
                    return LastActiveJobPath + "\\";
                return null;
            }
        }

        public static string ScrTextName
        {
            get { return ParseScrTextName(ZipPath); }

        }

        /// <summary>
        /// Removes the settings folder plus a backslash and keeps the text up to the next
        /// backslash. For example, with settings folder C:\S, the path
        /// C:\S\Proj\InDesign\NT\NT.indb gives Proj. A null input gives null.
        /// </summary>
        public static string ParseScrTextName(string zipPath)
        {
            string localPath = zipPath?.Replace(StringUtilities.EnsureEndsWith(PAGlobal.SettingsFolder, @"\"), "");
            return localPath?.Substring(0, localPath.IndexOf(@"\", StringComparison.Ordinal));
        }

        /// <summary>
        /// Builds paths under scrTextPath\InDesign. For example, jobName NT and documentName Matt
        /// give job folder ...\InDesign\NT, book ...\NT\NT.indb and document ...\NT\Matt.indd. With
        /// no job name the book is null and the document sits directly in InDesign.
        /// </summary>
        public static void RecordActiveNames(string scrTextPath, string jobName, string documentName)
        {
            string book;
            string jobDir;
            if (!String.IsNullOrEmpty(jobName))
            {
                jobDir = Path.Combine(scrTextPath, "InDesign", jobName);
                book = Path.Combine(jobDir, jobName + ".indb");
            }
            else
            {
                jobDir = scrTextPath + @"\InDesign\:";
                book = null;
            }
            var doc = !String.IsNullOrEmpty(documentName) ? Path.Combine(scrTextPath, "InDesign", jobName ?? "", documentName + ".indd") : null;
            // Each field is assigned and traced only when its value differs, so repeating a call
            // with the same names logs nothing.
            if (LastActiveDocFullName != doc)
            {
                LastActiveDocFullName = doc;
                if (doc != null)
                    Trace.TraceInformation("Active Doc: {0}", LastActiveDocFullName);
            }
            if (LastActiveBookFullName != book)
            {
                LastActiveBookFullName = book;
                if (book != null)
                    Trace.TraceInformation("Active Book: {0}", LastActiveBookFullName);
            }
            if (LastActiveJobPath != jobDir)
            {
                LastActiveJobPath = jobDir;
                Trace.TraceInformation("Active Job: {0}", LastActiveJobPath);
            }
        }
        public static void RecordActivePage(string page)
        {
            if (LastActivePage != page)
            {
                LastActivePage = page;
                Trace.TraceInformation("Active Page: {0}", LastActivePage);
            }
        }

    }

}
