/*
 * Handles main-form menu selections for running a C# script file, opening job, project and
 * template folders, editing settings text, and forcing the active job to be downloaded again from
 * the cloud. Each handler passes a lambda or method group to one of the form's execution helpers:
 * ShowConsoleWindow, PageToolsExecute, PageToolsExecuteWithoutInDesign or
 * PageToolsExecuteStartingInDesign. The real work is done by MenuUtilities, IDUtilities and
 * ActiveCacheUtilities. The script handler builds a ConsoleWindow from the chosen file and returns
 * it to its helper. The form's Dispose override also lives here.
 */
#region Imported Libraries

using InDesign;
using NetLoc;
using PublishingAssistant.PAScripting;
using PublishingAssistant.Properties;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

#endregion


namespace PublishingAssistant.PAForms
{
	public partial class PublishingAssistantForm : Form
	{
		#region ScriptsToolStripMenuItem_Click            /* Event handler for Scripts->Run menu selection */
		/// <summary>
		/// Handle request to run a script by opening a C# script file
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void ScriptsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The lambda's return value goes back to ShowConsoleWindow, and it stays null when the
			// user cancels the file dialog.
			ShowConsoleWindow(() =>
			{
				ConsoleWindow consoleWindow = null;

				//*********************************************************************************
				// Let the user pick a script file and open it in a console window.
				//*********************************************************************************

				// Get the script file.
				OpenFileDialog ofDialog = new OpenFileDialog
				{
					FileName = "Select a script file",
					Filter = "C# Script files (*.csx)|*.csx",
					Title = "Run script file"
				};

				// Only an OK result goes on to read the file, so cancelling or closing the dialog
				// returns null.
				if (ofDialog.ShowDialog() == DialogResult.OK)
				{
					string scriptFile = ofDialog.FileName;

					// Read the text of the script; the script's folder is used as the working directory.
					string script = File.ReadAllText(scriptFile);
					// GetDirectoryName drops the file name from the dialog's path, so a file at
					// Scripts\a.csx yields Scripts.
					string workingDir = Path.GetDirectoryName(scriptFile);

					// System assemblies come first and the PA assemblies are appended after them.
					// ToList gives a list that AddRange can extend before it is turned back into
					// an array.
					var tempAssemblies = AssemblyProvider.GetSystemAssemblies().ToList();
					tempAssemblies.AddRange(AssemblyProvider.GetPAAssemblies());

					// Both the script text and its file path are passed, along with the merged
					// references. An empty string array, not null, fills the last parameter.
					consoleWindow = new ConsoleWindow(script, false, null, workingDir, scriptFile, tempAssemblies.ToArray(), new string[0]);
				}
				return consoleWindow;
			});
		}
		#endregion

		#region UiOpenJobFolderToolStripMenuItem_Click    /* Event handler for Page Tools->Open Job Folder */
		private void uiOpenJobFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				MenuUtilities.OpenJobFolder();
			});
		}
		#endregion

		#region UiOpenProjectFolderToolStripMenuItem_Click     /* Event handler for paged Tools->Open Project Folder */
		private void uiOpenProjectFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				MenuUtilities.OpenProjectFolder();
			});
		}
		#endregion

		#region UiOpenTemplateFolderToolStripMenuItem_Click  /* Event handler for Page Tools->Open Template Folder */
		private void uiOpenTemplateFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Unlike the handlers around it, this one passes a method group to
			// PageToolsExecuteWithoutInDesign instead of wrapping a call in a lambda for
			// PageToolsExecute.
			PageToolsExecuteWithoutInDesign(MenuUtilities.OpenTemplateFolder);
		}

		#endregion

		#region UiEditCurrentTxtToolStripMenuItem_Click   /* Event handler for Page Tools->Edit Main Settings for this job */
		private void uiEditCurrentTxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				MenuUtilities.EditCurrentTxt();
			});
		}
		#endregion

		#region UiEditCurrentTxtChildrenToolStripMenuItem_Click  /* Event handler for Page Tools->Edit Main Settings for this job and All Children */
		private void uiEditCurrentTxtChildrenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				MenuUtilities.EditCurrentTxtChildren();
			});
		}
		#endregion

		#region UiEditCurrentTxtAndChildrenToolStripMenuItem_Click  /* Event handler for Page Tools->Edit Main Settings and Children Settings for this job and All Children */
		private void uiEditCurrentTxtAndChildrenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				MenuUtilities.EditCurrentTxtAndChildren();
			});
		}
		#endregion

		#region UiEditTemplateToolStripMenuItem_Click     /* Event handler for Page Tools->Edit Main Settings for template for this job */
		private void uiEditTemplateToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				throw new InvalidPADataException("This feature is under development.",
										@"This feature is under development.".Loc());
			});
		}
		#endregion      

		#region UiEditTemplateChildrenToolStripMenuItem_Click  /* Event handler for Page Tools->Edit Main Settings for All Children */
		private void uiEditTemplateChildrenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				throw new InvalidPADataException("This feature is under development.",
										@"This feature is under development.".Loc());
			});
		}
		#endregion

		#region UiEditTemplateAndChildrenToolStripMenuItem_Click  /* Event handler for Page Tools->Edit Main Settings and Children for All Children */
		private void uiEditTemplateAndChildrenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(() =>
			{
				throw new InvalidPADataException("This feature is under development.",
										@"This feature is under development.".Loc());
			});
		}
		#endregion

		#region UiOverwriteThisJobToolStripMenuItem_Click /* Event handler for Page Tools->Force re-download from Cloud */
		private void UiOverwriteThisJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(() =>
			{
				// If InDesign is still not running at this point, the handler returns quietly
				// without raising an error.
				if (!IDUtilities.IsIDAppRunning())
					return;

				// The error is raised only when no documents and no books are open, so one open
				// document is enough to pass this check.
				if (PAGlobal.IDApp.Documents.Count <= 0 &&
					PAGlobal.IDApp.Books.Count <= 0)
				{
					throw new InvalidPADataException("You must have an InDesign book open in order to download a job from the cloud.",
									   @"You must have an InDesign book open in order to download a job from the cloud.".Loc());
				}

				// Get the currently active Job and use that for the Force Re-download.
				Job sJob;
				// The out parameter receives the active job, which is handed straight to
				// ForceOverwriteFromCloud. That call is reached only if this line returns
				// normally.
				ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out sJob);

				MenuUtilities.ForceOverwriteFromCloud(sJob);
			});
		}
		#endregion

		#region Dispose                                   /* Clean up any resources being used */
		protected override void Dispose(bool disposing)
		{
			// The designer components are released only on an explicit Dispose, when disposing is
			// true, and only if any were created.
			if (disposing && components != null)
			{
				components.Dispose();
			}
			// The base Form cleanup runs on every path, whether or not components existed.
			base.Dispose(disposing);
		}
		#endregion
	}
}
