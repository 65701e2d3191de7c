/*
 * Opens files with the application Windows associates with them and shows a localized error when
 * that fails. ShowChangesFile first seeds a missing changes file from the default files folder, so
 * the user always has something to open.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;

namespace PublishingAssistant.Utilities
{
    public static class ShellUtilities
    {
        [DllImport("user32")]
        static extern int GetDesktopWindow();

        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        public static extern int ShellExecute(int hwnd, string lpOperation,
            string lpFile, string lpParameters, string lpDirectory, int nShowCmd);

        public static void OpenFileInApplication(string filename, string path, string parameters = "")
        {
            bool opened;
            try
            {
                // ShellExecute reports failure with a return value of 32 or less
                opened = ShellExecute(GetDesktopWindow(), "Open", filename, parameters, path, 1) > 32;
            }
            catch
            {
                // Any exception from the native call counts as a failure, so the user sees the
                // same message.
                opened = false;
            }
            if (!opened)
            {
                string msg = String.Format("Could not find an application to open file: {0}", filename);
                string msgloc = String.Format(Localizer.Str("Could not find an application to open file: {0}"), filename);
                UI.TestableMessageBox(msg, msgloc, null, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public static void ShowChangesFile(string fileName, Job job)
        {
            // The default copy happens only when the job lacks the file, and overwrite is false,
            // so a user's edited changes file is never replaced. The file is then opened by name
            // with the changes directory as the working directory.
            if (!File.Exists(Path.Combine(job.ChangesDirectory, fileName)))
                FileUtils.CopyFile(Path.Combine(PathUtilities.DefaultFilesFolder, fileName), 
                    Path.Combine(job.ChangesDirectory, fileName), false);
            OpenFileInApplication(fileName, job.ChangesDirectory);
        }
    }
}
