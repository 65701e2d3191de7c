/*
 * Connects the main form's menu items, toolbar buttons, keyboard shortcuts, timers and lifecycle
 * events to the actions they start. Most click handlers do no work themselves: they pass a
 * delegate to PageToolsExecute, PageToolsExecuteWithoutInDesign or
 * PageToolsExecuteStartingInDesign. Delegates given to PageToolsExecute take OperationOptions and
 * return a value; parameterless ones are wrapped in lambdas that return null. Each DropDownOpening
 * handler recomputes item Enabled, Visible and Checked states from the current active document,
 * book or job every time its menu opens. Several handlers that show dialogs set
 * FontCatalog.JustIdling to false before the dialog and back to true afterwards. Startup helpers
 * prepare the localization files and the styles folder, Shown turns on idle processing and
 * tooltips, and FormClosed saves toolbar settings and shuts the program down.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Windows.Forms;
using InDesign;
using INDApp = InDesign.Application;
using Ionic.Zip;
using Newtonsoft.Json;
using NetLoc;

using SIL.Scripture;

using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.Users;
using Paratext.Data.ProjectSettingsAccess;

using PublishingAssistant.Documents;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;

using PtxUtils;
using PtxUtils.Progress;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Main PublishingAssistantForm.
    /// </summary>
    public partial class PublishingAssistantForm : Form
    {
        /// <summary>
        /// Keeps a copy of the LocData files in the writable data directory and then builds the
        /// interface localizer. For non-developers the copies are read from that directory. For
        /// developers the files are refreshed from a development source folder and the localizer
        /// then reads that source folder directly. The new localizer becomes Localizer.Default,
        /// which later code such as m_localizer_LanguageChanged reads.
        /// </summary>
        private void SetupLocalizer()
        {
            // The user data directory is the original place to put the files
            // so that is the primary location, but we can also use them since
            // we write them on demand later.
            string sDir = Path.Combine(PathUtilities.WritableDataDirectory, "LocData");

            // But when deploying builds, we should write out the
            // updated LocData to the user directory.
            string sSrcDir = Path.Combine(PathUtilities.AppPath, "LocData");
            // DevelopmentSourceFolder receives the install path, the folder name and the
            // destination directory, and its result replaces the installed LocData folder as the
            // copy source.
            if (PADeveloper.IsDeveloper)
            {
                sSrcDir = PathUtilities.DevelopmentSourceFolder(
                    PathUtilities.AppPath, @"LocData", sDir);
            }

            // The destination must exist before the copy loop, because File.Copy does not create
            // missing directories.
            if (!Directory.Exists(sDir))
            {
                Directory.CreateDirectory(sDir);
            }

            // We copy the files out of the tool installation directory in case it gets reinstalled.
            // If the installed file is newer, the existing copy is preserved as a backup.
            foreach (string sFileName in Directory.GetFiles(sSrcDir))
            {
                // A file is copied when it is missing or when the source is strictly newer. For
                // example, a source written at 10:05 over a copy written at 10:00 is replaced,
                // while a copy edited later than its source is left alone.
                string sDestName = Path.Combine(sDir, Path.GetFileName(sFileName));
                if (!File.Exists(sDestName) ||
                    File.GetLastWriteTime(sFileName) > File.GetLastWriteTime(sDestName))
                {
                    // Before a newer file overwrites the existing copy, that copy is saved as
                    // name.bak. Because overwrite is true, only one backup level is kept, and each
                    // update replaces the previous .bak.
                    if (File.Exists(sDestName))
                    {
                        File.Copy(sDestName, sDestName + ".bak", true);
                    }
                    File.Copy(sFileName, sDestName, true);
                }
            }

            // The data-directory copies were still refreshed above, but from this point developers
            // load translations straight from the source folder.
            if (PADeveloper.IsDeveloper)
            {
                sDir = sSrcDir;
            }

            m_Localizer = new ParatextLocalizer(sDir, PAGlobal.AppSettings.InterfaceLanguageId, true);
            // Missing-translation recording is turned on or off by
            // PAUtilities.RecordMissingLocalizations.
            m_Localizer.recordMissingLocalization = PAUtilities.RecordMissingLocalizations;
            Localizer.Default = m_Localizer;
        }

        /// <summary>
        /// Creates the styles and templates folder only when it does not exist, so calling this on
        /// every start is harmless.
        /// </summary>
        private static void SetupStylesAndTemplates()
        {
            if (!Directory.Exists(PathUtilities.StylesAndTemplatesDirectory))
            {
                PathUtilities.CreateFolder(PathUtilities.StylesAndTemplatesDirectory);
            }
        }
        #region Main control events

        /// <summary>
        /// When closing, save the form position in the window's app settings
        /// so it can restored to the same position when relaunched.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PublishingAssistantForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The Exiting flag is set first, so that anything checking PAGlobal.Exiting during the
            // rest of the shutdown already sees it.
            PAGlobal.Exiting = true;

            // The icon toggles are stored as "True" or "False" strings under the "Current"
            // section, read from the current Checked state of their menu items.
            PAGlobal.AppSettings.SaveSetting("Current", "ShowIcons", ShowIconsToolStripMenuItem.Checked.ToString());
            PAGlobal.AppSettings.SaveSetting("Current", "ShowSmallIcons", uiShowSmallToolbarIconsToolStripMenuItem.Checked.ToString());
            PAGlobal.AppSettings.SaveFormPosition(this);

            // If the cache is processing, that will be detected and the CloseProgram call will have no effect.
            // But the lock will be honored when the cache completes.
            PAUtilities.CloseProgram();
        }

        /// <summary>
        /// Resizes the active illustration from the keyboard. Ctrl alone with numpad plus or minus
        /// calls ResizeIllustration with its default step. Shift alone also accepts the Up and Down
        /// arrows and passes 1 as the last argument. Ctrl+Shift accepts the same keys and passes
        /// 100. The first argument is false for growing (Add/Up) and true for shrinking
        /// (Subtract/Down). Nothing happens when no illustration group is active, when no modifier
        /// is held, or for any other key.
        /// </summary>
        private void PublishingAssistantForm_KeyDown(object sender, KeyEventArgs e)
        {
            // Like the other handlers that do not go through a PageToolsExecute wrapper, the body
            // runs inside DebugUtilities.CatchClickExceptions.
            DebugUtilities.CatchClickExceptions(() =>
            {
                if (e.Control && !e.Shift) // Change size of illustrations
                {
                    if (IDUtilities.GetActiveIllustrationGroup() != null)
                    {
                        switch (e.KeyValue)
                        {
                            case (int)Keys.Add:
                                IllustrationGroup.ResizeIllustration(false, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions());
                                return;
                            case (int)Keys.Subtract:
                                IllustrationGroup.ResizeIllustration(true, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions());
                                return;
                        }
                    }
                }
                else if (e.Shift && !e.Control) // Change size of illustrations
                {
                    if (IDUtilities.GetActiveIllustrationGroup() != null)
                    {
                        switch (e.KeyValue)
                        {
                            case (int)Keys.Add:
                            case (int)Keys.Up:
                                IllustrationGroup.ResizeIllustration(false, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions(), 1);
                                return;
                            case (int)Keys.Subtract:
                            case (int)Keys.Down:
                                IllustrationGroup.ResizeIllustration(true, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions(), 1);
                                return;
                        }
                    }
                }
                else if (e.Shift && e.Control) // Change size of illustrations
                {
                    if (IDUtilities.GetActiveIllustrationGroup() != null)
                    {
                        switch (e.KeyValue)
                        {
                            case (int)Keys.Add:
                            case (int)Keys.Up:
                                IllustrationGroup.ResizeIllustration(false, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions(), 100);
                                return;
                            case (int)Keys.Subtract:
                            case (int)Keys.Down:
                                IllustrationGroup.ResizeIllustration(true, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions(), 100);
                                return;
                        }
                    }
                }

            });
        }

        private void ToolStripButtonParaShrink_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickParaShrink);
        }

        /// <summary>
        /// Show or hide icons for all buttons that have the tag "it".
        /// </summary>
        private void ShowIcons(bool show)
        {
            // Items tagged "it" switch between image-and-text and text-only display. Untagged
            // items, and items with any other tag, are never changed.
            ToolStripItemDisplayStyle display = show
                ? ToolStripItemDisplayStyle.ImageAndText
                : ToolStripItemDisplayStyle.Text;

            // Only ToolStrips that are direct children of the form are scanned. Strips inside
            // panels and items inside drop-down menus are not reached.
            foreach (Control control in Controls)
            {
                if (!(control is ToolStrip strip)) { continue; }
                foreach (ToolStripItem button in strip.Items)
                {
                    // DisplayStyle is assigned only when it differs, so repeated calls with the
                    // same flag change nothing.
                    if (button.Tag != null &&
                        button.Tag.ToString() == "it" &&
                        button.DisplayStyle != display)
                    {
                        button.DisplayStyle = display;
                    }
                }
            }
        }

        private void ShowIconsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Flips the menu check first and then applies it. FormClosed later saves this same
            // Checked value as the ShowIcons setting.
            PageToolsExecuteWithoutInDesign(() =>
            {
                ((ToolStripMenuItem) sender).Checked = !((ToolStripMenuItem) sender).Checked;

                ShowIcons(((ToolStripMenuItem) sender).Checked);

            });
        }

        private void ToolStripButtonAdjustAll_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickAdjustAll);
        }

        private void ExportToUSFMToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // ClickExportToUSFM takes no options, so the lambda ignores the options argument and
            // passes through its result.
            PageToolsExecute((OperationOptions options) =>
            {
                return ClickExportToUSFM();
            });
        }


        private void JobSettingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickJobSettings);
        }

        private void ExportStylesToCurrentStylesheetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(MenuUtilities.ClickExportStyles);
        }

        private void SaveNoteFrameEditsSelectedPageToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickSaveNoteFrameEdits_SelectedPage);
        }

        private void SaveNoteFrameEditsAllPagesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickSaveNoteFrameEdits_AllPages);
        }

        private void SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook);
        }

        private void CreateDiglotWhiteSpaceReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickWhiteSpaceReport);
        }

        private void ViewIgnoredProblemsLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(PAUtilities.ClickViewIgnoredProblemsLog);
        }

        private void ReportAProblemToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(MenuUtilities.ClickReportAProblem);
        }

        private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(ClickAbout);
        }

        private void ToolStripButtonParaExpand_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickParaExpand);
        }

        private void ToolStripButtonParaReset_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickParaReset);
        }

        private void ToolStripButtonColShrink_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickColumnShrink);
        }

        private void ToolStripButtonColExpand_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickColumnExpand);
        }

        private void ToolStripButtonColReset_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickColumnReset);
        }

        private void ToolStripButtonPageShrink_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickPageShrink);
        }

        private void ToolStripButtonPageExpand_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickPageExpand);
        }

        private void ToolStripButtonPageReset_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickPageReset);
        }

        private void ToolStripButtonValidatePage_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickValidateSelected);
        }

        private void ToolStripButtonValidateAll_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickValidateAll);
        }

        private void ToolStripButtonUpdateHeaderPage_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickUpdateHeader);
        }

        private void ToolStripButtonUpdateHeaderAll_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickUpdateHeaderAll);
        }

        private void ToolStripButtonRebuildRulePg_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickRebuildGutterRuleSelected);
        }

        private void ToolStripButtonRebuildRuleAll_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickRebuildGutterRuleAll);
        }

        private void ToolStripButtonAddPage_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickAddPage);
        }

        private void ToolStripButtonAddAllPages_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickAddAllPages);
        }

        private void ToolStripButtonImportPic_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickImportIllustrations);
        }

        private void ToolStripButtonPlaceNotes_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickPlaceNotes);
        }

        private void ToolStripButtonNextBook_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickNextBook);
        }

        /// <summary>
        /// Recomputed on every opening, so the File menu follows whatever document and job are
        /// active at that moment.
        /// </summary>
        private void FileToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // The document, book or job may each come back null, and each flag below checks
                // for null before reading Preferences.
                ActiveCacheUtilities.GetActiveObjects(out PADocument document, out PABook book, out Job job);
                bool hasDocument = document != null;
                bool isDiglot = hasDocument && document.Preferences.Diglot;
                bool isStudyBible = hasDocument && document.Preferences.StudyBible;
                bool hasJob = job != null;

                ExportStylesToCurrentStylesheetToolStripMenuItem.Enabled = hasDocument;
                // USFM export and all three note-frame-edit saving items are disabled for diglot
                // and study Bible documents, as well as when there is no document.
                ExportToUSFMToolStripMenuItem.Enabled = hasDocument && (!isDiglot) && (!isStudyBible);
                createJobArchiveToolStripMenuItem.Enabled = hasDocument;
                SaveNoteFrameEditsAllPagesToolStripMenuItem.Enabled = hasDocument && (!isDiglot) && (!isStudyBible);
                SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Enabled = hasDocument && (!isDiglot) && (!isStudyBible);
                SaveNoteFrameEditsSelectedPageToolStripMenuItem.Enabled = hasDocument && (!isDiglot) && (!isStudyBible);
                // Items that act on the job depend only on a job being active, not on a document
                // being open.
                sendReceiveThisJobToolStripMenuItem.Enabled = hasJob;
                userPermissionsToolStripMenuItem.Enabled = hasJob;
                uiOpenJobFolderToolStripMenuItem.Enabled = hasJob;
                uiOpenProjectFolderToolStripMenuItem.Enabled = hasJob;
                uiOverwriteThisJobToolStripMenuItem.Enabled = hasJob;
            });
        }

        /// <summary>
        /// Unlike the File menu, this handler asks for the active document only when InDesign is
        /// running and has at least one document open. Otherwise document stays null and every
        /// document-dependent item is disabled.
        /// </summary>
        private void ToolsToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                PADocument document = null;
                if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
                {
                    ActiveCacheUtilities.GetActiveDocument(out document, out PABook _);
                }
                bool hasDocument = document != null;
                bool isDiglot = hasDocument && document.Preferences.Diglot;
                bool isStudyBible = hasDocument && document.Preferences.StudyBible;

                // The white space report is available only for diglot documents, and the library
                // manager only for study Bible documents.
                CreateDiglotWhiteSpaceReportToolStripMenuItem.Enabled = isDiglot;
                LibraryManagerToolStripMenuItem.Enabled = isStudyBible;
                PrepareAndSubmitPODBundleToolStripMenuItem.Enabled = hasDocument;
                CreateIllustrationReportToolStripMenuItem.Enabled = hasDocument;
                JobSettingsandAdjustmentOverridesToolStripMenuItem.Enabled = hasDocument;
                uiInsertReplaceTableOfContentsToolStripMenuItem.Enabled = hasDocument;

                // Update menu checkbox settings for global flags
                uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Checked = PAGlobal.AppSettings.EnableToolbarShortcuts;
                // The Scripts and Interactive menus are forced enabled and visible every time the
                // Tools menu opens, whatever their designer state.
                ScriptsToolStripMenuItem.Enabled = true;
                ScriptsToolStripMenuItem.Visible = true;
                InteractiveToolStripMenuItem.Enabled = true;
                InteractiveToolStripMenuItem.Visible = true;
            });
        }

        private void UserManualStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(MenuUtilities.ClickHelp);
        }

        private void ExitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Exit the dialog
                FontCatalog.JustIdling = false;
                Close();
            });
        }

        /// <summary>
        /// Runs the job-specification editor as a blocking task. It returns at once if another
        /// operation already holds CancelUtilities.BlockClicking. Otherwise it sets the flag inside
        /// ProcessInSafeIDCache and always clears it in finally, so later clicks are unblocked even
        /// after an exception.
        /// </summary>
        private void CreateInDesignDocumentsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (CancelUtilities.BlockClicking)
            {
                return;
            }

            IDObjectCacheContext.ProcessInSafeIDCache(() =>
            {
                OperationOptions options = new OperationOptions();
                CancelUtilities.BlockClicking = true;
                try
                {
                    // The object cache is cleared both before and after the editor, so later
                    // lookups start from an empty cache.
                    IDObjectCache.ClearCache();
                    PAUtilities.InitTask(true);
                    // A false result from EditJobSpecifications closes the main form. A true
                    // result keeps the form open and resets ActiveDocument to null, so the active
                    // document is looked up again on next use.
                    bool closeForm = !EditJobSpecifications();
                    IDObjectCache.ClearCache();
                    PAUtilities.FinalizeTask(true, options);
                    if (closeForm)
                    {
                        Close();
                    }
                    else
                    {
                        ActiveCacheUtilities.ActiveDocument = null;
                    }
                }
                catch (PAException paException)
                {
                    paException.ReportToUser();
                    PAUtilities.CleanupAndRelaunchMainForm(options);
                }
                catch (Exception exception)
                {
                    Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(exception);
                    PAUtilities.CleanupAndRelaunchMainForm(options);
                }
                finally
                {
                    // The flag was set to true before the try, so finding it false here means
                    // something else cleared it during the operation. This is traced once, and
                    // then the flag is reset regardless.
                    if (!CancelUtilities.BlockClicking)
                    {
                        ErrorUtils.FirstTimeTraceFail("BlockClicking should be true. #3");
                    }
                    CancelUtilities.BlockClicking = false;
                }
            });
        }

        private void OptionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(FormUtilities.RunDialogAction<OptionsForm>());
        }

        /// <summary>
        /// Backup needs an open document. The Advanced menu is hidden in test mode. Otherwise it is
        /// shown to supporters, or to anyone holding Shift while the Help menu opens, where a
        /// negative GetKeyState result is taken to mean the key is down.
        /// </summary>
        private void HelpToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                PADocument document = null;
                if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
                {
                    ActiveCacheUtilities.GetActiveDocument(out document, out PABook _);
                }
                bool hasDocument = document != null;

                BackupJobToolStripMenuItem.Enabled = hasDocument;
                AdvancedToolStripMenuItem.Visible = !UI.TestMode && (PADeveloper.IsSupporter ||
                    (FormUtilities.GetKeyState((int)Keys.ShiftKey) < 0));

                // The Supporters menu depends only on supporter status and is not affected by test
                // mode.
                uiSupportersToolStripMenuItem.Visible = PADeveloper.IsSupporter;

                // Update menu checkbox settings for global flags
                AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Checked = PAGlobal.AppSettings.AutomaticUpdates;
                showHelpTextsToolStripMenuItem.Checked = PAGlobal.AppSettings.ShowHelpTexts;
            });
        }

        /// <summary>
        /// Menu equivalent of Ctrl+numpad plus, with the default resize step. It returns null
        /// because PageToolsExecute expects a result.
        /// </summary>
        private void IncreaseSizeOfIllustration_Click(object sender, EventArgs e)
        {
            PageToolsExecute(() =>
            {
                IllustrationGroup.ResizeIllustration(false, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions());
                return null;
            });
        }

        /// <summary>
        /// Menu equivalent of Ctrl+numpad minus, mirroring IncreaseSizeOfIllustration_Click with
        /// shrink set to true.
        /// </summary>
        private void DecreaseSizeOfIllustration_Click(object sender, EventArgs e)
        {
            PageToolsExecute(() =>
            {
                IllustrationGroup.ResizeIllustration(true, IDUtilities.GetActiveIllustrationGroupClass(null), new OperationOptions());
                return null;
            });
        }

        private void ToolStripButtonAdjustPage_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickAdjustSelected);
        }

        /// <summary>
        /// Chapter/verse navigation is enabled only when InDesign is running, has a document open
        /// and an active document is found.
        /// </summary>
        private void GoToToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                PADocument document = null;
                if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
                {
                    ActiveCacheUtilities.GetActiveDocument(out document, out PABook _);
                }

                ChapterVerseToolStripMenuItem.Enabled = (document != null);
            });
        }

        private void ChapterVerseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(GoToReference);
        }

        private void AdjustIllustrationsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(CreateIllustrationsForm);
        }

        /// <summary>
        /// Keeps one illustration adjustments window in PAGlobal. It is created and shown
        /// modelessly only when none exists, so a second request while it is open does nothing. The
        /// new window takes the main form's RightToLeft setting.
        /// </summary>
        private void CreateIllustrationsForm()
        {
            FontCatalog.JustIdling = false;

            if (PAGlobal.IllustrationAdjustmentsForm == null)
            {
                PAGlobal.IllustrationAdjustmentsForm = new IllustrationAdjustmentsForm();
                PAGlobal.IllustrationAdjustmentsForm.RightToLeft = RightToLeft;
                PAGlobal.IllustrationAdjustmentsForm.Show();
            }

            FontCatalog.JustIdling = true;
        }

        private void MeasurementUnitsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(ShowHelpOnMeasurementUnits);
        }

        private void CheckForUpdatesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(MenuUtilities.CheckForUpdatesSync);
        }

        /// <summary>
        /// The language dialog receives the form's own localizer, which is the same object
        /// installed as Localizer.Default by SetupLocalizer. JustIdling is false only while the
        /// modal dialog is open.
        /// </summary>
        private void LocalizationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FontCatalog.JustIdling = false;

            using (ChangeUserInterfaceLanguageForm dlg = new ChangeUserInterfaceLanguageForm(m_Localizer))
            {
                dlg.RightToLeft = RightToLeft;
                dlg.PAShowDialog();
            }

            FontCatalog.JustIdling = true;
        }

        /// <summary>
        /// Saves the new interface language. Only the exact id "ar" switches the form and
        /// PAGlobal.UiIsRTL to right-to-left. Any other id, including a regional variant such as
        /// "ar-EG", sets left-to-right.
        /// </summary>
        private void m_localizer_LanguageChanged(object sender, System.EventArgs e)
        {
            PAGlobal.AppSettings.InterfaceLanguageId = Localizer.Default.LanguageId;

            if (Localizer.Default.LanguageId == "ar")
            {
                RightToLeft = RightToLeft.Yes;
                PAGlobal.UiIsRTL = true;
            }
            else
            {
                RightToLeft = RightToLeft.No;
                PAGlobal.UiIsRTL = false;
            }
        }

        /// <summary>
        /// Opens the five changes files one after another. Each goes through its own
        /// EditChangesText call, and therefore through a separate PageToolsExecuteStartingInDesign
        /// run.
        /// </summary>
        private void EditAllChangesFilesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("changes.txt");
            EditChangesText("undoChanges.txt");
            EditChangesText("finalChanges.txt");
            EditChangesText("headerChanges.txt");
            EditChangesText("captionChanges.txt");
        }

        private void EditChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("changes.txt");
        }

        private void EditUndoChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("undoChanges.txt");
        }

        private void EditFinalChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("finalChanges.txt");
        }

        private void EditHeaderChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("headerChanges.txt");
        }

        private void EditCaptionChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
        {
            EditChangesText("captionChanges.txt");
        }

        /// <summary>
        /// Shows a changes file for the active job. When InDesign has open documents, it validates
        /// the active document, gets its location and job, and records an "EditChanges" usage
        /// event. If no document is found, JustIdling is still set to true but no file is shown.
        /// </summary>
        private static void EditChangesText(string filename)
        {
            PageToolsExecuteStartingInDesign(() =>
            {
                PADocument document = null;
                Job job = null;
                if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0)
                {
                    ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out document, out PABook _, out job);
                    UsageUtilities.TrackProjectUsage(document.Preferences, "EditChanges");
                }

                FontCatalog.JustIdling = true;

                if (document != null)
                {
                    ShellUtilities.ShowChangesFile(filename, job);
                }
            });
        }

        private void WhatsNewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickWhatsNew();
        }

        private void ViewTraceLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FontCatalog.JustIdling = false;

            DebugUtilities.ViewTraceLog();

            FontCatalog.JustIdling = true;
        }

        #endregion

        /// <summary>
        /// Idle processing starts only once the form is shown. Before enabling it, controls are
        /// mirrored for right-to-left interfaces, and afterwards the code asserts that it is
        /// running on the main UI thread. Tooltips are built last.
        /// </summary>
        private void PublishingAssistantForm_Shown(object sender, EventArgs e)
        {
            if (PAGlobal.UiIsRTL)
            {
                WindowUtilities.SetControlsToRTL(this);
            }

            // Turn on idle processing.
            isReady = true;
            PAUtilities.UseVariable(isReady);
            FontCatalog.JustIdling = true;
            System.Diagnostics.Trace.Assert(ProgressUtils.OnMainUiThread);

            ConfigureToolTips();
        }

        /// <summary>
        /// Rebuilds every tooltip from PublishingAssistantFormConfiguration.HelpDictionary.
        /// RemoveAll runs first, so when ShowHelpTexts is off the form ends up with no tooltips,
        /// and calling this again never leaves stale text behind.
        /// </summary>
        private void ConfigureToolTips()
        {
            uiToolTips.RemoveAll();

            if (PAGlobal.AppSettings.ShowHelpTexts)
            {
                // With an AutoPopDelay of int.MaxValue, a tooltip stays up until the pointer
                // leaves the control.
                uiToolTips.AutoPopDelay = int.MaxValue; // Don't fade away automatically
                uiToolTips.InitialDelay = 1000; // 1 second before it appears
                uiToolTips.ReshowDelay = 0;
                uiToolTips.ShowAlways = true;

                Dictionary<Control, string> controlsWithTooltips = new Dictionary<Control, string>();

                // Note: we do this when we create the tooltips so that we can edit the tooltip text in English
                // It is much easier to edit English text in the source code.
                foreach (var item in PublishingAssistantFormConfiguration.HelpDictionary)
                {
                    String key = item.Key;    	// e.g., "ToolStripButtonSBAlign"
                    String value = item.Value;
                    // Help text is wrapped into lines of about 60 characters before being stored.
                    String formattedToolTip = value.SplitStringIntoMultipleLines(60);

                    // key should match form field name
                    Control control = FormUtilities.FindSubControlByName(key, this);

                    // Dictionary keys that match no control on the form are skipped silently.
                    // Because results are keyed by control, a control matched by two keys keeps
                    // the later text.
                    if (control != null)
                    {
                        controlsWithTooltips[control] = formattedToolTip;
                    }
                }

                foreach (var item in controlsWithTooltips)
                {
                    string tooltipTranslation = item.Value;

                    // Supporters see the control name appended to the tip, for example "text
                    // (ToolStripButtonSBAlign)", which helps them find the matching HelpDictionary
                    // key.
                    if (PADeveloper.IsSupporter)
                    {
                        tooltipTranslation += " (" + item.Key.Name + ")";
                    }

                    uiToolTips.SetToolTip(item.Key, tooltipTranslation);
                }
            }
        }

        /// <summary>
        /// The timer skips its update check while PAGlobal.ProcessingException is set, so no check
        /// starts in the middle of exception handling.
        /// </summary>
        private void TimerCheckForUpdates_Tick(object sender, EventArgs e)
        {
            if (PAGlobal.ProcessingException)
            {
                return;
            }

            // This runs asynchronously by default.
            PAUtilities.CheckForUpdatesAsync();
        }

        private void AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The setting is toggled first, and then an update check is started in either
            // direction.
            FontCatalog.JustIdling = false;
            PAGlobal.AppSettings.AutomaticUpdates = !PAGlobal.AppSettings.AutomaticUpdates;

            PAUtilities.CheckForUpdatesAsync();

            FontCatalog.JustIdling = true;
        }

        private void BackupJobToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(() =>
            {
                ClickDebugBackup(false);
            });
        }

        private void ToolStripButtonThreadNoteFrames_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickThreadNoteFrames);
        }

        private void RestoreBackupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(ClickRestoreDebugBackup);
        }

        /// <summary>
        /// Hidden menu item to restore from a previous job backup.
        /// </summary>
        private void RestoreJobToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(BackupRestorer.ClickRestoreJob);
        }

        /// <summary>
        /// Like the update timer, the usage upload is skipped while an exception is being
        /// processed.
        /// </summary>
        private void TimerUploadUsageData_Tick(object sender, EventArgs e)
        {
            if (PAGlobal.ProcessingException)
            {
                return;
            }

            UploadUsageData();
        }

        private void ToolStripButtonSBMoveNote_Click(object sender, EventArgs e)
        {
            PageToolsExecute(ClickSBMoveNote);
        }

        /// <summary>
        /// Calls GetActiveDocument only for its side effect and discards both outputs. The call is
        /// skipped when PAGlobal.IDApp is null.
        /// </summary>
        private void RefreshToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(() =>
            {
                FontCatalog.JustIdling = false;
                if (PAGlobal.IDApp != null)
                {
                    ActiveCacheUtilities.GetActiveDocument(out PADocument _, out PABook _);
                }

                FontCatalog.JustIdling = true;
                return null;
            });
        }

        /// <summary>
        /// Delete one or more jobs.
        /// </summary>
        private void DeleteJobsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // UI.DeleteJobHook points to the dialog only while it is shown modally, and is cleared
            // as soon as PAShowDialog returns.
            PageToolsExecuteWithoutInDesign(() =>
            {
                FontCatalog.JustIdling = false;
                using (DeleteJobForm f = new DeleteJobForm())
                {
                    UI.DeleteJobHook = f;
                    f.PAShowDialog();
                    UI.DeleteJobHook = null;
                }
                FontCatalog.JustIdling = true;
            });
        }

        /// <summary>
        /// PAUtilities.InitTask(false) runs before the library manager opens. JustIdling is set
        /// back to true once it returns.
        /// </summary>
        private void LibraryManagerToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(() =>
            {
                PAUtilities.InitTask(false);

                ClickLibraryManager();
                FontCatalog.JustIdling = true;
                return null;
            });
        }

        private void AdvancedEditDocumentMetadataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(AdvancedEditDocumentMetadata);
        }

        private void HighlightViolationsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(HighlightViolations);
        }
    }
}
