/*
 * Holds the job-switching logic and the event handlers of the job specifications form.
 * InnerChangeJob saves the outgoing job and builds or clears Job. It then reloads stylesheets and
 * controls, and it points the job combo back at the old job when saving or loading fails. While it
 * does so it raises resettingIndex, which tells handlers such as SelectTemplate to ignore the
 * selection changes the form makes itself. SelectTemplate previews or applies a .tb or .isty
 * template, and it extracts bundle files when the job lacks them or the bundle has changed. Most
 * menu and button actions run through ClickExecute or DebugUtilities.CatchEventExceptions, and the
 * separator Leave handlers offer to turn plain spaces into figure spaces, each with a per-job
 * setting that silences its prompt.
 */
namespace PublishingAssistant.PAForms
{
    using System;
    using System.Diagnostics;
    using System.Globalization;
    using System.IO;
    using System.Windows.Forms;
    using Paratext.Base;
    using Paratext.Data;
    using NetLoc;
    using PtxUtils;
    using PublishingAssistant.Documents;
    using PublishingAssistant.Utilities;

    public partial class JobSpecificationsForm
    {
		#region Private functions

		/// <summary>
		/// Switches the form from oldJobName to newJobName and returns the name that ends up
		/// selected. That is oldJobName when the old job fails to save or the new entry begins with
		/// the comment delimiter, and newJobName otherwise. An empty newJobName clears Job. When
		/// fix is true, as on the recovery call from its own catch block, a failure returns
		/// newJobName without rethrowing or recursing again.
		/// </summary>
		private string InnerChangeJob(string oldJobName, string newJobName, bool fix)
		{
			// Check that the user has roles in the project...
			if (!this.scrText.Permissions.HaveAnyRole && !PADeveloper.IsSupporter)
			{
				UI.TestableMessageBox(string.Format(
					"You do not have a role in the \"{0}\" project. Ask the project administrator to give you consultant permissions. Without permissions, "
					+ "are you allowed to view and modify jobs but you can't create new documents.", this.scrText.Name),
					string.Format(NetLoc.Localizer.Str("You do not have a role in the \"{0}\" project. Ask the project administrator to give you consultant permissions. Without permissions, "
						+ "are you allowed to view and modify jobs but you can't create new documents."), this.scrText.Name),
					NetLoc.Localizer.Str("Select Project"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}

			// Let's save the old job if it hasn't already been saved.
			if (oldJobName != "" && oldJobName != newJobName)
			{
				// Only a name still present in the combo is saved. If the old name has left the
				// list, IndexOf gives -1 and the save is skipped.
				var oldIndex = ppJobName.Items.IndexOf(oldJobName);
				// When SaveChanges reports failure, the switch is abandoned, the combo is pointed
				// back at the old job, and the old name is returned.
				if (oldIndex >= 0 && !SaveChanges(null, oldJobName, false))
				{
					// First reset the job name to the previous one before the invalid one was entered:
					this.resettingIndex = true;
					// resettingIndex is raised only around this assignment, so handlers that check
					// it, SelectTemplate among them, return early for this programmatic change.
					this.ppJobName.SelectedIndex = oldIndex;
					this.resettingIndex = false;
					return oldJobName;
				}
			}

			// Entries starting with COMBO_COMMENT_DELIMETER cannot be opened as jobs, so choosing
			// one snaps the combo back to the old job. If oldJobName is not in the list, IndexOf
			// gives -1 and the selection is cleared instead.
			if (newJobName.StartsWith(COMBO_COMMENT_DELIMETER))
			{
				// First reset the job name to the previous one before the invalid one was entered:
				this.resettingIndex = true;
				this.ppJobName.SelectedIndex = ppJobName.Items.IndexOf(oldJobName);
				this.resettingIndex = false;
				return oldJobName;
			}

			// processingJobSelection stays true while controls are reloaded. It is cleared on
			// success before EnableDisableControls runs, and also in the catch block before any
			// recovery.
			this.processingJobSelection = true;
			try
			{
				// This record keeping needs to be done early in case there is a resurrection dialog below.
				ActiveCacheUtilities.RecordActiveNames(scrText.Directory, newJobName, null);

				if (newJobName == "")
				{
					// An empty name means no job. Job is cleared, but the stylesheet and control
					// reload below is skipped, and ppJobName.Tag is left as it was.
					Job = null;
				}
				else
				{
					// When the new name equals readOnlyJob, no new Job is built here and the Job
					// already assigned is kept.
					if (this.readOnlyJob != newJobName)
						Job = new Job(newJobName, this.scrText);

					// A new job repopulates the stylesheets, passing the inverse of
					// newJobResetSpecs, and receives fresh JobSpecs built with creatingNewJob set.
					// An existing job instead gets every list refreshed and every control reset,
					// then its saved values loaded.
					if (this.creatingNewJob)
					{
						// Repopulate the list of stylesheets to always include those in the job:
						PopulateStylesheets(!this.newJobResetSpecs);
                        Job.JobSpecs = new JobSpecs(Job.JobName, Job.ScrText, this.creatingNewJob);
                    }
                    else
					{
						PopulateStylesheets(false);
						PopulateHyphenationCombo();
						// SetSpecificationDefaults must run before LoadControlsFromSavedData, so
						// the saved values are applied over the defaults and not overwritten by
						// them.
						SetSpecificationDefaults();
                        LoadControlsFromSavedData(Job);
						ChangeJobType();
					}

					// Study Bible jobs also get their layout file handled and their categories set
					// up from the job's own project, both on a new job and on an existing one.
					if (IsStudyBible())
					{
						HandleStudyBibleLayoutFileIsRequiredAndExists(false);
						SetupCategories(Job.ScrText);
					}

					// Tag records the job name that was actually loaded into the controls.
					ppJobName.Tag = newJobName;
				}

				// close page layout form if currently open
				if (this.customLayoutForm != null)
				{
					// A page layout form opened by EditSBLayout was built for the previous Job, so
					// it is closed on every switch, including a switch to no job.
					this.customLayoutForm.Close();
				}

				// Save this to always be the last job opened.
				PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", newJobName);
                // The last-job setting saved just above records even an empty name.
                // checkBoxOptimizeFit is reset on every switch rather than carried over from the
                // previous job.
                this.checkBoxOptimizeFit.Checked = false;

                this.processingJobSelection = false;
				EnableDisableControls(false);
			}
			catch (Exception ex)
			{
				// On failure the exception is logged first. With fix set, the new name is returned
				// without further recovery. With no previous job, the combo is cleared and the
				// exception rethrown. Otherwise the combo is pointed back at the old job, that job
				// is reloaded by a recursive call, and the original exception is still rethrown to
				// the caller.
				ErrorUtils.LogException(ex);

				// reset everything when there's a problem
				this.processingJobSelection = false;
                if (fix)
                    return newJobName;
				if (string.IsNullOrEmpty(oldJobName))
				{
					this.ppJobName.SelectedIndex = -1;
					throw;
				}
				this.resettingIndex = true;
				this.ppJobName.SelectedIndex = this.ppJobName.Items.IndexOf(oldJobName);
				this.resettingIndex = false;
				// Passing an empty old name skips the save step for the job that just failed, and
				// fix = true makes a failing reload return instead of recursing again.
				InnerChangeJob("", oldJobName, true);
				throw;
			}

			return newJobName;
		}

		#endregion Private functions

		#region Event methods

		/// ------------------------------------------------------------------------------------
		private void ppControl_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// ValidateAgainIfError does the work. Any exception it throws is caught by
			// CatchEventExceptions rather than escaping the Validating event.
			DebugUtilities.CatchEventExceptions(() => ValidateAgainIfError(sender));
		}

		/// ------------------------------------------------------------------------------------
		private void SelectTemplate(bool apply)
		{
			// With apply true, the name comes from ppUseSavedStylesheet and the template is loaded
			// into the job. With apply false, the name comes from the list box text and the
			// template is previewed as an image and summary, though a .tb bundle may still have
			// files extracted.
			string templateName;
			if (apply)
			{
				templateName = ppUseSavedStylesheet;
				Trace.TraceInformation("~~~ New template name: {0}", templateName);
			}
			else
				templateName = uiTemplatesListBox.Text;

			// Selections made by the form itself, flagged by ignoreClick or resettingIndex, are
			// ignored. The name is read first, so the trace line above appears even for ignored
			// calls.
			if (ignoreClick || resettingIndex)
				return;

			// Names starting with the comment delimiter or with a space are not loaded as
			// templates, and the control reverts to lastSelectedStylesheetName. On the apply path
			// resettingIndex is raised, so any re-entry caused by the assignment returns at the
			// check above.
			if (templateName.StartsWith(COMBO_COMMENT_DELIMETER, StringComparison.Ordinal) || templateName.StartsWith(" ", StringComparison.Ordinal))
			{
				if (apply)
				{
					this.resettingIndex = true;
					this.ppUseSavedStylesheet = this.lastSelectedStylesheetName;
					this.resettingIndex = false;
				}
				else
				{
					this.uiTemplatesListBox.Text = this.lastSelectedStylesheetName;
				}
				return;
			}

			// Only an accepted name becomes the fallback used for later reverts.
			this.lastSelectedStylesheetName = templateName;

			ErrorUtils.LogParameters("PAE-11329", "templateName", templateName);

			if (apply)
			{
				// Load default job specs for ini and isty files:
				if (templateName.EndsWith(".tb", StringComparison.OrdinalIgnoreCase) || templateName.EndsWith(".isty", StringComparison.OrdinalIgnoreCase) || this.newJobResetSpecs)
				{
					// Applying a .tb or .isty, or any template while newJobResetSpecs is set,
					// first resets every spec to its defaults. resettingIndex stays raised while
					// the chosen name is written back, so that write does not trigger a nested
					// selection.
					this.resettingIndex = true;

					SetSpecificationDefaults();

					// Restore this templateName or it gets overwritten by the defaults:
					this.ppUseSavedStylesheet = templateName;

					this.resettingIndex = false;
				}
			}
			ErrorUtils.LogParameters("PAE-11329", "templateName", templateName);

			if (templateName.EndsWith(".tb", StringComparison.OrdinalIgnoreCase))
			{
				// timeStamp is the bundle file's modification time in round-trip "O" format. It is
				// compared as a string with the TemplateTime stored in the job settings.
				string timeStamp = FileUtils.GetModificationDate(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, templateName)).ToString("O");

				// Let's first check if this is a template that has been modified since the last time it was used:
				bool extract = (!File.Exists(PathUtilities.GetObjectStylesPath(this.Job.JobDirectory)));
				// Extraction is forced when the job has no object styles file, or when the derived
				// stylesheet is missing from the styles folder. The stylesheet name is formed from
				// the part before the last dot, so Bold.tb maps to tb_Bold.isty. The .tb suffix
				// guarantees the dot exists, so the Substring cut is valid.
				if (!File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory,
					"tb_" + templateName.Substring(0, templateName.LastIndexOf(".", StringComparison.Ordinal)) + ".isty")))
				{
					extract = true;
				}

