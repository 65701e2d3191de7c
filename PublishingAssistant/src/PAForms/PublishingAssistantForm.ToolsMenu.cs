/*
 * Dispatches the main form's tools, options, help and sharing menu items, its keyboard shortcuts
 * and the toolbar hotkey messages sent to its window, handing each to a worker routine through the
 * PageToolsExecute family of wrappers. Paragraph shrink and reset, note adjustment, ruby insertion
 * and template creation first check IDAppRunning and an open document, then act on the active
 * document resolved by ActiveCacheUtilities. Hotkey messages carry modifier flags in WParam and a
 * ButtonKeyboardHotKey value in LParam, and each handler is queued through
 * ProgressUtils.InvokeLaterOnUIThread rather than run inside WndProc. Sharing items check approval
 * and internet access before opening a dialog or acting on the active job. The menu button and
 * menu-closed handlers share the menuClosed timestamp.
 */
#pragma warning disable 0168
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using PublishingAssistant.NumberScripts;
using PublishingAssistant.PAScripting;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using IDUtils = PublishingAssistant.Utilities.IDUtilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Form to publish Paratext Scripture
    /// </summary>
    public partial class PublishingAssistantForm : Form
    {
        #region ButtonClicks
        #region ButtonClicks B

        /// <summary>
        /// Resets the paragraph at the active selection through AdjustText(ResetPara), then
        /// revalidates the page while keeping the selection, but only when something changed, Shift
        /// was not held and the ValidateAfterShrinkExpand setting is on. Every path returns null.
        /// The four-argument signature is the one WndProc hands to PageToolsExecute together with
        /// the modifier flags.
        /// </summary>
        public static object ClickParaReset(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
        {
            PADocument padoc = null;
            var didSomething = false;
            // Shift doubles as the switch that skips the follow-up validation.
            var ignoreValidation = shiftKey;
            DebugUtilities.LogKeys(nameof(ClickParaReset), ignoreValidation, false, false);
            if (!IDUtils.IsIDAppRunning())
            {
                return null;
            }
            // The document count is tested first, so the validation call only runs when a document
            // is open. When either test fails, padoc stays null and didSomething stays false, so
            // the null document never reaches KeepSelectionValidatePage.
            if (PAGlobal.IDApp.Documents.Count > 0 &&
                ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out padoc, out _))
            {
                UsageUtilities.TrackProjectUsage(padoc.Preferences, "ResetParagraph");
                didSomething = padoc.AdjustText(AdjustTextTypes.ResetPara);
            }
            if (didSomething)
            {
                if (!ignoreValidation)
                {
                    if (PAGlobal.AppSettings.ValidateAfterShrinkExpand)
                    {
                        KeepSelectionValidatePage(padoc, options);
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Same flow as ClickParaReset, but it applies ShrinkPara and records a different usage
        /// tag.
        /// </summary>
        public static object ClickParaShrink(bool shiftKey, bool controlKey, bool altKey, OperationOptions options)
        {
            PADocument padoc = null;
            var didSomething = false;
            var ignoreValidation = shiftKey;
            DebugUtilities.LogKeys(nameof(ClickParaShrink), ignoreValidation, false, false);
            if (!IDUtils.IsIDAppRunning())
            {
                return null;
            }
            if (PAGlobal.IDApp.Documents.Count > 0 &&
                ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out padoc, out _))
            {
                UsageUtilities.TrackProjectUsage(padoc.Preferences, "ShrinkParagraph");
                didSomething = padoc.AdjustText(AdjustTextTypes.ShrinkPara);
            }
            if (didSomething)
            {
                if (!ignoreValidation)
                {
                    if (PAGlobal.AppSettings.ValidateAfterShrinkExpand)
                    {
                        KeepSelectionValidatePage(padoc, options);
                    }
                }
            }

            return null;
        }
        #endregion

        #region ButtonClicks with Shift key options
        /// <summary>
        /// Adjusts the notes from the selected page on, optionally continuing
        /// with the following documents in the book.
        /// </summary>
        private static object AdjustNotesAllPgs(OperationOptions options)
        {
            // Collects the file path of each document processed. This list is the result when the
            // run continues across the book.
            var docPaths = new List<string>();
            var finished = false;
            if (!IDUtils.IsIDAppRunning())
            {
                return null;
            }
            if (PAGlobal.IDApp.Documents.Count > 0)
            {
                // This overload also yields the book and the job. The job seeds the logged-error
                // list, and the book drives pagination and the move to the next document.
                if (!ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook? pabook,
                        out Job job))
                {
                    return null;
                }
                {
                    UsageUtilities.TrackProjectUsage(doc.Preferences, "AdjustPages");
                    if (options.LogErrors)
                    {
                        options.InitializeLoggedErrorList(job);
                    }

                    // One pass per document. Each pass adjusts notes from the selected page
                    // onward, makes sure the book paginates automatically, then either returns or
                    // opens the next document in the book.
                    for (; ; )
                    {
                        var firstPage = IDUtils.GetSelectedPage(doc);
                        if (firstPage != null)
                        {
                            // Each pass overrides these caller options: all pages from the first,
                            // headers handled, shrinking allowed.
                            options.OnePageOnly = false;
                            options.HandleHeaders = true;
                            options.DoNotShrink = false;
                            finished = doc.DoAdjustNotes(firstPage, options);
                            docPaths.Add(doc.FilePath);
                            // After a complete run the view goes back to the starting page, except
                            // in study bible documents.
                            if (finished && !doc.DocIsStudyBible)
                            {
                                IDUtils.MySetActivePage(firstPage);
                            }
                        }
                        // Cancellation is checked both before and after the repagination step, so
                        // a cancel request is seen between documents.
                        CancelUtilities.CheckCancel();

                        ProgressForm.Reinitialize();
                        PAGlobal.ProgressForm.Show();
                        // When the book's automatic pagination is off, it is switched on and the
                        // book is saved. A two-step progress form is shown while this happens.
                        // Once switched on, later passes skip this block.
                        if (!pabook.AutomaticPagination)
                        {
                            PAGlobal.ProgressForm.ProgressSetMax(2,
                                $"{pabook.Name().EnsureNotEndsWith(".indb", StringComparison.Ordinal)}: Repaginating! Please wait...",
                                $"{pabook.Name().EnsureNotEndsWith(".indb", StringComparison.Ordinal)}: " +
                                Localizer.Str("Repaginating! Please wait..."));
                            pabook.AutomaticPagination = true;
                            pabook.Save(false);
                        }
                        PAGlobal.ProgressForm.Close();

                        CancelUtilities.CheckCancel();
                        // Without ContinueAfterErrors, a run that stopped short ends here. It
                        // returns the path list when spanning the book, otherwise the current
                        // document.
                        if (!finished && !options.ContinueAfterErrors)
                        {
                            // Exit if sub-method stopped short and one document at a time
                            return options.ContinueToNextBook ? docPaths : doc.IDDoc;
                        }
                        // Continue with the next document in the book if requested
                        if (options.ContinueToNextBook)
                        {
                            var tempDoc = doc as PADocument;
                            // When there is no next document, the loop ends with the collected
                            // paths. Otherwise doc and pabook now refer to the newly opened
                            // document for the next pass.
                            if (IDUtils.CloseCurrentAndOpenNextDocInBook(ref tempDoc, ref pabook))
                            {
                                doc = tempDoc;
                            }
                            else
                            {
                                return docPaths;
                            }
                        }
                        else
                        {
                            return doc.IDDoc;
                        }
                    }
                }
            }
            // Reached only when the application is running with no document open. The message is
            // given once as plain text and once localized, as in the other exceptions here.
            throw new InvalidPADataException(
                "You must have an InDesign document open in order to adjust pages.",
                Localizer.Str("You must have an InDesign document open in order to adjust pages."));
        }

        #endregion

        #region Options menu
        private void updateEmailAddressToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Runs through the wrapper that does not need IDApp.
            PageToolsExecuteWithoutInDesign(ClickUpdateEmailAddress);
        }

        private static void ClickUpdateEmailAddress()
        {
            // The dialog action built by RunDialogAction is itself run through the same wrapper.
            PageToolsExecuteWithoutInDesign(FormUtilities.RunDialogAction<UpdateEmailForm>());
        }
        #endregion

        #region Help menu
        private void createJobArchiveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The options argument is ignored, and ClickDebugBackup is called with true.
            PageToolsExecute(options => ClickDebugBackup(true));
        }

        private void showHelpTextsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Flips the setting. Nothing else in this file reads it.
            PAGlobal.AppSettings.ShowHelpTexts = !PAGlobal.AppSettings.ShowHelpTexts;
        }
        #endregion

        private void sendReceiveJobsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteStartingInDesign(() =>
            {
                // Unapproved users get a message box. QuietPACancel then ends the action.
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.", null);
                }
                // Clicked the Send/Receive Jobs tool, and everything is fine.
                // Launch Send/Receive Jobs!
                DebugUtilities.LogKeys("SendReceiveJobs", false, false, false);

                // The internet check runs before the form is hidden, so a failed check leaves the
                // main window visible.
                SharingUtilities.CheckInternet();

                // The main window is hidden for as long as the modal sharing dialog is open, and
                // shown again afterwards, even if the dialog throws.
                Hide();
                try
                {
                    using (var srform = new SharingForm())
                    {
                        FormUtilities.PAShowDialog(srform);
                    }
                }
                finally
                {
                    Show();
                }
            });
        }

        /// <summary>
        /// Uses the same approval gate and message as send/receive. It acts only when IDApp is
        /// running, has a document or book open, and an active job resolves; otherwise it returns
        /// null without a message.
        /// </summary>
        private void userPermissionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(options =>
            {
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.", null);
                }
                DebugUtilities.LogKeys("SetJobPermissions", false, false, false);

                SharingUtilities.CheckInternet();
                if (IDUtils.IsIDAppRunning() && (PAGlobal.IDApp.Documents.Count > 0 || PAGlobal.IDApp.Books.Count > 0))
                {
                    if (ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out var job))
                    {
                        MenuUtilities.ClickUserPermissions(job);
                    }
                }

                return null;
            });
        }

        /// <summary>
        /// Same gate and conditions as the permissions handler, but it sends and receives only the
        /// active job. Ctrl+R also reaches this handler.
        /// </summary>
        private void sendReceiveThisJobToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecute(options =>
            {
                if (!PAGlobal.IsPAApproved)
                {
                    UI.TestableMessageBox("Only approved users may send/receive jobs.",
                        Localizer.Str("Only approved users may send/receive jobs."),
                        null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    throw new QuietPACancel("Unapproved users cannot send/receive jobs.", null);
                }
                // Clicked the Send/Receive Jobs tool, and everything is fine.
                // Launch Send/Receive Jobs!
                DebugUtilities.LogKeys("SendReceiveThisJob", false, false, false);

                SharingUtilities.CheckInternet();
                if (IDUtils.IsIDAppRunning() && (PAGlobal.IDApp.Documents.Count > 0 || PAGlobal.IDApp.Books.Count > 0))
                {
                    if (ActiveCacheUtilities.ValidateAndGetActiveJobLocation(out var job))
                    {
                        MenuUtilities.ClickSendReceiveThisJob(job);
                    }
                }

                return null;
            });
        }

        // Form.DpiChanged (.NET 4.7) is missing under Mono: subscribed apart from InitializeComponent,
        // so that only this subscription is skipped there (TypeLoadException when it is compiled)
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SubscribeDpiChanged() => DpiChanged += PublishingAssistantForm_DpiChanged;

        private void PublishingAssistantForm_DpiChanged(object sender, DpiChangedEventArgs e)
        {
            // Any DPI change reapplies the form's scaling.
            AdjustFormForScaling();
        }

        private void showSmallToolbarIconsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The check mark is toggled before rescaling, so AdjustFormForScaling runs after the
            // item's new state is set.
            var item = (ToolStripMenuItem)sender;
            item.Checked = !item.Checked;
            AdjustFormForScaling();
        }

        /// <summary>
        /// menuClosed is set when the drop-down closes. For example, a button click that first
        /// dismisses the open menu at 0 ms and reaches this handler at 150 ms is within 200 ms, so
        /// the menu is not reopened.
        /// </summary>
        private void uiMenuButton_Click(object sender, EventArgs e)
		{
			// Quietly ignores a menu click that closed the menu a fraction of a second ago
			if (DateTime.Now - menuClosed > TimeSpan.FromMilliseconds(200))
				uiMenuStrip.Show(uiMenuButton, 0, uiMenuButton.Height);
		}

		private void contextMenuStrip1_Closed(object sender, ToolStripDropDownClosedEventArgs e)
        {
			menuClosed = DateTime.Now;
        }

        #endregion
        #region Form Event Handlers

        /// <inheritdoc />
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Each matched combination calls its menu handler with this form as the sender and
            // null event args, then returns true so the key goes no further. Unmatched keys fall
            // through to the base class at the end. Ctrl+C and Ctrl+O both open a job.
            if (keyData == (Keys.A | Keys.Control))
            {
                CreateInDesignDocumentsToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.C | Keys.Control))
            {
                OpenJobToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.D | Keys.Control))
            {
                AdjustIllustrationsToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.E | Keys.Control))
            {
                ExportStylesToCurrentStylesheetToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.G | Keys.Control))
            {
                ChapterVerseToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.J | Keys.Control))
            {
                JobSettingsToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.L | Keys.Control))
            {
                LibraryManagerToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.N | Keys.Control))
            {
                SaveNoteFrameEditsAllPagesToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.O | Keys.Control))
            {
                OpenJobToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.Q | Keys.Control))
            {
                ExitToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.R | Keys.Control))
            {
                sendReceiveThisJobToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.U | Keys.Control))
            {
                ExportToUSFMToolStripMenuItem_Click(this, null);
                return true;
            }

            // This combination is honoured only for developers; for others the key falls through.
            if (keyData == (Keys.Control | Keys.ShiftKey | Keys.Space) && PADeveloper.IsDeveloper)
            {
                userPermissionsToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.Control | Keys.RButton | Keys.MButton | Keys.Space))
            {
                IncreaseSizeOfIllustration_Click(this, null);
                return true;
            }

            if (keyData == (Keys.Control | Keys.Back | Keys.Space))
            {
                DecreaseSizeOfIllustration_Click(this, null);
                return true;
            }

            if (keyData == (Keys.O | Keys.Alt))
            {
                OptionsToolStripMenuItem_Click(this, null);
                return true;
            }

            // The Ctrl+Shift+Alt combinations reach advanced and diagnostic items, including a
            // deliberate exception.
            if (keyData == (Keys.H | Keys.Shift | Keys.Control | Keys.Alt))
            {
                HighlightViolationsToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.M | Keys.Shift | Keys.Control | Keys.Alt))
            {
                AdvancedEditDocumentMetadataToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.R | Keys.Shift | Keys.Control | Keys.Alt))
            {
                RestoreBackupToolStripMenuItem_Click(this, null);
                return true;
            }

            if (keyData == (Keys.X | Keys.Shift | Keys.Control | Keys.Alt))
            {
                ThrowExceptionToolStripMenuItem_Click(this, null);
                return true;
            }

            return base.ProcessCmdKey(ref msg, keyData);
        }

        private void uiMinimizeButton_Click(object sender, EventArgs e)
        {
            WindowState = FormWindowState.Minimized;
        }

        void createSRServerReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Runs without needing IDApp.
            PageToolsExecuteWithoutInDesign(MenuUtilities.CreateSRServerReport);
        }

        private void AddMissingCatalogLinksToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PageToolsExecuteWithoutInDesign(MenuUtilities.AddMissingCatalogLinks);
        }

        private void BackupSRServerDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Wrapped in a lambda so BackupSRServerData fits the wrapper's action signature.
            PageToolsExecuteWithoutInDesign(() => { MenuUtilities.BackupSRServerData(); });
        }
        private void InsertReplaceTableOfContentsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Runs through the wrapper that expects IDApp, unlike the server items above.
            PageToolsExecute(MenuUtilities.ClickInsertTableOfContents);
        }

		/// <summary>
		/// Only the one custom message id is handled here. Every message, including that one, still
		/// goes on to base.WndProc.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			if (m.Msg == 0x8001)
			{
                // The low three bits of WParam are the modifiers: 1 is Shift, 2 is Control and 4
                // is Alt. For example, WParam 5 sets shiftKey and altKey but not controlKey.
                bool shiftKey = ((int)m.WParam & 0x01) == 0x01;  // Flag for the shift key
                bool controlKey = ((int)m.WParam & 0x02) == 0x02;  // Flag for the control key
                bool altKey = ((int)m.WParam & 0x04) == 0x04;
				// LParam selects the toolbar button. Values not listed are ignored.
				switch ((int)m.LParam)
				{
					#region PAGlobal.ButtonKeyboardHotKey B
					case (int)ButtonKeyboardHotKey.ButtonBParaShrink:
						{
							// The modifier flags are captured in the closure, so the queued call
							// sees the keys as they were when the message arrived.
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickParaShrink, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBColumnShrink:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickColumnShrink, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBPageShrink:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickPageShrink, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBParaReset:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickParaReset, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBColumnReset:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickColumnReset, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBPageReset:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickPageReset, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonBParaExpand:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickParaExpand, shiftKey, controlKey, altKey);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey C
					case (int)ButtonKeyboardHotKey.ButtonCColumnExpand:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickColumnExpand, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonCPageExpand:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickPageExpand, shiftKey, controlKey, altKey);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey D
					case (int)ButtonKeyboardHotKey.ButtonDAdjustSelected:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickAdjustSelected, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDAdjustAll:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickAdjustAll, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDUpdateHeader:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								// This handler and a few others take no modifiers, so they use the
								// overload without flags even though the flags were decoded.
								PageToolsExecute(ClickUpdateHeader);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDUpdateHeaderAll:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickUpdateHeaderAll, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDRebuildGutterRuleSelected:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickRebuildGutterRuleSelected);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDRebuildGutterRuleAll:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickRebuildGutterRuleAll, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDRebuildMarginalVerses:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(RebuildMarginalVerses);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonDRebuildMarginalAll:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(RebuildMarginalVersesAll, shiftKey, controlKey, altKey);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey G
					case (int)ButtonKeyboardHotKey.ButtonGImportIllustrations:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickImportIllustrations);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey N
					case (int)ButtonKeyboardHotKey.ButtonNPlaceNotes:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickPlaceNotes, shiftKey, controlKey, altKey);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey V
					case (int)ButtonKeyboardHotKey.ButtonVValidateSelected:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickValidateSelected, shiftKey, controlKey, altKey);
							});
						}
						break;
					case (int)ButtonKeyboardHotKey.ButtonVValidateAll:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickValidateAll, shiftKey, controlKey, altKey);
							});
						}
						break;
					#endregion

					#region PAGlobal.ButtonKeyboardHotKey X
					case (int)ButtonKeyboardHotKey.ButtonXAddPage:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickAddPage, shiftKey, controlKey, altKey);
							});
						}
						break;
						case (int)ButtonKeyboardHotKey.ButtonXNextBook:
						{
							ProgressUtils.InvokeLaterOnUIThread(() => {
								PageToolsExecute(ClickNextBook, shiftKey, controlKey, altKey);
							});
						}
						break;
						#endregion
				}
			}
			base.WndProc(ref m);
		}

		#region Scripts Menu Main

		private void updateTableOfContentsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Runs through the same wrapper as the insert/replace item.
			PageToolsExecute(MenuUtilities.ClickUpdateTableOfContents);

		}
		#endregion

		#endregion Form Event Handlers
		#region Menu Handlers
		#region Sharing
		private void deleteSRJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Both delete items run without needing IDApp.
			PageToolsExecuteWithoutInDesign(MenuUtilities.DeleteSRJob);
		}

		private void deleteSRCatalogToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteWithoutInDesign(MenuUtilities.DeleteSRCatalog);
		}
		#endregion
		#endregion Menu Handlers

		#region Tools Menu
		private void experimentalRubyToolStripMenuItem_Click(object sender, EventArgs e)
        {
			PageToolsExecute(ClickRuby);
		}

        /// <summary>
        /// For every story in the active document, reads the "HiddenChapter" text metadata and sets
        /// a ruby annotation on the character found one position after each entry's start offset.
        /// The ruby text comes from the second '|'-separated field of the entry's data, passed
        /// through a number script. Returns the document, or null when nothing was open.
        /// </summary>
        private object ClickRuby()
        {
			PADocument padoc = null;
			DebugUtilities.LogKeys("ExperimentalRuby", false, false, false);
			if (!IDUtils.IsIDAppRunning())
			{
				return null;
			}
			if (PAGlobal.IDApp.Documents.Count > 0 &&
				ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out padoc, out _))
			{
				UsageUtilities.TrackProjectUsage(padoc.Preferences, "ExperimentalRuby");
				foreach (var story in padoc.IDDoc.Stories.IDToEnumerable())
				{
					var tmds = TextMetadataUtilities.ExtractTextMetadata(story, "HiddenChapter",
						new BreakingChanges(padoc.Preferences));
					var n = tmds.Count;
					// Stories without entries never show the progress form.
					if (0 < n)
					{
						var completed = 0;
						ProgressForm.Reinitialize();
						PAGlobal.ProgressForm.Show();
						PAGlobal.ProgressForm.ProgressSetMax(n,
							"Inserting Ruby verses: ",
							Localizer.Str("Inserting Ruby verses: "));
						// A new converter is built for each story that has entries.
						var _NI = NumberScripts.NumberScripts.LanguageFactory("Chinese Traditional Very Short");
						foreach (var tmd in tmds)
						{
							var start = tmd.StartOffset.Index;
							var chStart = story.Characters.IDItem(start + 1);
							chStart.RubyFlag = true;
							// The data must contain at least one '|'. For example, "a|12" passes
							// "12" to ConvertByParts, while data with no '|' makes the index [1]
							// throw.
							chStart.RubyString = _NI.ConvertByParts(tmd.Data.Split('|')[1]);
							completed++;
							PAGlobal.ProgressForm.ProgressSetValue(completed);
							// Cancellation is checked after each character, so progress reflects
							// the characters already annotated.
							CancelUtilities.CheckCancel();
						}

						PAGlobal.ProgressForm.Close();
					}
				}
			}

			return padoc?.IDDoc; 
		}
		#endregion Tools Menu

		private void uiSalvageDocumentToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(MenuUtilities.SalvageCorruptedDocument);
		}

		private void enableToolbarKeyboardShortcutsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The three items below run through the starting wrapper.
			PageToolsExecuteStartingInDesign(MenuUtilities.EnableDisableToolbarShortcuts);
		}

		private void rebuildFontCatalogToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(MenuUtilities.ThoroughRebuildFontCatalog);
		}

		private void quickRebuildFontCatalogToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecuteStartingInDesign(MenuUtilities.QuickRebuildFontCatalog);
		}

		private void reflectPagesInDocumentToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Both items here act through the IDApp-expecting wrapper.
			PageToolsExecute(MenuUtilities.ReflectPagesInDocument);
		}

		private void UiRenumberConditionalTextToolStripMenuItem_Click(object sender, EventArgs e)
		{
			PageToolsExecute(MenuUtilities.RenumberConditionalText);
		}

		private void UiCreateTemplateToolStripMenuItem_Click(object? sender, EventArgs? e)
		{
			// CreateTemplate returns nothing, so the void overload of PageToolsExecute is used.
			PageToolsExecute(CreateTemplate);
		}

		/// <summary>
		/// Builds a template from the active document's job. If IDApp is not running, it returns
		/// quietly; if IDApp is running with no document open, it throws.
		/// </summary>
		private static void CreateTemplate()
		{
			DebugUtilities.LogKeys(nameof(CreateTemplate), false, false, false);
			if (!IDUtils.IsIDAppRunning())
			{
				return;
			}
			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument padoc, out _,
						out Job job))
				{
					var savedStylesheetToUse = job.JobSpecs.GetValue("ppUseSavedStylesheet");
					// "None" and "Current" both become an empty name before CreateTemplate is
					// called. Any other saved stylesheet value is passed through unchanged.
					if (savedStylesheetToUse == "None" || savedStylesheetToUse == "Current")
					{
						savedStylesheetToUse = "";
					}

					Template.CreateTemplate(job, savedStylesheetToUse);
				}
			}
			else
			{
				throw new InvalidPADataException(
					"You must have an InDesign document open in order to create a template.",
					Localizer.Str("You must have an InDesign document open in order to create a template."));
			}
		}

		/// <summary>
		/// Builds a console inside the starting wrapper and registers it in
		/// PAGlobal.ConsoleWindows. It is shown only after the wrapper returns, and only if it was
		/// created.
		/// </summary>
		private static void ShowConsoleWindow(Func<ConsoleWindow> createConsole)
		{
			ConsoleWindow? console = null;
			PageToolsExecuteStartingInDesign(() => 
			{
				try
				{
					console = createConsole();
					PAGlobal.ConsoleWindows.Add(console);
				}
				catch (Exception ex)
				{
					ErrorUtils.LogException(ex);
					// A null console means the factory itself failed, so the message carries its
					// error text. Otherwise the failure came after creation, and the user is
					// pointed to the console.
					if (console == null)
					{
						throw new InvalidPADataException(
							$"Could not create console. Error Message: {ex.Message}",
							string.Format(Localizer.Str("Could not create console. Error Message: {0}"), ex.Message));
					}
					throw new InvalidPADataException(
						"There was an error in the script. See console for more details.",
						Localizer.Str("There was an error in the script. See console for more details."));

				}
			});
			console?.Show();
		}

		/// <summary>
		/// Opens an interactive console with empty script text, the system assemblies and the
		/// system imports.
		/// </summary>
		private void InteractiveToolStripMenuItem_Click(object sender, EventArgs e) =>
			ShowConsoleWindow(() => new ConsoleWindow("", true, null, null, null,
				AssemblyProvider.GetSystemAssemblies(), AssemblyProvider.SystemImports));
	}
}
