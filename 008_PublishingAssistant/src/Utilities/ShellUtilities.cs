/*
 * Opens files with whatever application Windows associates with them, through the shell32
 * ShellExecute call with the desktop window as owner. ShowChangesFile first runs the
 * changes-folder migration step, copies in the default file if the job lacks one, and then opens
 * it the same way.
 */
using System.Windows.Forms;
using System.IO;
using System.Runtime.InteropServices;
using System.Diagnostics;
using Paratext.Data;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public static class ShellUtilities
	{
		[DllImport("user32", EntryPoint = "GetDesktopWindow")]
		static extern int GetDesktopWindow();

		[DllImport("shell32.dll", EntryPoint = "ShellExecute", CharSet = CharSet.Unicode)]
		public static extern int ShellExecute(int hwnd, string lpOperation, string lpFile, string lpParameters, string lpDirectory, int nShowCmd);

		public static void OpenFileInApplication(string filename, string path, string parameters = "")
		{
			try
			{
				ShellExecute(GetDesktopWindow(), "Open", filename, parameters, path, 1/*SW_SHOWNORMAL*/);
			}
			catch
			{
				// Any exception from the call ends here; the dialog reads right to left when the
				// UI is RTL and uses no options otherwise.
				MessageBox.Show(Localizer.Str("Could not find an application to open file: ") +
					filename, "", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1,
					PAGlobal.UiIsRTL ? MessageBoxOptions.RtlReading : 0);
				Trace.TraceInformation("~~~ Could not find an application to open file: " + filename);
			}
		}

		public static void ShowChangesFile(string fileName, Job job)
		{
            // When the migration step returns false, nothing is copied or opened.
            if (!MigrationUtilities.HandleNewChangesFolder(job))
                return;
            // Copy the Changes.txt if it doesn't exist.
            if (!File.Exists(Path.Combine(job.ChangesPath, fileName)))
				FileUtils.CopyFile(Path.Combine(PathUtilities.DefaultFilesFolder, fileName), Path.Combine(job.ChangesPath, fileName), false);
			OpenFileInApplication(fileName, job.ChangesPath);
		}
	}
}