				// If all the files that should be there are there then proceed to
				// check if the time stamp of the tb has changed and, if so, prompt
				// the user to overwrite.
				if (!extract)
				{
					// Only when the job last used a different template, or this bundle's timestamp
					// differs from the one stored, does CompareTemplateBundle run. An empty result
					// means the files match, so only the recorded name and time are updated.
					if (templateName != this.Job.JobSettings.TemplateName || timeStamp != this.Job.JobSettings.TemplateTime)
					{
						string changedFiles = CompareTemplateBundle(templateName);
						if (changedFiles != "")
						{
							// When applying, the user is asked: Cancel abandons the whole
							// selection, Yes sets extract, and No keeps the job's files. A preview
							// sets extract without asking.
							if (apply)
							{
								string msg = String.Format("It appears that the template bundle has been modified since the last time you used it for this job. " +
									"The changed files are: {0}. Do you wish to use the template bundle files and overwrite the job's existing files?", changedFiles);
								string locMsg = String.Format(NetLoc.Localizer.Str("It appears that the template bundle has been modified since the last time you used it for this job. " +
									"The changed files are: {0}. Do you wish to use the template bundle files and overwrite the job's existing files?"), changedFiles);
								DialogResult result = WarningForm.ShowWarning(msg, locMsg, NetLoc.Localizer.Str("Overwrite From Template"),
									MessageBoxButtons.YesNoCancel, Job, WarningForm.WarningKey.OverwriteTemplateBundleFiles);
								if (result == DialogResult.Cancel)
									return;
								if (result == DialogResult.Yes)
									extract = true;
							}
							else
								extract = true;
						}
						else
						{
							// Update the template name and time stamp to match.
							Job.JobSettings.TemplateName = templateName;
							Job.JobSettings.TemplateTime = timeStamp;
							Job.JobSettings.Save();
						}
					}
				}

