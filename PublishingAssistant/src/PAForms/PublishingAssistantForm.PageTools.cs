/*
 * Menu handlers of the main form send each page tool through one of the PageToolsExecute wrappers,
 * which share a re-entry guard (CancelUtilities.BlockClicking), a cleared InDesign object cache
 * and the InitTask/FinalizeTask bracket. The main wrapper requires InDesign to be running and runs
 * the command with the InDesign user name set to "PA_BOT". It then accepts tracked changes on
 * whatever the command returns (page, document, book or list of documents) and restores the
 * registered user name in a finally block. Errors are split by type: PAException goes to the user,
 * COM and other exceptions go to separate handlers, and the main form is then cleaned up and
 * relaunched. The Click* commands validate the active document, enforce job-type restrictions by
 * throwing InvalidPADataException, and return the InDesign object whose changes should be
 * accepted. Defining TRACE keeps the Trace.Assert calls in this file active.
 */
#define TRACE

using Microsoft.Win32;
using Newtonsoft.Json;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Feedback;
using Paratext.Data.Languages;
using Paratext.Data.ProblemReporter;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.Users;
using PtxUtils;
using PtxUtils.Progress;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Threading;
using System.Windows.Forms;
using OpenFileDialog = System.Windows.Forms.OpenFileDialog;

namespace PublishingAssistant.PAForms
{
	public partial class PublishingAssistantForm : Form
	{
		#region GenerateIllustrationReportUpdateList

		/// <summary>
		/// Runs without needing a job open in InDesign. The file dialog starts in
		/// initialFileVersionFolder, the release name read from the chosen file is shown, and the
		/// chosen file's folder is remembered for the next use; cancelling leaves the remembered
		/// folder unchanged.
		/// </summary>
		private void DetermineInDesignFileVersionToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// This command should *not* be executed inside InDesign.
			PageToolsExecuteWithoutInDesign(() =>
			{
				// Show a select document to open.
				using (OpenFileDialog ofDlg = new OpenFileDialog())
				{
					ofDlg.CheckFileExists = true;
					ofDlg.CheckPathExists = true;
					ofDlg.DefaultExt = "indd, *.indb";
					ofDlg.Filter = "InDesign Files|*.indd; *.indb";
					ofDlg.InitialDirectory = this.initialFileVersionFolder;
					ofDlg.Title = Localizer.Str("Select InDesign File");

					// Get the PA version for this file.
					if (FormUtilities.PAShowDialog(ofDlg, this) != DialogResult.Cancel)
					{
						string paVersion = IDUtilities.GetIdFileReleaseName(ofDlg.FileName);
						// The English text and the localized text are passed together, the same
						// pairing used by every message box and InvalidPADataException in this
						// file.
						string paVersionEn = string.Format("File Version = {0}", paVersion);
						string paVersionLocalized = string.Format(Localizer.Str("File Version = {0}"), paVersion);
						UI.TestableMessageBox(paVersionEn, paVersionLocalized, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

						// Set the initial folder to the desired initial directory the next time we use this.
						initialFileVersionFolder = Paratext.Data.FileUtils.GetFolderName(ofDlg.FileName);
					}
				}
			});
		}

		#endregion

		private void UserEditDocumentMetadataToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The PageToolsExecute overload is chosen by the signature of the method group passed
			// in.
			PageToolsExecute(UserEditDocumentMetadata);
		}

		#region ProduceAugmentedRealityJSON

		private void ProduceAugmentedRealityJSONToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(ProduceAugmentedRealityJSON);
		}

		private void ResetIllustrationTags_Click(object sender, EventArgs e)
		{
			PageToolsExecute(ResetIllustrationTags);
		}

		#endregion

		#region PageToolsExecute

		/// <summary>
		/// Central wrapper for commands that need InDesign. Order matters: guard against re-entry,
		/// clear the cache, InitTask, check that InDesign is running, swap the user name, run the
		/// action, accept changes, then FinalizeTask. The user name and BlockClicking are restored
		/// in finally blocks whatever happens.
		/// </summary>
		private void PageToolsExecute(Func<OperationOptions, object> action)
		{
			// With TRACE defined, this assertion fires if a command is started off the UI thread.
			Trace.Assert(ProgressUtils.OnMainUiThread);

			// A second click while a command is running is ignored silently rather than queued.
			if (CancelUtilities.BlockClicking)
				return;

			IDObjectCacheContext.ProcessInSafeIDCache(() =>
			{
				OperationOptions options = new OperationOptions();
				// Set to true only after FinalizeTask succeeds. The finally block uses it to
				// rethrow a failure to restore the user name only when the command itself
				// completed, so an error that was already reported is not followed by a second
				// one.
				bool checkForMyErrors = false;
				// Set inside the cache callback and cleared only in the innermost finally below,
				// so every exit path releases the guard.
				CancelUtilities.BlockClicking = true;

				try
				{
					// Clearing first keeps cached InDesign objects from an earlier command from
					// being reused.
					IDObjectCache.ClearCache();

					// FinalizeTask is called before the throw to balance this InitTask. The
					// PAException thrown below is caught by the handler further down, which
					// reports it and relaunches the main form.
					PAUtilities.InitTask(true);
					if (!IDUtilities.IsIDAppRunning())
					{
						PAUtilities.FinalizeTask(true, options);
						throw new InvalidPADataException("A job must be open in InDesign in order to perform this operation.",
							Localizer.Str("A job must be open in InDesign in order to perform this operation."));
					}

					// Edits made by the action are recorded under this user name until the finally
					// block puts back the registered user's name.
					PAGlobal.IDApp.UserName = "PA_BOT";

					// Results are dispatched by type. A list of document paths, a book and a
					// document accept changes directly; a page accepts them with errors ignored.
					// Anything else, including the null that ClickExportToUSFM always returns,
					// accepts nothing.
					var result = action(options);
					if (result is List<string> documents)
						IDUtilities.AcceptAllChanges(documents);
					else if (result is InDesign.Book book)
						IDUtilities.AcceptAllChanges(book);
					else if (result is InDesign.Document document)
						IDUtilities.AcceptAllChanges(document);
					else if (result is InDesign.Page resultPage)
					{
						// This attempts to accept the tracked changes (if any), but we don't
						// want to cause a failure if there is a problem (it isn't mission
						// critical).
						ErrorUtils.IgnoreErrors("Accepting the changes isn't mission critical.", () =>
						{
							// Only the page case is wrapped in IgnoreErrors, so a failure here
							// does not skip FinalizeTask.
							IDUtilities.AcceptAllChanges(resultPage);
						});
					}
					PAUtilities.FinalizeTask(true, options);
					// Reached only when the action, the change acceptance and FinalizeTask all
					// returned without throwing.
					checkForMyErrors = true;
				}
				catch (PAException ex)
				{
					// The thread name is written so errors from worker threads can be told apart
					// in debug output.
					Debug.WriteLine($"{ex.GetType().Name} on {Thread.CurrentThread.Name}: {ex.Message}");
					ex.ReportToUser();
					PAUtilities.CleanupAndRelaunchMainForm(options);
				}
				catch (COMException ex)
				{
					// COM errors come from the InDesign automation link and have their own
					// handler.
					HandleCOMException(ex, options);
				}
				catch (AggregateException ae)
				{
					ErrorUtils.FirstTimeTraceFail("AggregateExceptions still happen.");

					// With zero or several inner exceptions, the aggregate is logged and a
					// NotSupportedException is reported. It is thrown and caught on the spot so it
					// carries a stack trace. Execution then falls through to inspect the first
					// inner exception. With zero inner exceptions, FirstOrDefault yields null, so
					// both type checks fail and the aggregate itself reaches
					// HandleNonCOMException.
					if (ae.InnerExceptions.Count != 1)
					{
						ErrorUtils.LogException(ae);
						try
						{
							throw new NotSupportedException("PA only supports handling one inner exception.");
						}
						catch (NotSupportedException ex)
						{
							HandleNonCOMException(ex, options);
						}
					}

					if (ae.InnerExceptions.FirstOrDefault() is PAException pae)
					{
						Debug.WriteLine($"Aggregate {pae.GetType().Name} on {Thread.CurrentThread.Name}: {pae.Message}");
						pae.ReportToUser();
						PAUtilities.CleanupAndRelaunchMainForm(options);
						// Returns from the cache callback only; the finally block below still
						// runs.
						return;
					}

					if (ae.InnerExceptions.FirstOrDefault() is COMException comEx)
					{
						HandleCOMException(comEx, options);
					}
					else
					{
						HandleNonCOMException(ae, options);
					}
				}
				catch (Exception ex)
				{
					HandleNonCOMException(ex, options);
				}
				finally
				{
					try
					{
						// Restoring the name can fail if InDesign has gone away. Inside the
						// handlers below, checkForMyErrors decides whether that failure is
						// rethrown or only logged.
						PAGlobal.IDApp.UserName = RegistrationInfo.DefaultUser.Name;
					}
					catch (COMException ex)
					{
						ErrorUtils.LogException(ex);
						// A disconnected object or missing RPC server means InDesign is no longer
						// reachable, so that case is logged but never rethrown.
						if (checkForMyErrors && !PAUtilities.ObjectDisconnectedOrNoRPCServer(ex))
						{
							throw;		// Just rethrow this because the original exception happened in COM land.
						}
					}
					catch (Exception ex)
					{
						ErrorUtils.LogException(ex);
						if (checkForMyErrors)
							throw;
					}
					finally
					{
						// The guard should still be set here. If it is not, a one-time trace
						// reports it, and the guard is cleared either way.
						if (!CancelUtilities.BlockClicking)
							ErrorUtils.FirstTimeTraceFail("BlockClicking should be true. #3");
						CancelUtilities.BlockClicking = false;
						FormUtilities.FrontForm(this);
					}
				}

				return;
			});

			// Runs after the whole cache callback has returned, including every error path.
			FormUtilities.FrontForm(PAGlobal.PublishingAssistantForm);

		}

		/// <summary>
		/// GetKeyState returns a negative value while a key is down, so each flag is true only if
		/// that modifier is held when the command starts. Keys.Menu is the Alt key. In test mode
		/// all three flags are false.
		/// </summary>
		private void PageToolsExecute(Func<bool, bool, bool, OperationOptions, object> action)
		{
			bool shiftKey = UI.TestMode ? false : FormUtilities.GetKeyState((int)Keys.ShiftKey) < 0;
			bool controlKey = UI.TestMode ? false : FormUtilities.GetKeyState((int)Keys.ControlKey) < 0;
			bool altKey = UI.TestMode ? false : FormUtilities.GetKeyState((int)Keys.Menu) < 0;

			PageToolsExecute(action, shiftKey, controlKey, altKey);
		}

		/// <summary>
		/// Captures the modifier flags in a closure so the options-only core wrapper can run the
		/// command.
		/// </summary>
		private void PageToolsExecute(Func<bool, bool, bool, OperationOptions, object> action, bool shiftKey, bool controlKey, bool altKey)
		{
			PageToolsExecute((options) =>
			{
				return action(shiftKey, controlKey, altKey, options);
			});
		}

		/// <summary>
		/// Adapts a parameterless command; its return value still drives change acceptance.
		/// </summary>
		private void PageToolsExecute(Func<object> action)
		{ 
			PageToolsExecute((options) =>
			{
				return action();
			});
		}

		/// <summary>
		/// Adapts a void command by returning null, so no tracked changes are accepted afterwards.
		/// </summary>
		private void PageToolsExecute(Action action)
		{
			PageToolsExecute((options) =>
			{
				action();
				return null;
			});
		}

		/// <summary>
		/// Execute an action that does not use the IDApp at all. This is a special variant of the PageToolsExecute used for commands that may be executed without the jobs open in InDesign.
		/// </summary>
		private static void PageToolsExecuteWithoutInDesign(Action action)
		{
			// Unlike the core wrapper, this has no BlockClicking guard, no cache context, no
			// InDesign check and no user-name swap, and it finalizes with false instead of true.
			OperationOptions options = new OperationOptions();
			Trace.Assert(ProgressUtils.OnMainUiThread);
			try
			{
				PAUtilities.InitTask(true);
				action();
				PAUtilities.FinalizeTask(false, options);
			}
			catch (PAException ex)
			{
				ex.ReportToUser();
				PAUtilities.CleanupAndRelaunchMainForm(options);
			}
			catch (Exception ex)
			{
				// Exceptions other than PAException go straight to the default error reporter, not
				// the COM/non-COM handlers.
				ErrorReporter.Default.ReportException(ex);
				PAUtilities.CleanupAndRelaunchMainForm(options);
			}

			FormUtilities.FrontForm(PAGlobal.PublishingAssistantForm);
		}

		/// <summary>
		/// Execute an action that uses the IDApp and will starting InDesign if it isn't already started. This is a special variant of the PageToolsExecute used for commands that may be executed without the jobs open in InDesign.
		/// </summary>
		private static void PageToolsExecuteStartingInDesign(Action action)
		{
			// Shares the re-entry guard and cache clearing with the core wrapper but has no
			// InDesign-running check, no user-name swap and no acceptance of changes.
			Trace.Assert(ProgressUtils.OnMainUiThread);

			if (CancelUtilities.BlockClicking)
				return;

			IDObjectCacheContext.ProcessInSafeIDCache(() =>
			{
				OperationOptions options = new OperationOptions();
				CancelUtilities.BlockClicking = true;

				try
				{
					IDObjectCache.ClearCache();
					PAUtilities.InitTask(true);
					action();
					PAUtilities.FinalizeTask(true, options);
				}
				catch (PAException ex)
				{
					ex.ReportToUser();
					PAUtilities.CleanupAndRelaunchMainForm(options);
				}
				catch (Exception ex)
				{
					ErrorReporter.Default.ReportException(ex);
					PAUtilities.CleanupAndRelaunchMainForm(options);
				}
				finally
				{
					if (!CancelUtilities.BlockClicking)
						ErrorUtils.FirstTimeTraceFail("BlockClicking should be true. #3");
					// Cleared in finally so an exception from the action does not leave menu
					// clicks blocked.
					CancelUtilities.BlockClicking = false;
				}
			});

			FormUtilities.FrontForm(PAGlobal.PublishingAssistantForm);
		}

		#endregion

		/// <summary>
		/// Replaces the whole content of the release-stage file with the given string. The change
		/// only takes effect after a restart, as the message states.
		/// </summary>
		private static void SetReleaseStage(string stage)
		{
			File.WriteAllText(PathUtilities.ReleaseStagePath(), stage);
			UI.TestableMessageBox("You need to restart Publishing Assistant for this change to take effect.",
				Localizer.Str("You need to restart Publishing Assistant for this change to take effect."), Localizer.Str("Publishing Assistant"),
				MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		private void uiReleaseStageNormal_Click(object sender, EventArgs e)
		{
			// An empty string marks the normal release stage.
			SetReleaseStage("");
		}

		private void uiReleaseStageBeta_Click(object sender, EventArgs e)
		{
			SetReleaseStage("Beta");
		}

		private void CreateIllustrationReportToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(CreateIllustrationReport);
		}

		private void releaseStageToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			// Check marks follow the stored stage. A value other than "" or "Beta" leaves both
			// items unchecked.
			string stage = GetReleaseStage();
			uiReleaseStageNormal.Checked = stage == "";
			uiReleaseStageBeta.Checked = stage == "Beta";
		}

        private void MenuToolStripMenuItem_DropDownOpened(object sender, EventArgs e)
        {
			// Set each time the top menu opens; per the inline note, the value is in milliseconds
			// (1000 × 60 = 60000).
			FontCatalog.waitForIdling = 1000 * 60;		// 60 seconds
        }

        private void EditToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				try
				{
					ActiveCacheUtilities.GetActiveObjects(out PADocument doc, out PABook book, out Job activeJob);
					// Every Changes-file editor requires an active job. The current/template items
					// also need matching files to exist.
					bool enabled = activeJob != null;

					EditAllChangesFilesToolStripMenuItem.Enabled = enabled;
					EditChangestxtToolStripMenuItem.Enabled = enabled;
					EditUndoChangestxtToolStripMenuItem.Enabled = enabled;
					EditFinalChangestxtToolStripMenuItem.Enabled = enabled;
					EditHeaderChangestxtToolStripMenuItem.Enabled = enabled;
					EditCaptionChangestxtToolStripMenuItem.Enabled = enabled;

					bool anyCurrent = false;		// Current.txt file exists.
					bool anyMultiCurrent = false;   // There is more than one current*.txt file.
					bool anyTemplate = false;       // The selected stylesheet file exists.
					bool anyMultiTemplate = false;  // There are .istyp files related to the selected stylesheet.

					if (enabled)
					{
						string jobDirectory = activeJob.JobDirectory;

						// The count includes current.txt itself, so more than one means at least
						// one other match. Example: current.txt plus current_2.txt gives 2, which
						// enables the children items.
						if (File.Exists(Path.Combine(jobDirectory, "current.txt")))
						{
							anyCurrent = true;
							anyMultiCurrent = Directory.EnumerateFiles(jobDirectory, "current*.txt").Count() > 1;
						}

						// Check to see if we've selected a template(s). Also, find out if this template has additional related files.
						string stylesheetFilename = activeJob.JobSpecs.GetValue("ppUseSavedStylesheet");
						// "Current" and "None" are setting values that name no stylesheet file, so
						// the template items stay disabled.
						if (stylesheetFilename != "Current" && stylesheetFilename != "None")
						{
							if (stylesheetFilename.EndsWith(".isty", StringComparison.Ordinal))
							{
								if (File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, stylesheetFilename)))
								{
									anyTemplate = true;
									// Example: "MyStyle.isty" gives base "MyStyle" and pattern
									// "MyStyle*.istyp". The related items are enabled if any such
									// file is in the styles directory.
									string stylesheetFilenameBase = stylesheetFilename.Substring(0, stylesheetFilename.Length - ".isty".Length);
									string pattern = stylesheetFilenameBase + "*.istyp";
									anyMultiTemplate = Directory.EnumerateFiles(PathUtilities.StylesAndTemplatesDirectory, pattern).Any();
								}
							}
							else if (stylesheetFilename.EndsWith(".tb", StringComparison.Ordinal))
							{
								// A ".tb" setting maps to a prefixed stylesheet name. Example:
								// "Gen.tb" becomes "tb_Gen.isty", then base "tb_Gen" and pattern
								// "tb_Gen*.istyp".
								stylesheetFilename = "tb_" + stylesheetFilename.Substring(0, stylesheetFilename.Length - 3) + ".isty";
								if (File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, stylesheetFilename)))
								{
									anyTemplate = true;
									string stylesheetFilenameBase = stylesheetFilename.Substring(0, stylesheetFilename.Length - ".isty".Length);
									string pattern = stylesheetFilenameBase + "*.istyp";
									anyMultiTemplate = Directory.EnumerateFiles(PathUtilities.StylesAndTemplatesDirectory, pattern).Any();
								}
							}
						}
					}

					// Both "children" and "and children" items share one flag, so they are always
					// enabled together.
					uiEditCurrentTxtToolStripMenuItem.Enabled = anyCurrent;
					uiEditCurrentTxtChildrenToolStripMenuItem.Enabled = anyMultiCurrent;
					uiEditCurrentTxtAndChildrenToolStripMenuItem.Enabled = anyMultiCurrent;
					uiEditTemplateToolStripMenuItem.Enabled = anyTemplate;
					uiEditTemplateChildrenToolStripMenuItem.Enabled = anyMultiTemplate;
					uiEditTemplateAndChildrenToolStripMenuItem.Enabled = anyMultiTemplate;
				}
				catch (PAException ex)
				{
					// Only PAException is handled here; other exceptions are left to
					// CatchClickExceptions.
					ex.ReportToUser();
				}
			});
		}

		private void PrepareAndSubmitPODBundleToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(SubmitPODJobForm.PrepareAndSubmit);
		}

		private void ToolStripButtonExMarginalVerses_Click(object sender, EventArgs e)
		{
			PageToolsExecute(RebuildMarginalVerses);
		}

		private void ToolStripButtonExMarginalVersesAll_Click(object sender, EventArgs e)
		{
			PageToolsExecute(RebuildMarginalVersesAll);
		}

		private void ThrowExceptionToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// These job-level commands go through the variant that does not require a job to be
			// open first.
			PageToolsExecuteStartingInDesign(DebugUtilities.ThrowException);
		}

		private void MigrateJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(FormUtilities.RunDialogAction<MigrateJobForm>());
		}

		private void CopyJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(FormUtilities.RunDialogAction<CopyJobForm>());
		}

		private void OpenJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(ClickOpenPAJob);
		}

		private void OpenInDesignToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(FormUtilities.RunDialogAction<OpenIDForm>());
		}

		#region Click PA commands

		/// <summary>
		/// Always returns null, so the wrapper accepts no tracked changes after an export.
		/// </summary>
		private static object ClickExportToUSFM()
		{
			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickExportToUSFM");
			bool showNoDocumentOpenMessage = true;

			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			// Documents.Count is tested first, so validation is skipped when nothing is open, and
			// the message below is shown.
			if (PAGlobal.IDApp.Documents.Count > 0 &&
				ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job activeJob))
			{
				// Custom layout jobs are refused by throwing, which the wrapper reports as a
				// PAException.
				if (doc.Preferences.StudyBible)
				{
					throw new InvalidPADataException("It is not possible to export USFM from a custom layout job.",
						Localizer.Str("It is not possible to export USFM from a custom layout job."));
				}
				UsageUtilities.TrackProjectUsage(doc.Preferences, "ExportUSFM");
				ExportToPtw.Export(doc, book, activeJob);
				// Clearing the flag is the only way to skip the "no document" message. It is
				// reached only after a successful export.
				showNoDocumentOpenMessage = false;
			}

			if (showNoDocumentOpenMessage)
			{
				UI.TestableMessageBox("You must have a document open in order to export to a Paratext project.",
					Localizer.Str("You must have a document open in order to export to a Paratext project."),
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return null;
		}

		private static object ClickJobSettings()
		{
			PADocument doc = null;

			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickJobSettings");

			// Unlike the other commands, this does not first check IsIDAppRunning.
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				// The book output is discarded. doc stays null if validation fails, which leads to
				// the message below.
				ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out _);
			}

			if (doc == null)
			{
				UI.TestableMessageBox("You must have opened an existing InDesign document, or saved a new document before you can change Job Settings.",
					Localizer.Str("You must have opened an existing InDesign document, or saved a new document before you can change Job Settings."),
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return null;
			}

			using (var jobForm = new JobSettingsForm())
			{
				jobForm.Init(doc);
				FormUtilities.PAShowDialog(jobForm);
			}

			return null;
		}

		public static object ClickSaveNoteFrameEdits_SelectedPage(OperationOptions options)
		{
			InDesign.Page returnPage = null;

			// Set before any checks, so the flag is already on the caller's options if the command
			// returns early.
			options.OnePageOnly = true;

			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_SelectedPage");

			// If an ID Doc is open attempt to save its note edits and its caption edits.
			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book))
				{
					// Only this single-page variant refuses diglot and custom layout jobs; the
					// all-pages variants have no such checks.
					if (doc.Preferences.Diglot)
					{
						throw new InvalidPADataException("It is not possible to save the note frame edits in a diglot job.",
							Localizer.Str("It is not possible to save the note frame edits in a diglot job."));
					}

					if (doc.Preferences.StudyBible)
					{
						throw new InvalidPADataException("It is not possible to save the note frame edits in a custom layout job.",
							Localizer.Str("It is not possible to save the note frame edits in a custom layout job."));
					}

					UsageUtilities.TrackProjectUsage(doc.Preferences, "SaveNotesPage");
					// With no selected page, nothing is saved and null is returned, so the wrapper
					// has nothing to accept.
					returnPage = IDUtilities.GetSelectedPage(doc, true);
					if (returnPage != null)
					{
						doc.DoSaveNoteEdits(returnPage, false, 0, 0, options);
						doc.SaveCaptionEdits();
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to save the note edits.",
					Localizer.Str("You must have an InDesign document open in order to save the note edits."));
			}

			return returnPage;
		}

		/// <summary>
		/// Saves note frame edits document by document through the rest of the book, advancing with
		/// CloseCurrentAndOpenNextDocInBook, and returns the book's IdBook for change acceptance.
		/// </summary>
		public static object ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook(OperationOptions options)
		{
			PABook returnBook = null;

			options.ContinueToNextBook = true;

			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook");

			// If an ID Doc is open attempt to save its note edits and its caption edits.
			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out returnBook))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "SaveNotesPages");
					ProgressForm.Reinitialize();
					// The maximum is the number of book entries from the current document onward.
					// Example: 10 contents with the current document at index 3 gives 7.
					PAGlobal.ProgressForm.ProgressSetMax(returnBook.BookContents.Count - returnBook.BookIndex(doc.FilePath),
						"Saving Note Frame Edits", Localizer.Str("Saving Note Frame Edits"));
					PAGlobal.ProgressForm.Show();

					int progressValue = 0;
					// Validation is repeated on each pass because doc and returnBook are replaced
					// by CloseCurrentAndOpenNextDocInBook. The loop ends when that call returns
					// false.
					do
					{
						if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out returnBook))
						{
							InDesign.Page page = IDUtilities.GetSelectedPage(doc, true);
							if (page != null)
							{
								// Progress advances only for documents that had a selected page,
								// so the bar can stop short of its maximum.
								PAGlobal.ProgressForm.ProgressSetValue(progressValue, false);
								doc.DoSaveNoteEdits(page, true, 0, 0, options);
								doc.SaveCaptionEdits();
								++progressValue;
							}
						}

						// User cancelled!
						CancelUtilities.CheckCancel();

					} while (IDUtilities.CloseCurrentAndOpenNextDocInBook(ref doc, ref returnBook));
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to save the note edits.",
					Localizer.Str("You must have an InDesign document open in order to save the note edits."));
			}

			// Closed only on normal completion; an exception, including a cancel, leaves this line
			// unreached.
			PAGlobal.ProgressForm.Close();

			// If validation failed, returnBook stays null and nothing is returned.
			return returnBook?.IdBook;
		}

		/// <summary>
		/// The modifier flags are accepted but not used. Unlike the selected-page variant, no
		/// option flag is set and the document, not the page, is returned for change acceptance.
		/// </summary>
		public static object ClickSaveNoteFrameEdits_AllPages(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			PADocument doc = null;

			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_AllPages");

			// If an ID Doc is open attempt to save its note edits and its caption edits.
			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "SaveNotesPages");
					InDesign.Page page = IDUtilities.GetSelectedPage(doc, true);
					if (page != null)
					{
						// Passes true where the single-page variant passes false.
						doc.DoSaveNoteEdits(page, true, 0, 0, options);
						doc.SaveCaptionEdits();
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to save the note edits.",
					Localizer.Str("You must have an InDesign document open in order to save the note edits."));
			}

			return doc?.IDDoc;
		}

		/// <summary>
		/// Do the about screen
		/// </summary>
		public static void ClickAbout()
		{
			WindowUtilities.ShowSplashScreen(true);
		}

		public static void ClickWhatsNew()
		{
			MenuUtilities.ClickWhatsNew();
		}

		/// <summary>
		/// Collects diglot white-space data from the documents chosen in the book, totals their
		/// page counts and shows the result in one dialog. Example: chosen documents of 12 and 8
		/// pages give cdocTotal 20.
		/// </summary>
		public static object ClickWhiteSpaceReport()
		{
			// Note: this was for the old Whitespace report, but we're still using the Whitespace report
			// class to report diglot widow problems. (INJOB-1320).
			WhiteSpaceData carms = new WhiteSpaceData();
			int cdocTotal = 0;
			bool fDontAskAgain = false;

			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickWhiteSpaceReport");

			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job activeJob))
				{
					// fDontAskAgain is passed by reference so the selector can update it; an empty
					// selection shows no report.
					List<string> docsFileNames = IDUtilities.SelectDocsInBook(book, ref fDontAskAgain, DocSelectorForm.DocSelectorModes.whiteSpaceReport);
					if (docsFileNames.Count > 0)
					{
						foreach (string conFile in docsFileNames)
						{
							if (ActiveCacheUtilities.GetActiveDocument(conFile, out doc, out book))
							{
								// Recorded before the report so that only documents with no
								// unsaved changes are closed without saving afterwards. Documents
								// with edits stay open.
								bool fOriginallyModified = doc.IDDoc.Modified;
								ProgressForm.Reinitialize();
								PAGlobal.ProgressForm.Show();
								doc.DoWhiteSpaceReport(carms);
								cdocTotal += doc.IDDoc.Pages.Count;
								PAGlobal.ProgressForm.Close();
								// Checked after each document, so a cancel stops before the next
								// one is processed.
								CancelUtilities.CheckCancel();
								if (!fOriginallyModified)
								{
									doc.IDDoc.Close(InDesign.idSaveOptions.idNo);
									doc = null;
								}
							}
						}

						// The first chosen document is looked up again because earlier ones may
						// have been closed and doc set to null in the loop.
						ActiveCacheUtilities.GetActiveDocument(docsFileNames.First(), out doc, out book);
						using (DiglotWhitespaceReportForm wsForm = new DiglotWhitespaceReportForm())
						{
							wsForm.Init(carms, cdocTotal, doc);
							FormUtilities.PAShowDialog(wsForm);
						}
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to generate a white space report.",
					Localizer.Str("You must have an InDesign document open in order to generate a white space report."));
			}
			return null;
		}

		private static object ClickThreadNoteFrames(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
		{
			// This command should not be recorded as survey usage.
			DebugUtilities.LogKeys("ClickThreadNoteFrames", false, controlKey);

			// Holding Ctrl unthreads; otherwise the frames are threaded.
			ThreadingActionType threadingAction = controlKey == true
				? ThreadingActionType.Unthread
				: ThreadingActionType.Thread;

			return ThreadNoteFrames(threadingAction);
		}

		/// <summary>
		/// Threads the note frames of the active document, using the selected note frame as the parent.
		/// </summary>
		/// <param name="threadingAction"></param>
		/// <returns></returns>
		protected static object ThreadNoteFrames(ThreadingActionType threadingAction)
		{
			// Returns the active InDesign document so the wrapper accepts its changes, or null
			// when InDesign is not running or validation fails.
			if (!IDUtilities.IsIDAppRunning())
			{
				return null;
			}

			PADocument doc = null;

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out PABook book))
				{
					UsageUtilities.TrackProjectUsage(doc.Preferences, "ThreadNoteFrames");

					// Only custom layout jobs are allowed; other jobs get a message and null, so
					// nothing is accepted.
					if (!doc.Preferences.StudyBible)
					{
						UI.TestableMessageBox("Function available for Custom Layout jobs only", Localizer.Str("Function available for Custom Layout jobs only"),
							Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
						return null;
					}

					doc.DebugSave();

					// See if the selection is a note text frame. If so, we can thread with the frame they selected as the parent. Otherwise,
					// we won't specify a parent frame.
					var parentFrame = IDUtilities.GetSelectedNoteFrame(doc, false);
					// With no note frame selected, nothing is threaded, but the document is still
					// returned.
					if (parentFrame != null)
					{
						// A fresh OperationOptions with note-frame threading turned on is used,
						// independent of the caller's options.
						doc.ThreadNoteFrames(parentFrame, threadingAction, new OperationOptions().SetInNoteFrameThreading(true));
						// If the book's automatic pagination is off, it is turned back on, showing
						// step 1 of 2 meanwhile. Example: a book named "John.indb" is labelled
						// "John".
						if (!book.AutomaticPagination)
						{
							var bookName = book.Name().Replace(".indb", "");
							PAGlobal.ProgressForm.ProgressSetMax(2, bookName + ": Repaginating! Please wait...",
								bookName + ": " + Localizer.Str("Repaginating! Please wait..."));
							PAGlobal.ProgressForm.ProgressSetValue(1);
							book.AutomaticPagination = true;
						}
					}
				}
			}
			else
			{
				throw new InvalidPADataException("You must have an InDesign document open in order to thread note frames.",
					Localizer.Str("You must have an InDesign document open in order to thread note frames."));
			}
			// This is reached with doc still null when validation fails, and in that case it
			// returns null.
			return doc?.IDDoc;
		}
		#endregion	// Click PA commands
	}
}
