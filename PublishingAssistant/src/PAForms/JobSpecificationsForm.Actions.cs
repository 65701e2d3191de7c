/*
 * Handles the job specifications form's menu state, font list refresh, job copying, opening
 * InDesign and the page-fit display. Defining TRACE keeps the Trace calls in this file compiled
 * in. ChangeJobType is the main path: it first puts the form back into its standard layout. It
 * then applies the CJK grid, extended custom layout and study Bible changes, and finally calls
 * PopulateFitResults, PopulateComposers and EnableDisableControls. PopulateFitResults checks the
 * page-fit fields and calls CalculatePageFit, which passes every measurement, in one unit, to
 * PAUtilities. Form-level flags (ignoreClick, programmaticChanges, processingJobSelection,
 * needPAE525Report) and the shared font catalog fields steer what these handlers do.
 */
#define TRACE

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PtxUtils;
using NetLoc;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Utilities;
using Paratext.Data;
using Paratext.Data.ProjectFileAccess;
using SIL.Scripture;
using static PublishingAssistant.PAForms.JobSpecificationsFormConfiguration;
using static PublishingAssistant.PAGlobal;
using static PtxUtils.ErrorUtils;
using static PublishingAssistant.Utilities.PathUtilities;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm
	{
		private void ppHyphenation_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// While ignoreClick is set, selection changes are dropped; otherwise only the enabled
			// state of dependent controls is re-evaluated.
			if (ignoreClick)
				return;
			EnableDisableControls(false);
		}

		/// <summary>
		/// Runs on every opening of the Edit menu, so item enabling reflects the current job and
		/// the files on disk at that moment, not when the job was loaded.
		/// </summary>
		private void EditToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			bool jobAvailable = Job != null;
			this.editAllChangesFilesToolStripMenuItem.Enabled = jobAvailable;
			this.editChangestxtToolStripMenuItem.Enabled = jobAvailable;
			this.editUndoChangestxtToolStripMenuItem.Enabled = jobAvailable;
			this.editFinalChangestxtToolStripMenuItem.Enabled = jobAvailable;
			this.editHeaderChangestxtToolStripMenuItem.Enabled = jobAvailable;
			this.editCaptionChangestxtToolStripMenuItem.Enabled = jobAvailable;

			bool currentTxtAvailable = false, currentChildrenAvailable = false;
			bool templateAvailable = false, templateChildrenAvailable = false;
			if (jobAvailable)
			{
				string locationFolder = Job.JobDirectory;
				if (File.Exists(Path.Combine(locationFolder, "current.txt")))
				{
					currentTxtAvailable = true;
					// The pattern current*.txt also matches current.txt itself, so more than one
					// match is needed. For example, current.txt plus current_a.txt gives 2 and
					// enables the children items.
					currentChildrenAvailable = Directory.EnumerateFiles(locationFolder, "current*.txt").Count() > 1;
				}

				// "Current" and "None" have no template file behind them, so both template flags
				// stay false for them.
				var stylesheetName = ppUseSavedStylesheet;
				if (stylesheetName != "Current" && stylesheetName != "None")
				{
					if (stylesheetName.EndsWith(".isty", StringComparison.Ordinal))
					{
						if (File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, stylesheetName)))
						{
							templateAvailable = true;
							// Drops the ".isty" extension and appends "*.istyp" to build a search
							// pattern. For example, "Body.isty" becomes "Body*.istyp", and any
							// single match enables the template-children items.
							var templateFolder = stylesheetName.Substring(0, stylesheetName.Length - ".isty".Length) + "*.istyp";
							templateChildrenAvailable = Directory.EnumerateFiles(
								PathUtilities.StylesAndTemplatesDirectory, templateFolder).Any();
						}
					}
					else if (stylesheetName.EndsWith(".tb", StringComparison.Ordinal))
					{
						// A ".tb" name maps to a template file named tb_<name>.isty. For example,
						// "Example.tb" becomes "tb_Example.isty", and then the same existence and
						// children checks as for ".isty" apply.
						stylesheetName = "tb_" + stylesheetName.Substring(0, stylesheetName.Length - ".tb".Length) + ".isty";
						if (File.Exists(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, stylesheetName)))
						{
							templateAvailable = true;
							var templateFolder = stylesheetName.Substring(0, stylesheetName.Length - ".isty".Length) + "*.istyp";
							templateChildrenAvailable = Directory.EnumerateFiles(
								PathUtilities.StylesAndTemplatesDirectory, templateFolder).Any();
						}
					}
				}
			}
			// With no job, or no matching files, every flag keeps its false default and these
			// items are disabled.
			uiEditCurrentTxtToolStripMenuItem.Enabled = currentTxtAvailable;
			uiEditCurrentTxtChildrenToolStripMenuItem.Enabled = currentChildrenAvailable;
			// The combined "and children" items only make sense when children exist, so they
			// follow the children flag rather than the single-file flag.
			uiEditCurrentTxtAndChildrenToolStripMenuItem.Enabled = currentChildrenAvailable;
			uiEditTemplateToolStripMenuItem.Enabled = templateAvailable;
			uiEditTemplateChildrenToolStripMenuItem.Enabled = templateChildrenAvailable;
			uiEditTemplateAndChildrenToolStripMenuItem.Enabled = templateChildrenAvailable;
		}

		private void CmdPODAdjust_Click(object sender, EventArgs e)
		{
			UI.TestableMessageBox("POD is not supported in PA 7.0.", Localizer.Str("POD is not supported in PA 7.0."), Localizer.Str("Print on Demand"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		private void AdjustJobForPOD()
		{
			if ( SetupPODJob(false) )
			{
				UI.TestableMessageBox("This job's specifications are already POD compliant.", Localizer.Str("This job's specifications are already POD compliant."), Localizer.Str("Print on Demand"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
		}

		private void AdjustJobForPODToolStripMenuItem_Click(object sender, EventArgs e)
		{
			UI.TestableMessageBox("POD is not supported in PA 7.0.", Localizer.Str("POD is not supported in PA 7.0."), Localizer.Str("Print on Demand"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		private void PrepareAndSubmitPODBundleToolStripMenuItem_Click(object sender, EventArgs e)
		{
			SubmitPODJobForm.PrepareAndSubmit();
		}

		private void MigrateJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClickExecute( FormUtilities.RunDialogAction<MigrateJobForm>(), true);
		}

		private void ppFontName_DropDown(object sender, EventArgs e)
		{
			var fontFamilyBox = (FontFamilyComboBox)sender;
			ClickExecute(() =>
			{
				// NeedToUpdateFontCatalog fills this through ref, and the value is passed on to
				// UpdateFontCatalog; its initial empty value is never used directly here.
				string dummy = "";
				// The typed text is saved because PopulateFontCombos refills the combo, and it is
				// written back afterwards.
				var currentText = fontFamilyBox.Text;
				if (NeedToUpdateFontCatalog(ref dummy))
				{
					// Asks the user only when the normal update fails; a successful update just
					// repopulates the combos.
					if (!UpdateFontCatalog(dummy))
					{
						var message = string.Format("The font catalog for InDesign {0} is not up to date. Would you like PA to update it?", ppIDVersion.Text);
						var localedMessage = string.Format(Localizer.Str("The font catalog for InDesign {0} is not up to date. Would you like PA to update it?"), ppIDVersion.Text);
						if (DialogResult.Yes == UI.TestableMessageBox(message, localedMessage, Localizer.Str("Update Font Catalog"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
						{
							var freshCatalog = FontUtilities.QuickForceFontCatalogUpdate(UserSelectedIDVersion());

							if (freshCatalog != null)
							{
								// Rebuilds the catalog keyed by family name. SortedDictionary.Add
								// throws if two catalog items share a FontFamilyName.
								currentFontCatalog = new SortedDictionary<string, FontFamilyItem>();
								foreach (var item in freshCatalog.Values)
									currentFontCatalog.Add(item.FontFamilyName, item);
								// Records which InDesign version the loaded catalog belongs to.
								currentFontCatalogKey = GetIdVersionInFontCatalogFormat();
								PopulateFontCombos();
								fontFamilyBox.Text = currentText;
							}
							else
							{
								// A null result from the forced update leaves the form on the
								// no-InDesign catalog with a cleared key.
								currentFontCatalog = noIDFontCatalog;
								currentFontCatalogKey = "";
							}
						}
						else
						{
							Trace.TraceInformation($"~~~ Update font catalog? No");
							// Declining the update also suppresses the short-list trace report
							// below, so it is not raised for a state the user chose.
							needPAE525Report = false;
						}
					}
					else
					{
						PopulateFontCombos();
					}
				}
				else if (ppIDVersion.SelectedIndex == -1 || ppIDVersionRegion.SelectedIndex == -1)
				{
					// Fewer than 25 entries is treated as a sign that no real catalog is loaded.
					// Only then does the missing version or region raise an error through
					// ClickExecute.
					if (fontFamilyBox.Items.Count < 25)
					{
						throw new InvalidPADataException("You should select the InDesign version and region before selecting a font.",
							Localizer.Str("You should select the InDesign version and region before selecting a font."));
					}
				}

				// Reports a short font list at most once, because the flag is cleared after the
				// first report.
				if (fontFamilyBox.Items.Count < 25 && needPAE525Report)
				{
					PtxUtils.ErrorUtils.FirstTimeTraceFail("FrmJobSpecifications 6456");
					needPAE525Report = false;
				}
			});
		}

		private void CopyJobToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClickExecute(CopyJob, true);
		}

		private void CopyJob()
		{
			string sourceJobName = ppJobName.Text;

			// Stores the current project and job in application settings before the copy dialog
			// opens. With no project, all three settings are blanked so earlier values are not
			// left behind.
			if (scrText != null)
			{
				AppSettings.SaveSetting("Current", "LastParatextProject", scrText.Settings.AnnotatedName);
				AppSettings.SaveSetting("Current", "LastParatextProjectGuid", scrText.Guid.Id);
				AppSettings.SaveSetting("Current", "LastTypesettingJob", sourceJobName ?? "");
			}
			else
			{
				AppSettings.SaveSetting("Current", "LastParatextProject", "");
				AppSettings.SaveSetting("Current", "LastParatextProjectGuid", "");
				AppSettings.SaveSetting("Current", "LastTypesettingJob", "");
			}
			using (CopyJobForm form = new CopyJobForm())
			{
				FormUtilities.PAShowDialog(form);
			}

			// The dialog may have created a job, so the job list is rebuilt. IndexOf returns -1
			// when the source name is no longer listed, which leaves nothing selected.
			if (scrText != null)
			{
				PopulateJobComboBoxForScrText(scrText, ppJobName);

				if (sourceJobName != null)
				{
					ppJobName.SelectedIndex = ppJobName.Items.IndexOf(sourceJobName);
				}
			}
		}

		private void ButtonOpenJob_Click(object sender, EventArgs e)
		{
			ClickExecute(OpenJob);
		}

		private void OpenJob()
		{
			// Both the version and the region text must be non-empty; otherwise an error box is
			// shown and nothing is opened.
			if (string.IsNullOrEmpty(ppIDVersion.Text) || string.IsNullOrEmpty(ppIDVersionRegion.Text))
			{
				UI.TestableMessageBox("Please select an InDesign Region and Version.", Localizer.Str("Please select an InDesign Region and Version."), Localizer.Str("Open Error"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return;
			}

			IDUtilities.OpenJobInId(scrText, ppJobName.Text, UserSelectedIDVersion());
		}

		private void ButtonOpenInDesign_Click(object sender, EventArgs e)
		{
			ClickExecute(OpenInDesign);
		}

		private void OpenInDesign()
		{
			// Uses the same version and region check as OpenJob before anything is started.
			if (string.IsNullOrEmpty(ppIDVersion.Text) || string.IsNullOrEmpty(ppIDVersionRegion.Text))
			{
				UI.TestableMessageBox("Please select an InDesign Region and Version.", Localizer.Str("Please select an InDesign Region and Version."), Localizer.Str("Open Error"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return;
			}

			// The progress form stays visible while InDesign is located or started; it is closed
			// explicitly and then disposed by the using block.
			using (ProgressForm progress = ProgressForm.Reinitialize())
			{
				IDApplicationVersion version = UserSelectedIDVersion();
				progress.Show();
				progress.ProgressSetMax(-1, string.Format("Opening InDesign {0}", version), string.Format(Localizer.Str("Opening InDesign {0}"), version));
				progress.ProgressSetValue(0, true);
				IDUtilities.FindOrCreateIdAppObject(UserSelectedIDVersion());

				progress.Close();
			}
		}

		private void MeasurementTextBox_Validating(object sender, CancelEventArgs e)
		{
			var textBox = sender as MeasurementTextBox;

			if (textBox == null)
			{
				PtxUtils.ErrorUtils.FirstTimeTraceFail("Not a measurement text box.");
				return;
			}

			// A valid value recomputes the fit text and clears the error icon (null clears it). An
			// invalid value only sets the error message; e.Cancel is not set, so focus can still
			// leave the box.
			if (QuickValidateMeasurement(textBox.Name, textBox.Text))
			{
				PopulateFitResults(sender);
				errorProviderForm.SetError(textBox, null);
			}
			else
			{
				errorProviderForm.SetError(textBox, Localizer.Str("Invalid Measurement."));
			}
		}

		private void ppJobType_SelectedIndexChanged(object sender, EventArgs e)
		{
			ClickExecute(ChangeJobType);
		}

		private void ChangeJobType()
		{
			// Each entry maps a row index of the text panel to a pair (normal height, CJK grid
			// height) in unscaled pixels. A height of 0 collapses the row.
			foreach (var kvp in new Dictionary<int, Tuple<int, int>>
			{
				{ 0, new Tuple<int, int>(0, 33) },
				{ 1, new Tuple<int, int>(19, 29) },
				{ 2, new Tuple<int, int>(31, 31) },
				{ 3, new Tuple<int, int>(31, 31) },
				{ 4, new Tuple<int, int>(31, 31) },
				{ 5, new Tuple<int, int>(31, 0) },
				{ 6, new Tuple<int, int>(0, 31) },
				{ 7, new Tuple<int, int>(0, 31) },
				{ 8, new Tuple<int, int>(0, 31) },
				{ 9, new Tuple<int, int>(31, 31) },
				{ 10, new Tuple<int, int>(31, 0) },
				{ 11, new Tuple<int, int>(31, 0) },
				{ 12, new Tuple<int, int>(0, 31) },
				{ 13, new Tuple<int, int>(0, 31) },
				{ 14, new Tuple<int, int>(37, 37) },
			})
			{
				// Scales the chosen height by the DPI factor and rounds. For example, row 1 at
				// factor 1.5 gives 19×1.5 = 28.5, which rounds to even as 28, or 29×1.5 = 43.5,
				// which rounds to 44 for a CJK grid.
				int height = (int)Math.Round(FormUtilities.DpiScalingFactor(this) * ((GetSelectedJobType() == JobTypes.CJKGrid) ? kvp.Value.Item2 : kvp.Value.Item1));
				tableLayoutPanelText.RowStyles[kvp.Key] = new RowStyle(SizeType.Absolute, height);
			}
			// Same scheme for the page panel rows; only rows 9, 10 and 14 differ between the two
			// layouts.
			foreach (var kvp in new Dictionary<int, Tuple<int, int>>
			{
				{ 0, new Tuple<int, int>(33, 33) },
				{ 1, new Tuple<int, int>(31, 31) },
				{ 2, new Tuple<int, int>(37, 37) },
				{ 3, new Tuple<int, int>(43, 43) },
				{ 4, new Tuple<int, int>(31, 31) },
				{ 5, new Tuple<int, int>(34, 34) },
				{ 6, new Tuple<int, int>(30, 30) },
				{ 7, new Tuple<int, int>(31, 31) },
				{ 8, new Tuple<int, int>(37, 37) },
				{ 9, new Tuple<int, int>(0, 43) },
				{ 10, new Tuple<int, int>(43, 31) },
				{ 11, new Tuple<int, int>(31, 31) },
				{ 12, new Tuple<int, int>(31, 31) },
				{ 13, new Tuple<int, int>(31, 31) },
				{ 14, new Tuple<int, int>(0, 0) },
			})
			{
				int height = (int)Math.Round(FormUtilities.DpiScalingFactor(this) * ((GetSelectedJobType() == JobTypes.CJKGrid) ? kvp.Value.Item2 : kvp.Value.Item1));
				tableLayoutPanelPage.RowStyles[kvp.Key] = new RowStyle(SizeType.Absolute, height);
			}
			// Resets the basic setup rows, removes the custom layout tab and hides the edit
			// button. Every job type starts from this standard state, and the branches below
			// re-apply their own changes, so this must run before them.
			tableLayoutPanelBasicSetup.RowStyles[0] = new RowStyle(SizeType.Absolute, (int)Math.Round(FormUtilities.DpiScalingFactor(this) * 307));
			tableLayoutPanelBasicSetup.RowStyles[1] = new RowStyle(SizeType.Absolute, (int)Math.Round(FormUtilities.DpiScalingFactor(this) * 174));
			groupBoxTextBasics.Text = Localizer.Str("Text");
			tabControlJobSpecifications.TabPages.Remove(tabPageCustomLayout);
			buttonEditPageLayout.Hide();
			// Sets the default body leading with ppFontSize as its input. When the breaking change
			// is on, the default is the font size ×1.2, rounded to half a point. For example, 11
			// pt gives 11×2.4 = 26.4, which rounds to 26, and 26/2 gives "13 pt".
			ppSpacingInterline.SetDefaultValueFunctionWithoutChangingValue(() =>
			{
				if (breakingChanges[BreakingChangesEnum.DefaultBodyLeadingValue])
				{
					return (Math.Round(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) * 2.4) / 2).ToString(CultureInfo.InvariantCulture) + " pt";
				}
				return "10 pt";
			}, ppFontSize);
			ppSpacingInterlineHeader.SetDefaultValueFunctionWithoutChangingValue(() => "0.7 em");
			ppSpacingInterlineNotes.SetDefaultValueFunctionWithoutChangingValue(() => "3/4");
			linkLabelppChineseJapaneseLayout.Hide();
			ppChineseJapaneseLayout.Hide();
			ppGridStartingPoint.Hide();
			checkBoxOptimizeFit.Show();
			textBoxOptimizeResults.Show();
			radioButtonFitLines.Show();
			radioButtonKeepLines.Show();
			buttonAdjustFit.Show();
			buttonResetFit.Show();
			ppNumberOfColumns.Show();
			linkLabelppNumberOfColumns.Show();
			linkLabelppLineAki.Hide();
			ppLineAki.Hide();
			linkLabelppLineAkiNotes.Hide();
			ppLineAkiNotes.Hide();
			linkLabelppGridLines.Hide();
			ppGridLines.Hide();
			linkLabelppGridCharacters.Hide();
			ppGridCharacters.Hide();
			linkLabelppCharacterAki.Hide();
			ppCharacterAki.Hide();
			linkLabelppCharacterAkiNotes.Hide();
			ppCharacterAkiNotes.Hide();
			ppCJKNoteStyle.Hide();
			linkLabelppCJKNoteStyle.Hide();
			linkLabelppNoteFrameBottomOffset.Show();
			ppNoteFrameBottomOffset.Show();
			linkLabelppDescenderPadding.Show();
			ppDescenderPadding.Show();
			linkLabelppMinSpaceBetweenBodyAndNotes.Show();
			ppMinSpaceBetweenBodyAndNotes.Show();
			PopulateFitResults(null);
			PopulateComposers();
			if (GetSelectedJobType() == JobTypes.CJKGrid)
			{
				groupBoxTextBasics.Text = Localizer.Str("Text Grid");
				// For CJK grids, the leading default is the font size plus the line aki. For
				// example, 10 pt + 5 pt gives "15 pt"; the 0.### format drops trailing zeros.
				ppSpacingInterline.SetDefaultValueFunction(() =>
					(ppFontSize.GetStandardizedValue(MeasuringUnits.MuPoints) + ppLineAki.GetStandardizedValue(MeasuringUnits.MuPoints)).ToString("0.###", CultureInfo.InvariantCulture) + " pt", ppFontSize, ppLineAki);
				ppSpacingInterlineHeader.SetDefaultValueFunction(() => "1.0 em");
				ppSpacingInterlineNotes.SetDefaultValueFunction(() =>
					(ppFontSizeNotes.GetStandardizedValue(MeasuringUnits.MuPoints) + ppLineAkiNotes.GetStandardizedValue(MeasuringUnits.MuPoints)).ToString("0.###", CultureInfo.InvariantCulture) + " pt", ppFontSizeNotes, ppLineAkiNotes);
				linkLabelppChineseJapaneseLayout.Show();
				ppChineseJapaneseLayout.Show();
				ppGridStartingPoint.Show();
				// CJK grids collapse basic setup row 1 and enlarge row 0 to 512 unscaled pixels
				// instead.
				HideRowInTable(tableLayoutPanelBasicSetup, 1);
				tableLayoutPanelBasicSetup.RowStyles[0] = new RowStyle(SizeType.Absolute, (int)Math.Round(FormUtilities.DpiScalingFactor(this) * 512));
				checkBoxOptimizeFit.Hide();
				textBoxOptimizeResults.Hide();
				radioButtonFitLines.Hide();
				radioButtonKeepLines.Hide();
				buttonAdjustFit.Hide();
				buttonResetFit.Hide();
				linkLabelppMinSpaceBetweenBodyAndNotes.Hide();
				ppMinSpaceBetweenBodyAndNotes.Hide();
				linkLabelppNoteFrameBottomOffset.Hide();
				ppNoteFrameBottomOffset.Hide();
				linkLabelppDescenderPadding.Hide();
				ppDescenderPadding.Hide();
				linkLabelppLineAki.Show();
				ppLineAki.Show();
				linkLabelppCharacterAki.Show();
				ppCharacterAki.Show();
				linkLabelppLineAkiNotes.Show();
				ppLineAkiNotes.Show();
				linkLabelppCharacterAkiNotes.Show();
				ppCharacterAkiNotes.Show();
				linkLabelppGridCharacters.Show();
				ppGridCharacters.Show();
				linkLabelppGridLines.Show();
				ppGridLines.Show();
				ppCJKNoteStyle.Show();
				linkLabelppCJKNoteStyle.Show();
				// OMA and kerning are reset only on a user-driven type change, so values set while
				// programmaticChanges is true are not overwritten.
				if (!programmaticChanges)
				{
					ppOMA.Checked = false;
					ppKern.Text = "None";
				}
			}
			if (GetSelectedJobType() == JobTypes.CustomLayoutExtended)
			{
				// The custom layout tab goes back at position 5, since it was removed
				// unconditionally above.
				tabControlJobSpecifications.TabPages.Insert(5, tabPageCustomLayout);
			}
			if (IsStudyBible())
			{
				// Study Bible types widen basic setup row 1 and give page row 14 a height; page
				// row 14 is 0 in both standard layouts.
				tableLayoutPanelBasicSetup.RowStyles[1] = new RowStyle(SizeType.Absolute, (int)Math.Round(FormUtilities.DpiScalingFactor(this) * 223));
				tableLayoutPanelPage.RowStyles[14] = new RowStyle(SizeType.Absolute, (int)Math.Round(FormUtilities.DpiScalingFactor(this) * 50));

				buttonEditPageLayout.Show();
				bool reset = false;
				if (!processingJobSelection)
				{
					// Defaults to Yes, so when no layout file exists yet the default layout is
					// written without asking.
					DialogResult result = DialogResult.Yes;

					if (Job != null)
					{
						if (SBUtilities.DeserializableFileExists(Job.JobDirectory))
						{
							if (GetSelectedJobType() == JobTypes.CustomLayoutStandard)
							{
								string message = Localizer.Str("You already have a custom page layout description. Do you want to revert to the Standard Project default page layout description?");
								result = UI.TestableMessageBox("You already have a custom page layout description. Do you want to revert to the Standard Project default page layout description?", message, Localizer.Str("Custom Layout"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
							}
							else
							{
								string message = Localizer.Str("You already have a custom page layout description. Do you want to revert to the Extended Notes Study Bible default page layout description?");
								result = UI.TestableMessageBox("You already have a custom page layout description. Do you want to revert to the Extended Notes Study Bible default page layout description?", message, Localizer.Str("Custom Layout"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
							}
						}

						if (result == DialogResult.Yes)
						{
							// Accepting the revert, or having no existing file, writes the default
							// layout and sets reset, which the category step below depends on.
							HandleStudyBibleLayoutFileIsRequiredAndExists(true);
							reset = true;
						}
					}
				}
				// Any open custom layout form is closed and dropped, since the layout it was
				// editing may just have been reset.
				if (customLayoutForm != null)
				{
					customLayoutForm.Close();
					customLayoutForm = null;
				}
				if (Job != null)
				{
					SetupCategories(Job.ScrText);
					// Only an extended layout that was just reset gets the categories added and
					// saved to the job directory.
					if (reset && GetSelectedJobType() == JobTypes.CustomLayoutExtended)
					{
						AddCategoriesToDefault();
						sbPageDef.SaveChanges(Job.JobDirectory);
					}
				}

				if (sbPageDef != null)
				{
					// ComplexLayout is true only for the extended custom layout type and false for
					// the other study Bible type.
					sbPageDef.ComplexLayout = GetSelectedJobType() == JobTypes.CustomLayoutExtended;
				}

			}
			EnableDisableControls(false);
		}

		/// <summary>
		/// Moves a control to a cell of its parent TableLayoutPanel. It throws if the parent is not
		/// a table or the cell holds another control, and it does nothing if the control is already
		/// there.
		/// </summary>
		static void MoveControlInTable(Control control, int col, int row)
		{
			TableLayoutPanel panel;
			panel = control.Parent as TableLayoutPanel;
			if (panel == null)
			{
				throw new ArgumentException("The control must be in a table.");
			}
			Control destination = panel.GetControlFromPosition(col, row);
			if (destination == control) { return; }
			panel.Controls.Remove(control);
			if (destination != null)
			{
				throw new ArgumentException("The destination is already occupied.");
			}
			panel.Controls.Add(control, col, row);
		}

		static void HideRowInTable(TableLayoutPanel tlp, int rowIndex)
		{
			// Hides a row by giving it zero absolute height; ShowRowInTable brings it back only
			// with a style the caller supplies.
			tlp.RowStyles[rowIndex] = new RowStyle(SizeType.Absolute, 0);
		}

		static void ShowRowInTable(TableLayoutPanel tlp, int rowIndex, RowStyle style)
		{
			tlp.RowStyles[rowIndex] = style;
		}

		/// <summary>
		/// Calculates how many body lines would fit within the body area
		/// </summary>
		bool CalculatePageFit(out int lines, out double residualSpace, MeasuringUnits outputUnits, bool breakingChange)
		{
			// Sizes below 1 in the requested unit are rejected before the calculation. The
			// returned flag is read by PopulateFitResults as "body text overflows".
			double bodyTextSize = ppFontSize.GetStandardizedValue(outputUnits);
			double bodyLeading = ppSpacingInterline.GetStandardizedValue(outputUnits);
			if (bodyTextSize < 1)
			{
				throw new InvalidPADataException("The body font size is too small to adjust the page fit.",
					Localizer.Str("The body font size is too small to adjust the page fit."));
			}
			else if (bodyLeading < 1)
			{
				throw new InvalidPADataException("The body leading is too small to adjust the page fit.",
					Localizer.Str("The body leading is too small to adjust the page fit."));
			}

			return PAUtilities.CalculatePageFit(out lines, out residualSpace, 
				ppPageHeight.GetStandardizedValue(outputUnits), 
				ppMarginTop.GetStandardizedValue(outputUnits), 
				ppMarginBottom.GetStandardizedValue(outputUnits), 
				ppSpacingInterlineHeader.GetStandardizedValue(outputUnits), 
				ppFontRunningHeaderSize.GetStandardizedValue(outputUnits),
				bodyTextSize, 
				ppDescenderPadding.GetStandardizedValue(outputUnits),
				ppRunningHeaderSpaceBelow.GetStandardizedValue(outputUnits),
				ppHasFooter.Checked,
				bodyLeading, 
				outputUnits,
				breakingChange);
		}

		void PopulateFitResults(object sender)
		{
			// CJK grid jobs use margin-based fitting instead of the line-count text below.
			if ( GetSelectedJobType() == JobTypes.CJKGrid)
			{
				CalculateCJKMarginFit();
				return;
			}

			// A null sender forces a recalculation; any other sender must be one of the page-fit
			// controls, or nothing changes.
			if ( sender != null )
			{
				if (!PAGE_FIT_CONTROLS.Contains(sender)) { return; }
			}
			
			// If any page-fit measurement is invalid, the previous results text is left unchanged.
			if (!ValidatePageFitControls()) { return; }                

			string messageTemplateLinesResults = Localizer.Str("{0} lines of text fit within the body text area.");
			string messageTemplateExtraSpace = Localizer.Str("{0} pt ({1} mm) of empty space remains above the bottom margin.");
			string keepLinesString = Localizer.Str("Keep {0} lines of text");
			string fitLinesString = Localizer.Str("Fit {0} lines of text");

			int lines = 0;
			double residualPoints = 0;
			bool bodyTextOverflows = CalculatePageFit(out lines, out residualPoints, MeasuringUnits.MuPoints, breakingChanges[BreakingChangesEnum.BodyFramePlacement]);
			
			string first = string.Format(messageTemplateLinesResults, lines);
			// Leftover space is shown only when the text does not overflow, in points and
			// millimetres. For example, 7.2 pt gives 7.2/72×25.4 = 2.540 mm.
			if (!bodyTextOverflows)
			{
				first += Environment.NewLine + string.Format(messageTemplateExtraSpace, residualPoints.ToString("F3", System.Globalization.CultureInfo.InvariantCulture),
					UnitUtilities.ConvertUnits(residualPoints, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters).ToString("F3", System.Globalization.CultureInfo.InvariantCulture));
			}

			textBoxOptimizeResults.Text = first;
			// The radio labels offer the current count and one more. For example, 42 lines gives
			// "Keep 42 lines of text" and "Fit 43 lines of text".
			radioButtonKeepLines.Text = string.Format(keepLinesString, lines);
			radioButtonFitLines.Text = string.Format(fitLinesString, lines + 1);
		}

		private bool ValidatePageFitControls()
		{
			foreach (var control in PAGE_FIT_CONTROLS)
			{
				// Only MeasurementTextBox entries are checked; other controls in the list are
				// skipped.
				var mtb = control as MeasurementTextBox;
				if (mtb != null)
				{
					if (!JobSpecificationsFormConfiguration.QuickValidateMeasurement(mtb.Name, mtb.Text))
					{
						return false;
					}
				}
			}

			return true;
		}

		FitAdjustmentMethodology GetFitAdjustmentMethodology()
		{
			// Body leading takes precedence over every margin option. The remaining checks go from
			// the largest combination down. For example, top, bottom and space all checked gives
			// MarginsAndSpaceBetween, while top and bottom without space gives Margins.
			if (checkBoxAdjustBodyLeading.Checked)
			{
				return FitAdjustmentMethodology.LineSize;
			}
			else if (checkBoxAdjustTopMargin.Checked && checkBoxAdjustBottomMargin.Checked && checkBoxAdjustSpaceBetween.Checked)
			{
				return FitAdjustmentMethodology.MarginsAndSpaceBetween;
			}
			else if (checkBoxAdjustBottomMargin.Checked && checkBoxAdjustSpaceBetween.Checked)
			{
				return FitAdjustmentMethodology.BottomMarginAndSpaceBetween;
			}
			else if (checkBoxAdjustTopMargin.Checked && checkBoxAdjustSpaceBetween.Checked)
			{
				return FitAdjustmentMethodology.TopMarginAndSpaceBetween;
			}
			else if (checkBoxAdjustSpaceBetween.Checked)
			{
				return FitAdjustmentMethodology.SpaceBetweenHeaderAndBody;
			}
			else if (checkBoxAdjustBottomMargin.Checked && checkBoxAdjustTopMargin.Checked)
			{
				return FitAdjustmentMethodology.Margins;
			}
			else if (checkBoxAdjustBottomMargin.Checked)
			{
				return FitAdjustmentMethodology.MarginBottom;
			}
			else if (checkBoxAdjustTopMargin.Checked)
			{
				return FitAdjustmentMethodology.MarginTop;
			}
			else
			{
				return FitAdjustmentMethodology.None;
			}
		}

		void SetOptimizeColorsToDefault()
		{
			// Restores the default back colour of the top margin, bottom margin, body leading and
			// header space-below fields.
			ppMarginTop.SetBackColorToDefault();
			ppMarginBottom.SetBackColorToDefault();
			ppSpacingInterline.SetBackColorToDefault();
			ppRunningHeaderSpaceBelow.SetBackColorToDefault();
		}
	}
}