				// There are four outcomes. Apply with extract loads the freshly extracted bundle
				// and records its name and time. Preview with extract only extracts for display.
				// Apply without extract reloads the existing tb_ stylesheet. Preview without
				// extract shows the existing tb_ stylesheet.
				if (extract && apply)
				{
					var extractedStylesheet = this.LoadTemplateBundle(templateName);
					LoadTemplate(extractedStylesheet);
					ShowTemplateImage(extractedStylesheet);
					ShowTemplateSummary(extractedStylesheet);
					Job.JobSettings.TemplateName = templateName;
					Job.JobSettings.TemplateTime = timeStamp;
					Job.JobSettings.Save();
				}
				else if (extract)
				{
					string extractedStylesheet = this.ExtractStylesheets(templateName);
					ShowTemplateImage(extractedStylesheet);
					ShowTemplateSummary(extractedStylesheet);
				}
				else
				{
					if (apply)
					{
						if (!LoadTemplate("tb_" + templateName.Substring(0, templateName.LastIndexOf(".", StringComparison.Ordinal)) + ".isty"))
						{
							// When the existing stylesheet fails to load, the recorded template
							// name is cleared and its time set to DateTime.MinValue. The next
							// selection then differs from the stored values and goes through the
							// comparison again.
							Job.JobSettings.TemplateName = "";
							Job.JobSettings.TemplateTime = DateTime.MinValue.ToString("O");
							Job.JobSettings.Save();
						}
					}
					else
					{
						string stylesheetName = "tb_" + templateName.Substring(0, templateName.LastIndexOf(".", StringComparison.Ordinal)) + ".isty";
						ShowTemplateImage(stylesheetName);
						ShowTemplateSummary(stylesheetName);
					}
				}
			}
			else if (templateName.EndsWith(".isty", StringComparison.OrdinalIgnoreCase))
			{
				// A .isty stylesheet is loaded directly, with no bundle or timestamp checks, and
				// ChangeJobType runs after it so the job type reflects the loaded stylesheet.
				if (apply)
				{
					LoadTemplate(templateName);
					ChangeJobType();
				}

				ShowTemplateImage(templateName);
				ShowTemplateSummary(templateName);
			}
			else
			{
				// "None", "Current" and an empty name are accepted without any action. Any other
				// extension is logged and then raises NotSupportedException.
				if (templateName != "None" && templateName != "Current" && templateName != "")
				{
					ErrorUtils.LogParameters("templateName", templateName);
					throw new System.NotSupportedException();
				}
			}
		}

		/// ------------------------------------------------------------------------------------
		private void JobSpecificationsForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			DebugUtilities.CatchEventExceptions(() =>
                {
					// Closing is cancelled when SaveChanges reports failure. ready is cleared even
					// when the close is cancelled.
					e.Cancel = !SaveChanges();
					this.ready = false;
                });
		}

		/// ------------------------------------------------------------------------------------
		private void ButtonRefreshStyles_Click(object sender, EventArgs e)
		{
			ClickExecute(() => PopulateStylesheets(true));
		}

		/// ------------------------------------------------------------------------------------
		private void TabControlSpecs_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The concordance column width label is recomputed only when tabPageOther is selected.
			// Controls are re-enabled or disabled on every tab change.
			if (this.tabControlJobSpecifications.SelectedTab == this.tabPageOther)
				this.UpdateConcColWidthLabel(sender, e);
			EnableDisableControls(false);
		}

		/// ------------------------------------------------------------------------------------
		private void UpdateConcColWidthLabel(object sender, EventArgs e)
		{
			// Column width is (page width - inside margin - outside margin - gutter × (columns -
			// 1)) / columns, with each measurement converted by UnitUtilities before the
			// arithmetic. For example, a page width of 148, margins of 15 and 12, a gutter of 4
			// and 3 columns give (121 - 8) / 3, shown as 37.67. A non-numeric column count makes
			// Convert.ToInt32 throw.
			var pageWidth = UnitUtilities.ConvertStringValueToUnits(this.ppPageWidth.Text);
			var innerMargin = UnitUtilities.ConvertStringValueToUnits(this.ppMarginInside.Text);
			var outerMargin = UnitUtilities.ConvertStringValueToUnits(this.ppMarginOutside.Text);
			var gutterWidth = UnitUtilities.ConvertStringValueToUnits(this.ppColumnGutter.Text);
			var numberOfCols = Convert.ToInt32(ppConcNumberOfColumns.Text);
			var columnWidth = ((pageWidth - innerMargin - outerMargin) - (gutterWidth * (numberOfCols - 1))) / numberOfCols;
			labelConcColWidth.Text = NetLoc.Localizer.Str("Column Width: ") + columnWidth.ToString("F2", CultureInfo.InvariantCulture) + " mm";
		}

		/// ------------------------------------------------------------------------------------
		private void ppItalicFontName_EnabledChanged(object sender, EventArgs e)
		{
			// Each face control follows the Enabled state of its font-name control, but it stays
			// disabled while its own name is listed in disabledControlNames.
			this.ppItalicFaceName.Enabled = ((Control)sender).Enabled && !disabledControlNames.Contains("ppItalicFaceName");
		}
		/// ------------------------------------------------------------------------------------
		private void ppBoldFontName_EnabledChanged(object sender, EventArgs e)
		{
			this.ppBoldFaceName.Enabled = ((Control)sender).Enabled && !disabledControlNames.Contains("ppBoldFaceName");
		}
		/// ------------------------------------------------------------------------------------
		private void ppBoldItalicFontName_EnabledChanged(object sender, EventArgs e)
		{
			this.ppBoldItalicFaceName.Enabled = ((Control)sender).Enabled && !disabledControlNames.Contains("ppBoldItalicFaceName");
		}
		/// ------------------------------------------------------------------------------------
		private void ppTitleMainFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Each title font change reapplies the default style for that title level.
			SetDefaultTitleMainStyle();
		}
		/// ------------------------------------------------------------------------------------
		private void ppFontTitleSectionFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			SetDefaultTitleSectionStyle();
		}
		/// ------------------------------------------------------------------------------------
		private void ppFontTitleMajorSectionFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			SetDefaultTitleMajorSectionStyle();
		}
		/// ------------------------------------------------------------------------------------
		private void ppFontTitleSubSectionFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			SetDefaultTitleSubSectionStyle();
		}

		/// ------------------------------------------------------------------------------------
		private void SaveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClickExecute(() =>
			{
				// Saving is refused with InvalidPADataException when no project or job is loaded.
				// When ValidateUISpecs fails, the handler returns without saving anything.
				if (scrText == null || Job == null)
				{
					throw new InvalidPADataException("You must select a project and a job before you can save your settings.",
						NetLoc.Localizer.Str("You must select a project and a job before you can save your settings."));
				}

				if (!ValidateUISpecs(false, true))
					return;

				SaveChanges(forceSave: true);
			});
		}

		/// ------------------------------------------------------------------------------------
		private void ExitToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Exit and Close differ only in the DialogResult handed to the caller, No versus OK,
			// and both clear FontCatalog.JustIdling first. FormClosing still runs SaveChanges
			// afterwards and may cancel the close.
			FontCatalog.JustIdling = false;
			this.DialogResult = DialogResult.No;
			this.Close();
		}

		/// ------------------------------------------------------------------------------------
		private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
		{
			FontCatalog.JustIdling = false;
            this.DialogResult = DialogResult.OK;
            this.Close();
		}

		private void CreateInDesignDocumentsToolStripMenuItem_Click(object sender, EventArgs e)
		{
            // Passing true asks ClickExecute to refresh the UI after the documents are created, as
            // with the other refreshUI callers.
            ClickExecute(CreateDocs, true);
        }

        /// ------------------------------------------------------------------------------------
        private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
		{
			WindowUtilities.ShowSplashScreen(true);
		}


		private void JobSettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ClickExecute(EditJobSettings, /*refreshUI*/ true);
        }

		private void EditJobSettings()
		{
			// AdjustmentProps is created from AdjustmentProps.ini in the job directory whenever
			// the job has none yet.
			if (Job.AdjustmentProps == null)
				Job.AdjustmentProps = new AdjustmentProperties(Path.Combine(Job.JobDirectory, "AdjustmentProps.ini"));

			// Nothing opens unless EnsureIDIsRunning succeeds. The job book is then initialised,
			// and its name is passed to the dialog along with the six squash and stretch spacing
			// texts.
			if (!EnsureIDIsRunning())
				return;
			// load the jobBook
			var jobBookName = Job.InitJobBook();

			using (var jobSettingsForm = new JobSettingsForm())
			{
				jobSettingsForm.Init(ppSpacingGlyphScaleSquash.Text, ppSpacingGlyphScaleStretch.Text, ppSpacingLetterSquash.Text,
					ppSpacingLetterStretch.Text, ppSpacingWordSquash.Text, ppSpacingWordStretch.Text, Job, jobBookName);
				jobSettingsForm.PAShowDialog();
			}
		}

		/// ------------------------------------------------------------------------------------
		private void EditAllChangesFilesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Opens all five changes files in a fixed order. Each single-file menu item below
			// opens just one of them for the current Job.
			ShellUtilities.ShowChangesFile("changes.txt", Job);
			ShellUtilities.ShowChangesFile("undoChanges.txt", Job);
			ShellUtilities.ShowChangesFile("finalChanges.txt", Job);
			ShellUtilities.ShowChangesFile("headerChanges.txt", Job);
			ShellUtilities.ShowChangesFile("captionChanges.txt", Job);
		}

		/// ------------------------------------------------------------------------------------
		private void EditChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShellUtilities.ShowChangesFile("changes.txt", Job);
		}

		/// ------------------------------------------------------------------------------------
		private void EditUndoChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShellUtilities.ShowChangesFile("undoChanges.txt", Job);
		}

		/// ------------------------------------------------------------------------------------
		private void EditFinalChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShellUtilities.ShowChangesFile("finalChanges.txt", Job);
		}

		/// ------------------------------------------------------------------------------------
		private void EditHeaderChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShellUtilities.ShowChangesFile("headerChanges.txt", Job);
		}

		/// ------------------------------------------------------------------------------------
		private void EditCaptionChangestxtToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShellUtilities.ShowChangesFile("captionChanges.txt", Job);
        }

        /// ------------------------------------------------------------------------------------
        private void ppNoteFrameStyle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (ignoreClick)
                return;

            EnableDisableControls();
        }

		/// ------------------------------------------------------------------------------------
		private void FileToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
            // Prevent waiting for FontCatalog idling if the user needs the menu quickly.
            // We don't want differing behavior when the menu needs idling, though, so we
            // don't set it to 0.
            FontCatalog.waitForIdling = 60000;

            // Job-dependent items need an open job. The template folder item is always enabled
            // because it does not depend on a job.
            bool enable = (Job != null);
			saveToolStripMenuItem.Enabled = enable;
            uiSendReceiveThisJobToolStripMenuItem.Enabled = enable;
            uiSendReceiveThisJobForceUpdateToolStripMenuItem.Enabled = enable;
            userPermissionsToolStripMenuItem.Enabled = enable;
            uiOpenJobFolderToolStripMenuItem.Enabled = enable;
            uiOpenProjectFolderToolStripMenuItem.Enabled = enable;
            uiOpenTemplateFolderToolStripMenuItem.Enabled = true;
		}

		/// ------------------------------------------------------------------------------------
		private void CreateTemplateFromCurrentConfigurationToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ClickExecute(CreateTemplate, /*refreshUI*/ true);
		}

		/// ------------------------------------------------------------------------------------
		private void ToolsToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
            // When ClickExecute returns false, the POD bundle item is disabled, so an enabled
            // state left from an earlier opening is not carried forward.
            if (!ClickExecute(() =>
                {
                    // Prevent waiting for FontCatalog idling if the user needs the menu quickly.
                    // We don't want differing behavior when the menu needs idling, though, so we
                    // don't set it to 0.
                    FontCatalog.waitForIdling = 60000;

                    // These Tools items mirror the Enabled state of the matching buttons, and the
                    // template and job-settings items need an open job.
                    createInDesignDocumentsToolStripMenuItem.Enabled = buttonCreateIDDocs.Enabled;
				    appendToOpenDocumentToolStripMenuItem.Enabled = buttonAppendToOpenDocument.Enabled;
				    createTemplateFromCurrentConfigurationToolStripMenuItem.Enabled = (Job != null);
				    jobSettingsAndAdjustOverridesToolStripMenuItem.Enabled = (Job != null);

				    PADocument paCurrDoc = null;
				    if (IDUtilities.IsIDAppRunning())
				    {
					    // If we have a current IndesignDocument we also need a reference to the current PABook
					    if (PAGlobal.IDApp.Documents.Count > 0)
						    ActiveCacheUtilities.GetActiveDocument(out paCurrDoc, out var paBook);
				    }

				    // The POD item is enabled only when the app is running, has at least one
				    // document open, and GetActiveDocument yields a PADocument.
				    prepareAndSubmitPODBundleToolStripMenuItem.Enabled = (paCurrDoc != null);
				    uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Checked = PAGlobal.AppSettings.EnableToolbarShortcuts;
                }))
            {
                prepareAndSubmitPODBundleToolStripMenuItem.Enabled = false;
            }
		}

		/// ------------------------------------------------------------------------------------
		private void AppendToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ClickExecute(AppendDocs, /*refreshUI*/ true);
        }

		/// ------------------------------------------------------------------------------------
		private void HelpOnMeasurementUnitsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShowHelpOnMeasurementUnits();
		}

		/// ------------------------------------------------------------------------------------
		private void LocalizationToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ClickExecute(ChangeUILanguage, /*refreshUI*/ true);
        }

        private void ChangeUILanguage()
        {
            using var form = new ChangeUserInterfaceLanguageForm((ParatextLocalizer)Localizer.Default);
            form.PAShowDialog();
        }

        /// ------------------------------------------------------------------------------------
        private void UserManualToolStripMenuItem_Click(object sender, EventArgs e)
		{
			MenuUtilities.ClickHelp();
		}

		/// ------------------------------------------------------------------------------------
		private void ViewTraceLogToolStripMenuItem_Click(object sender, EventArgs e)
		{
			DebugUtilities.ViewTraceLog();
		}

		/// ------------------------------------------------------------------------------------
		private void uiSalvageDocumentToolStripMenuItem_Click(object sender, EventArgs e)
		{
            ClickExecute(MenuUtilities.SalvageCorruptedDocument, /*refreshUI*/ true);
		}

		/// ------------------------------------------------------------------------------------
		private void HelpToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
            // Prevent waiting for FontCatalog idling if the user needs the menu quickly.
            // We don't want differing behavior when the menu needs idling, though, so we
            // don't set it to 0.
            FontCatalog.waitForIdling = 60000;

            // The advanced menu is hidden in test mode. Otherwise supporters always see it, and
            // others see it only when Shift is held as the menu opens, which shows as a negative
            // key state.
            advancedToolStripMenuItem.Visible = !UI.TestMode
			        && (PADeveloper.IsSupporter || FormUtilities.GetKeyState((int)Keys.ShiftKey) < 0);
            uiSupportersToolStripMenuItem.Visible = PADeveloper.IsSupporter;
            // The check marks are refreshed from the app settings each time the menu opens, so
            // they follow changes made elsewhere.
            automaticallyUpdatePublishingAssistantToolStripMenuItem.Checked = PAGlobal.AppSettings.AutomaticUpdates;
			showHelpTextsToolStripMenuItem.Checked = PAGlobal.AppSettings.ShowHelpTexts;
		}

		/// ------------------------------------------------------------------------------------
		private void WhatsNewToolStripMenuItem_Click(object sender, EventArgs e)
		{
			MenuUtilities.ClickWhatsNew();
		}

		/// ------------------------------------------------------------------------------------
		private void ReportAProblemToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ClickExecute(MenuUtilities.ClickReportAProblem, true);
        }

        /// ------------------------------------------------------------------------------------
        private void CheckForUpdatesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClickExecute(MenuUtilities.CheckForUpdatesSync);
		}

		/// ------------------------------------------------------------------------------------
		private void AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClickExecute(ChangeAutomaticUpdateSetting);
		}

		private void ChangeAutomaticUpdateSetting()
		{
			// Toggles the stored automatic-update setting and then starts an asynchronous update
			// check.
			PAGlobal.AppSettings.AutomaticUpdates = !PAGlobal.AppSettings.AutomaticUpdates;
			PAUtilities.CheckForUpdatesAsync();
		}

		/// ------------------------------------------------------------------------------------
		private void ButtonEditSbLayout_Click(object sender, EventArgs e)
		{
			ClickExecute(EditSBLayout);
		}

		private void EditSBLayout()
		{
			// Editing needs an open job whose name is not readOnlyJob. Otherwise
			// InvalidPADataException is thrown inside ClickExecute.
			if (Job == null || ppJobName.Text == "" || ppJobName.Text == this.readOnlyJob)
				throw new InvalidPADataException("You must have an open job in order to edit the study Bible page layout.",
					NetLoc.Localizer.Str("You must have an open job in order to edit the study Bible page layout."));

			HandleStudyBibleLayoutFileIsRequiredAndExists(false);
			SetupCategories(Job.ScrText);

			// This is a developer-only feature
			DebugUtilities.DebugSave(SBUtilities.DeserializableFilePath(Job.JobDirectory));

			// Bring up the Custom Page Layout editor
			if (customLayoutForm == null || customLayoutForm.IsDisposed)
			{
				// The layout form is reused while it exists and is not disposed, and it is
				// re-initialised with sbPageDef before each showing.
				customLayoutForm = new CustomPageLayoutForm(this, Job.ScrText, Job);
			}
			customLayoutForm.Init(sbPageDef);
			customLayoutForm.PAShowDialog(this);

			// After the modal editor returns, the layout button's error is cleared, the study
			// Bible fields are validated again, and the categories are redisplayed.
			errorProviderForm.SetError(buttonEditPageLayout, "");
			ValidateSBFields();
			ShowCategories();
		}

		/// ------------------------------------------------------------------------------------
		public void ShowHelpOnMeasurementUnits()
		{
			// englishText joins its lines with spaces, while the localized text uses CRLF.
			// TestableMessageBox receives both versions.
			var englishText = "All Publishing Assistant measurement specification fields will accept input in the following units:" + " " +
				"   a) millimeters: entered as 13mm or 13 mm" + " " +
				"   b) points: entered as 9pt or 9 pt" + " " +
				"   c) picas & points: entered as 1p9" + " " +
				"   d) inches: entered as .5in or .5 in" + " " +
				"The default measurement system is displayed in the help for each specification." + " " +
				"(Hover over each box for a description.)";
			var text = NetLoc.Localizer.Str("All Publishing Assistant measurement specification fields will accept input in the following units:") + "\r\n" +
				NetLoc.Localizer.Str("   a) millimeters: entered as 13mm or 13 mm") + "\r\n" +
				NetLoc.Localizer.Str("   b) points: entered as 9pt or 9 pt") + "\r\n" +
				NetLoc.Localizer.Str("   c) picas & points: entered as 1p9") + "\r\n" +
				NetLoc.Localizer.Str("   d) inches: entered as .5in or .5 in") + "\r\n" +
				NetLoc.Localizer.Str("The default measurement system is displayed in the help for each specification.") + "\r\n" +
				NetLoc.Localizer.Str("(Hover over each box for a description.)");

			UI.TestableMessageBox(englishText, text, NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		/// ------------------------------------------------------------------------------------
		private void ppDiglotAlignmentOptions_SelectedIndexChanged(object sender, EventArgs e)
		{
			EnableDisableControls(false);
		}

		/// ------------------------------------------------------------------------------------
		private void DeleteJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// DeleteJobHook exposes the delete dialog through UI only while it is shown.
			using (var delete = new DeleteJobForm(ParatextUtils.GetProjectFromProjectCombo(ppPtwProject), ppJobName))
			{
				UI.DeleteJobHook = delete;
				delete.PAShowDialog();
				UI.DeleteJobHook = null;
			}
			// When the dialog leaves no job selected, Job is cleared and the controls are updated.
			// The form is then brought to the front in either case.
			if (ppJobName.SelectedIndex == -1)
			{
				Job = null;
				EnableDisableControls(false);
			}

			FormUtilities.FrontForm(this);
		}

		private void ppControlEnableDisable(object sender, EventArgs e)
		{
			EnableDisableControls();
		}

		private static string UpdateSpaceToFigureSpace(string s)
		{
			return s.Replace(" ", "\u2007");
		}
		private void ppRunningHeaderConsecutiveSeparator_Leave(object sender, EventArgs e)
		{
			// When the field holds an ordinary space and this job's suppression key is not "yes",
			// the user is warned. Cancel changes nothing, including the suppression setting. Yes
			// converts the spaces. Ticking "Do not tell me again" stores "yes" under the key and
			// saves the job's ini, even when No was chosen.
			if (ppRunningHeaderConsecutiveSeparator.Text.Contains(" ") &&
				!this.Job.JobSpecs.GetValue("SuppressWarningConsecutiveSeparatorSpace").Equals("yes", StringComparison.InvariantCultureIgnoreCase))
			{
				using (var warningMessageForm = new WarningForm())
				{
					warningMessageForm.SetStrings(
						"Your Consecutive Reference Separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?",
						NetLoc.Localizer.Str("Your Consecutive Reference Separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?"),
						NetLoc.Localizer.Str("Warning"), false, NetLoc.Localizer.Str("Do not tell me again"), "");
					warningMessageForm.PAShowDialog();
					if (warningMessageForm.UserResponse == DialogResult.Cancel)
						return;
					if (warningMessageForm.UserResponse == DialogResult.Yes)
						ppRunningHeaderConsecutiveSeparator.Text = UpdateSpaceToFigureSpace(ppRunningHeaderConsecutiveSeparator.Text);
					if (warningMessageForm.DoNotTellAgain)
					{
						this.Job.JobSpecs.SetValue("SuppressWarningConsecutiveSeparatorSpace", "yes");
						this.Job.JobSpecs.SaveIni();
					}
				}
			}
		}

		private void ppRunningHeaderNonConsecutiveSeparator_Leave(object sender, EventArgs e)
		{
			// This separator has its own suppression key, so silencing this prompt leaves the
			// other separator prompts active. Otherwise it behaves like the consecutive separator
			// handler.
			if (ppRunningHeaderNonConsecutiveSeparator.Text.Contains(" ") &&
				!this.Job.JobSpecs.GetValue("SuppressWarningNonConsecutiveSeparatorSpaceChapRange").Equals("yes", StringComparison.InvariantCultureIgnoreCase))
			{
				using (var warningMessageForm = new WarningForm())
				{
					warningMessageForm.SetStrings(
						"Your non-Consecutive Reference Separator - chap range contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?",
						NetLoc.Localizer.Str("Your non-Consecutive Reference Separator - chap range contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?"),
						NetLoc.Localizer.Str("Warning"), false, NetLoc.Localizer.Str("Do not tell me again"), "");
					warningMessageForm.PAShowDialog();
					if (warningMessageForm.UserResponse == DialogResult.Cancel)
						return;
					if (warningMessageForm.UserResponse == DialogResult.Yes)
						ppRunningHeaderNonConsecutiveSeparator.Text = UpdateSpaceToFigureSpace(ppRunningHeaderNonConsecutiveSeparator.Text);
					if (warningMessageForm.DoNotTellAgain)
					{
						this.Job.JobSpecs.SetValue("SuppressWarningNonConsecutiveSeparatorSpaceChapRange", "yes");
						this.Job.JobSpecs.SaveIni();
					}
				}
			}
		}
		private void ppRunningHeaderNonConsecutiveSeparatorVerseOnly_Leave(object sender, EventArgs e)
		{
			// The verse-range separator uses a key distinct from the chapter-range one, so each
			// prompt can be silenced on its own.
			if (ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text.Contains(" ") &&
				!this.Job.JobSpecs.GetValue("SuppressWarningNonConsecutiveSeparatorVerseOnly").Equals("yes", StringComparison.InvariantCultureIgnoreCase))
			{
				using (var warningMessageForm = new WarningForm())
				{
					warningMessageForm.SetStrings(
						"Your non-Consecutive Reference Separator - verse range contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?",
						NetLoc.Localizer.Str("Your non-Consecutive Reference Separator - verse range contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?"),
						NetLoc.Localizer.Str("Warning"), false, NetLoc.Localizer.Str("Do not tell me again"), "");
					warningMessageForm.PAShowDialog();
					if (warningMessageForm.UserResponse == DialogResult.Cancel)
						return;
					if (warningMessageForm.UserResponse == DialogResult.Yes)
						ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = UpdateSpaceToFigureSpace(ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text);
					if (warningMessageForm.DoNotTellAgain)
					{
						this.Job.JobSpecs.SetValue("SuppressWarningNonConsecutiveSeparatorVerseOnly", "yes");
						this.Job.JobSpecs.SaveIni();
					}
				}
			}
		}


		private void ppRunningHeaderChapterVerseSeparator_Leave(object sender, EventArgs e)
		{
			// The chapter-verse separator follows the same Cancel, Yes and suppression rules, and
			// it stores its suppression under its own key in the job specs.
			if (ppRunningHeaderChapterVerseSeparator.Text.Contains(" ") &&
				!this.Job.JobSpecs.GetValue("SuppressWarningChapterVerseSeparatorSpace").Equals("yes", StringComparison.InvariantCultureIgnoreCase))
			{
				using (var warningMessageForm = new WarningForm())
				{
					warningMessageForm.SetStrings(
						"Your Chapter Verse Separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?",
						NetLoc.Localizer.Str("Your Chapter Verse Separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?"),
						NetLoc.Localizer.Str("Warning"), false, NetLoc.Localizer.Str("Do not tell me again"), "");
					warningMessageForm.PAShowDialog();
					if (warningMessageForm.UserResponse == DialogResult.Cancel)
						return;
					if (warningMessageForm.UserResponse == DialogResult.Yes)
						ppRunningHeaderChapterVerseSeparator.Text = UpdateSpaceToFigureSpace(ppRunningHeaderChapterVerseSeparator.Text);
					if (warningMessageForm.DoNotTellAgain)
					{
						this.Job.JobSpecs.SetValue("SuppressWarningChapterVerseSeparatorSpace", "yes");
						this.Job.JobSpecs.SaveIni();
					}
				}
			}
		}
		#endregion
	}
}
