using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Headers;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// The job specifications form: filling its controls from defaults, templates and saved
	/// specifications, saving and checking them, and enabling the controls that apply.
	/// </summary>
	public partial class JobSpecificationsForm
	{
		#region Saved stylesheet
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// The stylesheet the job applies: "None", "Current" (the job's Current.txt) or the name of
		/// the template applied; it is shown by the two option buttons and the applied template's
		/// name.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private string ppUseSavedStylesheet
		{
			get => radioButtonNoTemplate.Checked ? "None" : radioButtonCurrentTxt.Checked ? "Current" : uiTemplateAppliedNameLabel.Text;
			set
			{
				bool oldIgnoreClick = ignoreClick;
				ignoreClick = true;
				radioButtonNoTemplate.Checked = string.IsNullOrEmpty(value) || value == "None";
				radioButtonCurrentTxt.Checked = value == "Current";
				bool template = !radioButtonNoTemplate.Checked && !radioButtonCurrentTxt.Checked;
				uiTemplateAppliedNameLabel.Text = template ? value : "";
				uiTemplateAppliedNameLabel.Enabled = template;
				uiTemplateAppliedLabel.Enabled = template;
				ignoreClick = oldIgnoreClick;
			}
		}
		#endregion

		#region Job type
		/// <summary>The job type chosen in the job type list (Standard while none is).</summary>
		private JobTypes GetSelectedJobType()
		{
			return (ppJobType.SelectedItem as ListItem)?.Key is JobTypes jobType ? jobType : JobTypes.Standard;
		}

		/// <summary>Custom layout jobs (study Bibles) place their notes by a page layout of their own.</summary>
		private bool IsStudyBible()
		{
			var jobType = GetSelectedJobType();
			return jobType == JobTypes.CustomLayoutStandard || jobType == JobTypes.CustomLayoutExtended;
		}
		#endregion

		#region Enabling and disabling
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Enables the controls that apply to the current choices and disables the others. With no
		/// job (or the read-only job) only the project, version and job selectors stay enabled.
		/// </summary>
		/// <param name="populateCombos">whether the note style and hyphenation lists are refilled
		/// first (not while one of them is handling its own change)</param>
		/// ------------------------------------------------------------------------------------
		private void EnableDisableControls(bool populateCombos = true)
		{
			if (processingJobSelection || ppControls.Count == 0)
				return;
			if (populateCombos)
			{
				PopulateNoteStyleCombo();
				PopulateHyphenationCombo();
			}

			bool jobOpen = Job != null && ppJobName.Text != "" && ppJobName.Text != readOnlyJob;
			foreach (var control in ppControls.Values)
			{
				if (control != ppPtwProject && control != ppJobName && control != ppIDVersion && control != ppIDVersionRegion)
					Enable(control, jobOpen);
			}
			buttonCreateNewJob.Enabled = scrText != null;
			buttonOpenJob.Enabled = Job != null;
			buttonRefreshStyles.Enabled = jobOpen;
			uiApplyTemplateButton.Enabled = jobOpen;
			radioButtonNoTemplate.Enabled = jobOpen;
			radioButtonCurrentTxt.Enabled = jobOpen && File.Exists(Path.Combine(Job.JobDirectory, "current.txt"));
			EnableDisableCreateAppendButtons();
			if (!jobOpen)
				return;

			// Page: a diglot always has two columns; a custom layout sets its own.
			if (ppDiglot.Checked)
				ppNumberOfColumns.Text = "2";
			Enable(ppNumberOfColumns, !IsStudyBible() && !ppDiglot.Checked);
			Enable(ppColumnGutter, ppNumberOfColumns.Text != "1" || ppDiglot.Checked);
			Enable(ppColumnGutterRule, ppColumnGutter.Enabled);
			Enable(ppColumnGutterRuleTopOffset, ppColumnGutterRule.Enabled && ppColumnGutterRule.Checked);
			Enable(ppColumnGutterRuleBottomOffset, ppColumnGutterRuleTopOffset.Enabled);

			// Chapters and verses
			Enable(ppChapterString, ppChapterNumber.Text == "Heading" || ppChapterNumber.Text == "Inline");
			Enable(ppPsalmString, ppPsalmsChapterNumber.Text == "Heading" || ppPsalmsChapterNumber.Text == "Inline");
			Enable(ppMarginalVersesLocation, ppMarginalVerses.Checked);
			Enable(ppMarginalVersesOffset, ppMarginalVerses.Checked);
			Enable(ppMarginalVersesToShow, ppMarginalVerses.Checked);
			Enable(ppMarginalVersesHideInBody, ppMarginalVerses.Checked);
			Enable(ppMarginalVersesTextMarker, ppMarginalVerses.Checked && ppMarginalVersesHideInBody.Checked);
			Enable(ppMarginalVersesPoetryMarkers, ppMarginalVersesTextMarker.Enabled);

			// Headers and footers
			Enable(ppFontRunningHeaderSize, ShowingHeaderOrFooter());
			Enable(ppRunningHeaderConsecutiveSeparator, ShowingHeaderOrFooter());
			Enable(ppRunningHeaderNonConsecutiveSeparator, ShowingHeaderOrFooter());
			Enable(ppRunningHeaderNonConsecutiveSeparatorVerseOnly, ShowingHeaderOrFooter());
			Enable(ppRunningHeaderChapterVerseSeparator, ShowingHeaderOrFooter());
			Enable(ppRunningHeaderSpaceBelow, ShowingHeader());

			// Notes
			Enable(ppXRefCallerSequence, !ppXRefUseFNoteSequence.Checked);
			Enable(ppXRefNumbering, !ppXRefUseFNoteSequence.Checked);
			Enable(ppNoteGutterRule, ppNoteFrameStyle.Text.StartsWith("2", StringComparison.Ordinal));
			Enable(ppNoteFrameGutterWidth, ppNoteGutterRule.Enabled);
			Enable(ppGlossaryCallerFontName, ppGlossaryCaller.Text.Length > 0);
			Enable(ppGlossaryCallerFontStyle, ppGlossaryCaller.Text.Length > 0);

			// Hyphenation: the first choice is no hyphenation.
			foreach (var control in new Control[] { ppHyphenateWordsWithAtLeast, ppHyphenateAfterFirst, ppHyphenateBeforeLast, ppHyphenLimit,
				ppHyphenationZone, ppHyphenateCapitalizedWords, ppHyphenateLastWord, ppHyphenateAcrossColumns })
			{
				Enable(control, ppHyphenation.SelectedIndex > 0);
			}
			if (ppNRComposer.SelectedItem != null)
				EnableDisableHarfBuzz();

			// Middle East features
			bool middleEast = ppIDVersionRegion.Text == "Middle East";
			foreach (var control in new Control[] { ppPageBinding, ppCharacterDirection, ppParagraphJustification, ppKashidas, ppDiacriticPositioning, ppHindiDigits })
				Enable(control, middleEast);

			// Diglot
			EnableGroup(groupBoxDiglotLayout, ppDiglot.Checked);
			Enable(ppDiglotSecondaryProject, ppDiglot.Checked);
			Enable(ppDiglotSecondaryProjectJob, ppDiglot.Checked);
			Enable(ppDiglotRespectVersification, ppDiglot.Checked && ppDiglotAlignmentOptions.SelectedIndex == 1);
			buttonSwitchPrimarySecondary.Enabled = ppDiglot.Checked && ppDiglotSecondaryProjectJob.Text != "" && textBoxPrimaryJob.Text == "";
			buttonCreateSecondaryTaggedText.Enabled = ppDiglot.Checked && ppDiglotSecondaryProjectJob.Text != "";
		}

		/// <summary>
		/// Enables a control when it applies, unless a template disabled it or its check box group
		/// is off.
		/// </summary>
		private void Enable(Control control, bool enable)
		{
			bool groupOn = true;
			for (var parent = control.Parent; parent != null; parent = parent.Parent)
			{
				if (parent is CheckedGroupBox group && !group.Checked)
					groupOn = false;
			}
			control.Enabled = enable && groupOn && !disabledControlNames.Contains(control.Name);
		}

		/// <summary>Enables a control and the controls inside it.</summary>
		private void EnableDisableControlAndSubControls(Control control, bool enable)
		{
			Enable(control, enable);
			foreach (Control subControl in control.Controls)
				EnableDisableControlAndSubControls(subControl, enable);
		}
		#endregion

		#region Values of the controls
		/// <summary>
		/// The value of a control as the specifications keep it (check boxes as Yes or No).
		/// </summary>
		private static string ControlValue(Control control)
		{
			switch (control)
			{
				case CheckBox checkBox:
					return checkBox.Checked ? "Yes" : "No";
				case RadioButton radioButton:
					return radioButton.Checked ? "Yes" : "No";
				case CheckedGroupBox groupBox:
					return groupBox.Checked ? "Yes" : "No";
				default:
					return control.Text;
			}
		}

		/// <summary>
		/// Shows a value of the specifications in its control.
		/// </summary>
		private void SetControlValue(Control control, string value)
		{
			bool yes = value == "Yes" || value == "True";
			switch (control)
			{
				case CheckBox checkBox:
					checkBox.Checked = yes;
					break;
				case RadioButton radioButton:
					radioButton.Checked = yes;
					break;
				case CheckedGroupBox groupBox:
					groupBox.Checked = yes;
					break;
				case MeasurementTextBox measurementBox:
					measurementBox.SetValue(value);
					break;
				case NumericUpDown numberBox:
					if (decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, out decimal number))
						numberBox.Value = Math.Max(numberBox.Minimum, Math.Min(numberBox.Maximum, number));
					break;
				case FontFamilyComboBox fontBox:
					SelectFont(fontBox, value);
					break;
				case FontStyleComboBox styleBox:
					SelectStyle(styleBox, value);
					break;
				case ComboBox combo when combo == ppPtwProject || combo == ppJobName:
					// The project and job are chosen by the user, not by the specifications.
					break;
				case ComboBox combo when combo == ppDiglotSecondaryProject:
					combo.SelectedItem = combo.Items.Cast<object>().FirstOrDefault(p => (p as ScrText)?.Name == value);
					break;
				case ComboBox combo when combo.Items.Count > 0 && combo.Items[0] is ListItem:
					FormUtilities.SetComboListIndexByKey(value, combo);
					break;
				case ComboBox combo:
					if (!FormUtilities.SetComboBoxIndex(value, combo) && combo.DropDownStyle != ComboBoxStyle.DropDownList)
						combo.Text = value;
					break;
				default:
					control.Text = value;
					break;
			}
		}

		/// <summary>
		/// The version and region come first (they decide the job types and fonts offered), the
		/// style lists and the secondary job after the font families and project they depend on.
		/// </summary>
		private int LoadOrder(Control control)
		{
			if (control == ppIDVersion || control == ppIDVersionRegion)
				return 0;
			return control is FontStyleComboBox || control == ppDiglotSecondaryProjectJob ? 2 : 1;
		}

		/// <summary>
		/// Remembers the values as loaded or saved, to tell later whether the user changed them.
		/// </summary>
		private void SetTags()
		{
			foreach (var control in ppControls.Values)
			{
				if (control == ppPtwProject)
					control.Tag = ppPtwProject.SelectedItem;
				else if (control == ppJobName)
					control.Tag = Job?.JobName ?? "";
				else if (control is CheckBox checkBox)
					control.Tag = checkBox.Checked;
				else if (control is CheckedGroupBox groupBox)
					control.Tag = groupBox.Checked;
				else
					control.Tag = control.Text;
			}
			ppUseSavedStylesheetTag = ppUseSavedStylesheet;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Sets every specification to its default (the project, job and InDesign version stay).
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void SetSpecificationDefaults()
		{
			bool wasProgrammatic = programmaticChanges;
			programmaticChanges = true;
			try
			{
				disabledControlNames.Clear();
				cachedAdjustmentValues.Clear();
				foreach (var combo in ppControls.Values.OfType<ComboBox>())
				{
					if (combo == ppPtwProject || combo == ppJobName || combo == ppIDVersion || combo == ppIDVersionRegion
						|| combo is FontFamilyComboBox || combo is FontStyleComboBox || combo is DiglotComboBox)
						continue;
					if (combo.Items.Count > 0)
						combo.SelectedIndex = 0;
				}
				foreach (var defaultValue in designerDefaults)
					SetControlValue(ppControls[defaultValue.Key], defaultValue.Value);
				foreach (var measurementBox in ppControls.Values.OfType<MeasurementTextBox>())
					measurementBox.SetToDefaultValue();

				PopulateFontCombos();
				foreach (var fontBox in ppControls.Values.OfType<FontFamilyComboBox>())
					SelectFont(fontBox, DefaultJobFont());
				foreach (var styleBox in ppControls.Values.OfType<FontStyleComboBox>())
				{
					styleBox.SelectedIndex = -1;
					PopulateFontStyleCombo(styleBox.LinkedFontFamilyComboBox, styleBox);
				}

				ppDiglotSecondaryProject.SelectedIndex = -1;
				ppDiglotSecondaryProjectJob.Items.Clear();
				ppChapterString.Text = "";
				ppPsalmString.Text = "Psalm";
				ppGlossaryCaller.Text = "*";
				ppGlossaryCallerAfter.Text = "";
				ppMarginalVersesTextMarker.Text = "§";
				ppConcContinuationChar.Text = "»";
				ppRunningHeaderBookNameChapterSeparator.Text = "";
				// The separators come from the project's settings where it has them.
				ppRunningHeaderChapterVerseSeparator.Text = ProjectSetting(scrText?.Settings.ChapterVerseSeparator, ".");
				ppRunningHeaderConsecutiveSeparator.Text = ProjectSetting(scrText?.Settings.GetSetting(Paratext.Data.ProjectSettingsAccess.Setting.ConsecutiveVerseSeparator, ""), ",\u2007");
				ppRunningHeaderNonConsecutiveSeparator.Text = ProjectSetting(scrText?.Settings.GetSetting(Paratext.Data.ProjectSettingsAccess.Setting.VerseRangeSeparator, ""), "\u2013");
				ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = ProjectSetting(scrText?.Settings.GetSetting(Paratext.Data.ProjectSettingsAccess.Setting.VerseRangeSeparator, ""), "-");
				foreach (var callerSequence in new Control[] { ppFNoteCallerSequence, ppXRefCallerSequence, ppEFNoteCallerSequence })
					callerSequence.Text = TaggedTextUtilities.GetDefaultCallerSequence(callerSequence.Name, scrText);

				FormUtilities.SetComboListIndexByKey(HeaderContentsEnum.ChapterVerseRefRange.ToString(), ppHeaderCenterLP);
				FormUtilities.SetComboListIndexByKey(HeaderContentsEnum.ChapterVerseRefRange.ToString(), ppHeaderCenterRP);
				FormUtilities.SetComboListIndexByKey(HeaderContentsEnum.PageNumber.ToString(), ppHeaderOutsideLP);
				FormUtilities.SetComboListIndexByKey(HeaderContentsEnum.PageNumber.ToString(), ppHeaderOutsideRP);

				ppUseSavedStylesheet = "None";
				uiTemplatePictureBox.Image = null;
				customPODWidth = PODCalculator.PageSizes()[0].Width + " mm";
				customPODHeight = PODCalculator.PageSizes()[0].Height + " mm";
			}
			finally
			{
				programmaticChanges = wasProgrammatic;
			}
		}

		private static string ProjectSetting(string value, string defaultValue)
		{
			return string.IsNullOrEmpty(value) ? defaultValue : value;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Shows the job's saved specifications in the controls.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void LoadControlsFromSavedData(Job job)
		{
			var vrs = job.JobSpecs.GetSavedSpecs();
			bool wasProgrammatic = programmaticChanges;
			programmaticChanges = true;
			try
			{
				breakingChanges.LoadValues(vrs);
				disabledControlNames.Clear();
				foreach (var control in ppControls.Values.OrderBy(LoadOrder).ToList())
				{
					if (vrs.TryGetValue(control.Name, out string value) && value != null)
						SetControlValue(control, value);
				}
				ppUseSavedStylesheet = vrs.TryGetValue(nameof(ppUseSavedStylesheet), out string stylesheet) ? stylesheet : "None";
				if (vrs.TryGetValue("Books", out string books) && books != "")
					selectedBooks = new BookSet(new[] { books });
				if (vrs.TryGetValue("CustomPODWidth", out string width) && !string.IsNullOrEmpty(width))
					customPODWidth = width;
				if (vrs.TryGetValue("CustomPODHeight", out string height) && !string.IsNullOrEmpty(height))
					customPODHeight = height;
			}
			finally
			{
				programmaticChanges = wasProgrammatic;
			}
			SetTags();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Writes the specifications (and a custom layout's categories) into the job's files.
		/// </summary>
		/// <returns>the job's specifications as saved</returns>
		/// ------------------------------------------------------------------------------------
		private JobSpecs SaveSpecs(Dictionary<string, string> vrs)
		{
			PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProject", scrText.Settings.AnnotatedName);
			PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", scrText.Guid.Id);
			PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", Job.JobName);

			if (sbPageDef != null && IsStudyBible())
			{
				foreach (var categoryControl in flowLayoutPanelCategories.Controls.OfType<CategoryControl>())
				{
					string name = categoryControl.uiCategoryNameTextBox.Text;
					var category = sbPageDef.CategoryDefs.FirstOrDefault(c => c.Name == name);
					if (category == null)
					{
						category = new SBCategory(name);
						sbPageDef.CategoryDefs.Add(category);
					}
					category.CategoryImageType = (SBCategoryImageTypes)categoryControl.uiImagePlacementTypeComboBox.SelectedIndex;
					category.UseCatStyles = categoryControl.uiCategorySpecificStylesCheckBox.Checked;
					category.UseCategorySettings = categoryControl.uiUseCategorySettingsCheckBox.Checked;
					categoryControl.Changed = false;
				}
				sbPageDef.ComplexLayout = GetSelectedJobType() == JobTypes.CustomLayoutExtended;
				sbPageDef.SaveChanges(Job.JobDirectory);
			}

			var jobSpecs = new JobSpecs(Job.JobName, Job.ScrText, !File.Exists(Job.JobSpecsPath), Job.JobSpecsPath);
			jobSpecs.SaveSpecs(vrs);
			SetTags();
			return jobSpecs;
		}

		/// <summary>
		/// The header and footer positions of presets made by older versions hold the numbers 2 to
		/// 7; these are written as the explicit codes they stand for.
		/// </summary>
		private static void AdjustDefaultHeadingValues(Dictionary<string, string> vrs)
		{
			foreach (var fieldName in new[] { "ppHeaderInsideRP", "ppHeaderInsideLP", "ppHeaderOutsideRP", "ppHeaderOutsideLP",
				"ppHeaderCenterRP", "ppHeaderCenterLP", "ppFooterInside", "ppFooterOutside", "ppFooterCenter" })
			{
				if (vrs.TryGetValue(fieldName, out string value) && value != null)
					vrs[fieldName] = HeaderContentsOptions.ExplicitPresetDefaults(value);
			}
		}
		#endregion

		#region Validation
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Checks all the specifications, marking each one that does not pass.
		/// </summary>
		/// <param name="skipIDValidation">whether an InDesign version that is not installed passes</param>
		/// <param name="showMessage">whether the problems are also listed to the user</param>
		/// <returns>true when all pass</returns>
		/// ------------------------------------------------------------------------------------
		private bool ValidateUISpecs(bool skipIDValidation, bool showMessage)
		{
			var problems = new JobSpecificationsFormConfiguration(GatherUserChoices(false)).ValidateAllSpecs();
			if (skipIDValidation)
				problems.Remove("ppIDVersion");
			foreach (var control in ppControls.Values)
				errorProviderForm.SetError(control, problems.TryGetValue(control.Name, out string problem) ? problem : "");
			if (problems.Count == 0)
				return true;

			if (showMessage)
			{
				string list = string.Join("\r\n", problems.Select(p => p.Key.Substring(2) + ": " + p.Value));
				UI.TestableMessageBox("Some of the job specifications are not valid:\r\n" + list,
					Localizer.Str("Some of the job specifications are not valid:") + "\r\n" + list,
					Localizer.Str("Job Specifications"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				// The tab of the first problem is shown.
				if (ppControls.TryGetValue(problems.Keys.First(), out var firstControl))
				{
					for (var parent = firstControl.Parent; parent != null; parent = parent.Parent)
					{
						if (parent is TabPage tab && tab.Parent == tabControlJobSpecifications)
							tabControlJobSpecifications.SelectedTab = tab;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Checks a control again when it is marked with a problem, so the mark goes once the
		/// value is mended.
		/// </summary>
		private void ValidateAgainIfError(object sender)
		{
			var control = sender as Control;
			if (control == null || scrText == null || Job == null || string.IsNullOrEmpty(errorProviderForm.GetError(control)))
				return;
			var problem = new JobSpecificationsFormConfiguration(GatherUserChoices(false)).ValidateSpec(control.Name);
			errorProviderForm.SetError(control, problem ?? "");
		}

		/// <summary>
		/// A custom layout job needs a page layout whose frames fit on the page.
		/// </summary>
		private void ValidateSBFields()
		{
			string problem = "";
			if (IsStudyBible())
			{
				problem = sbPageDef == null
					? Localizer.Str("The custom page layout description is missing.")
					: sbPageDef.ValidateFrameDefinitions(ppPageWidth.GetStandardizedValue(MeasuringUnits.MuMillimeters),
						ppPageHeight.GetStandardizedValue(MeasuringUnits.MuMillimeters), MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			}
			errorProviderForm.SetError(buttonEditPageLayout, problem);
		}
		#endregion

		#region Templates
		/// <summary>
		/// Sets the specifications a template (.isty, or "Current" for the job's Current.txt) lists.
		/// A setting marked with "*" also disables its control.
		/// </summary>
		/// <returns>false when the template has no settings</returns>
		private bool LoadTemplate(string templateName)
		{
			disabledControlNames.Clear();
			if (templateName == "None" || templateName == "")
				return true;
			string allSettings = Job.ReadCurrentStylesheet(templateName);
			if (allSettings.Length == 0)
				return false;

			bool wasProgrammatic = programmaticChanges;
			programmaticChanges = true;
			try
			{
				foreach (var line in allSettings.Split('\n').Select(l => l.Trim()))
				{
					int equals = line.IndexOf('=');
					if (equals < 0 || !(line.StartsWith("pp", StringComparison.Ordinal) || line.StartsWith("*pp", StringComparison.Ordinal)))
						continue;
					string name = line.Substring(0, equals).Trim();
					string value = line.Substring(equals + 1).Trim();
					while (value.StartsWith("{", StringComparison.Ordinal) && value.EndsWith("}", StringComparison.Ordinal))
						value = value.Substring(1, value.Length - 2);
					bool starred = name.StartsWith("*", StringComparison.Ordinal);
					name = name.TrimStart('*');
					// These are the user's own choices, never a template's.
					if (name == "ppPtwProject" || name == "ppJobName" || name == "ppIDVersion" || name == "ppIDVersionRegion"
						|| name == nameof(ppUseSavedStylesheet) || name == "ppIDME" || !ppControls.TryGetValue(name, out var control))
						continue;
					SetControlValue(control, value);
					if (starred)
						disabledControlNames.Add(name);
				}
			}
			finally
			{
				programmaticChanges = wasProgrammatic;
			}
			EnableDisableControls();
			return true;
		}

		/// <summary>Unpacks a template bundle into the job; returns the name of its stylesheet.</summary>
		private string LoadTemplateBundle(string bundleName)
		{
			return new TemplateBundle(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, bundleName), true).ExtractFilesInTemplateBundle(Job);
		}

		/// <summary>Unpacks only the stylesheets and images of a template bundle; returns the name of its stylesheet.</summary>
		private string ExtractStylesheets(string bundleName)
		{
			return new TemplateBundle(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, bundleName), true).ExtractStylesheetsFromTemplateBundle(Job);
		}

		/// <summary>The job's files that differ from a template bundle's, separated by commas ("" when none do).</summary>
		private string CompareTemplateBundle(string bundleName)
		{
			return new TemplateBundle(Path.Combine(PathUtilities.StylesAndTemplatesDirectory, bundleName), true).CompareFilesInTemplateBundle(Job);
		}

		/// <summary>
		/// Shows the sample picture of a template: the file its "#sampleimage=" line (within its
		/// first lines) names, else the template's name with ".jpg" added.
		/// </summary>
		private void ShowTemplateImage(string templateName)
		{
			string imagePath = "";
			var templatePath = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, templateName);
			if (File.Exists(templatePath))
			{
				var sampleLine = File.ReadLines(templatePath).Take(11)
					.FirstOrDefault(l => l.StartsWith("#sampleimage", StringComparison.OrdinalIgnoreCase) && l.Contains("="));
				if (sampleLine != null)
					imagePath = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, sampleLine.Substring(sampleLine.IndexOf('=') + 1).Trim());
			}
			if (imagePath == "" || !File.Exists(imagePath))
				imagePath = templatePath + ".jpg";
			if (File.Exists(imagePath))
				uiTemplatePictureBox.Load(imagePath);
			else
				uiTemplatePictureBox.Image = null;
		}

		/// <summary>
		/// Shows the description of a template: its comment lines ("#" lines other than the sample
		/// picture's).
		/// </summary>
		private void ShowTemplateSummary(string templateName)
		{
			var templatePath = Path.Combine(PathUtilities.StylesAndTemplatesDirectory, templateName);
			var lines = File.Exists(templatePath)
				? File.ReadLines(templatePath).Where(l => l.StartsWith("#", StringComparison.Ordinal) && !l.StartsWith("#sampleimage", StringComparison.OrdinalIgnoreCase))
					.Select(l => System.Web.HttpUtility.HtmlEncode(l.TrimStart('#').Trim()))
				: Enumerable.Empty<string>();
			uiSummaryHtmlDisplayControl.Text = "<html><body><p>" + string.Join("<br/>", lines) + "</p></body></html>";
		}
		#endregion

		#region Fonts
		/// <summary>The font a new job uses.</summary>
		private static string DefaultJobFont()
		{
			return UI.TestMode ? "Charis SIL PA Test" : "Times New Roman";
		}

		/// <summary>
		/// Fills the font family lists from the font catalog (the form's own catalog when
		/// InDesign has none), keeping each one's font.
		/// </summary>
		private void PopulateFontCombos()
		{
			if (currentFontCatalog == null)
			{
				UpdateNoIDFontCatalog(DefaultJobFont());
				currentFontCatalog = noIDFontCatalog;
				currentFontCatalogKey = "";
			}
			programmaticFontChange++;
			try
			{
				foreach (var fontBox in ppControls.Values.OfType<FontFamilyComboBox>())
				{
					string currentFont = fontBox.Text;
					fontBox.BeginUpdate();
					fontBox.Items.Clear();
					fontBox.Items.AddRange(currentFontCatalog.Values.ToArray<object>());
					fontBox.EndUpdate();
					SelectFont(fontBox, currentFont);
				}
			}
			finally
			{
				programmaticFontChange--;
			}
		}

		/// <summary>
		/// Selects a font family; a family the catalog does not know is added with the basic styles.
		/// </summary>
		private void SelectFont(FontFamilyComboBox fontBox, string fontName)
		{
			if (string.IsNullOrEmpty(fontName) || FormUtilities.SetComboBoxIndex(fontName, fontBox))
				return;
			var fontFamily = UpdateNoIDFontCatalog(fontName);
			if (!fontBox.Items.Contains(fontFamily))
				fontBox.Items.Add(fontFamily);
			fontBox.SelectedItem = fontFamily;
		}

		/// <summary>
		/// Selects a font style among those of its family, adding a style the family does not list.
		/// </summary>
		private void SelectStyle(FontStyleComboBox styleBox, string style)
		{
			if (styleBox.LinkedFontFamilyComboBox != null)
				PopulateFontStyleCombo(styleBox.LinkedFontFamilyComboBox, styleBox);
			if (string.IsNullOrEmpty(style) || FormUtilities.SetComboBoxIndex(style, styleBox))
				return;
			styleBox.Items.Add(style);
			styleBox.SelectedItem = style;
		}

		/// <summary>
		/// The family of the form's own catalog with this name (made with the four basic styles
		/// when it is not there yet).
		/// </summary>
		private FontFamilyItem UpdateNoIDFontCatalog(string fontName)
		{
			if (noIDFontCatalog.TryGetValue(fontName, out var fontFamily))
				return fontFamily;
			fontFamily = new FontFamilyItem { FontFamilyName = fontName, FullNameNative = fontName, FontStyleList = new Dictionary<string, FontStyleItem>() };
			foreach (var style in new[] { "Regular", "Bold", "Italic", "Bold Italic" })
				fontFamily.FontStyleList[style] = new FontStyleItem { FontStyleName = style, FontStyleNameNative = style, FontFamily = fontName };
			noIDFontCatalog[fontName] = fontFamily;
			return fontFamily;
		}

		/// <summary>
		/// Fills a font style list with the styles of the family selected in its font list (with
		/// the simulated bold and italic styles the family lacks), keeping its style or else taking
		/// the field's default style.
		/// </summary>
		private void PopulateFontStyleCombo(FontFamilyComboBox fontBox, FontStyleComboBox styleBox)
		{
			if (fontBox == null)
				return;
			string currentStyle = styleBox.Text;
			var styles = (fontBox.SelectedItem as FontFamilyItem)?.FontStyleList?.Values.Select(s => s.FontStyleName).ToList() ?? new List<string>();
			// The bases of simulated styles and the main title take only real styles.
			if (!styleBox.Name.Contains("FakeBase") && styleBox != ppTitleMainStyle)
			{
				foreach (var style in new[] { "Italic", "Bold", "Bold Italic" })
				{
					if (!styles.Contains(style))
						styles.Add("+Fake " + style);
				}
			}
			programmaticFontChange++;
			try
			{
				styleBox.BeginUpdate();
				styleBox.Items.Clear();
				styleBox.Items.AddRange(styles.ToArray<object>());
				styleBox.EndUpdate();
				if (!FormUtilities.SetComboBoxIndex(currentStyle, styleBox)
					&& !FormUtilities.SetComboBoxIndex(JobSpecificationsFormConfiguration.GetDefaultStyle(styleBox.Name), styleBox)
					&& styleBox.Items.Count > 0)
				{
					styleBox.SelectedIndex = 0;
				}
			}
			finally
			{
				programmaticFontChange--;
			}
		}

		/// <summary>
		/// Whether the font lists were filled for another InDesign version than the one selected.
		/// </summary>
		/// <param name="idVersion">the catalog key compared; when "", the selected version's key is filled in</param>
		private bool NeedToUpdateFontCatalog(ref string idVersion)
		{
			if (ppIDVersion.SelectedIndex == -1 || ppIDVersionRegion.SelectedIndex == -1)
				return false;
			if (idVersion == "")
				idVersion = GetIdVersionInFontCatalogFormat();
			return string.IsNullOrEmpty(currentFontCatalogKey) || currentFontCatalogKey != idVersion;
		}

		private string GetIdVersionInFontCatalogFormat()
		{
			return UserSelectedIDVersion().FontCatalogKey;
		}

		/// <summary>
		/// Takes the font catalog of the given InDesign version (the selected one when ""), or the
		/// form's own catalog when InDesign has not listed its fonts.
		/// </summary>
		/// <returns>true when the catalog changed to InDesign's</returns>
		private bool UpdateFontCatalog(string idVersion)
		{
			if (idVersion == "" && !NeedToUpdateFontCatalog(ref idVersion))
				return false;
			var incomingFontCatalog = FontCatalog.GetFontCatalog(idVersion, out bool hasFonts, out bool _);
			if (hasFonts)
			{
				currentFontCatalog = new SortedDictionary<string, FontFamilyItem>();
				foreach (var fontFamily in incomingFontCatalog.Values)
					currentFontCatalog[fontFamily.FontFamilyName] = fontFamily;
				currentFontCatalogKey = idVersion;
				return true;
			}
			currentFontCatalog = noIDFontCatalog;
			currentFontCatalogKey = "";
			return false;
		}

		/// <summary>The font family list whose font a text box shows.</summary>
		private FontFamilyComboBox FontFamilyComboBoxFor(string textBoxName)
		{
			if (textBoxName.StartsWith("ppFNote", StringComparison.Ordinal))
				return ppFNoteCallerFontName;
			if (textBoxName.StartsWith("ppXRef", StringComparison.Ordinal))
				return ppXRefCallerFontName;
			if (textBoxName.StartsWith("ppEFNote", StringComparison.Ordinal))
				return ppEFNoteCallerFontName;
			if (textBoxName.StartsWith("ppGlossary", StringComparison.Ordinal))
				return ppGlossaryCallerFontName;
			return ppFontName;
		}

		/// ------------------------------------------------------------------------------------
		private void ppFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The other fonts follow the body font while they are still the same as it was.
			FollowFont(ppFontName, ppControls.Values.OfType<FontFamilyComboBox>().Where(f => f != ppFontName).ToArray());
		}

		/// ------------------------------------------------------------------------------------
		private void ppItalicFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			FollowFont(ppItalicFontName, ppItalicFontNameNotes);
		}

		/// ------------------------------------------------------------------------------------
		private void ppBoldFontName_SelectedIndexChanged(object sender, EventArgs e)
		{
			FollowFont(ppBoldFontName, ppBoldFontNameNotes);
		}

		/// <summary>
		/// Sets the following font lists to the new font of a list, those that still had its old
		/// font (not while the form fills the lists itself).
		/// </summary>
		private void FollowFont(FontFamilyComboBox fontBox, params FontFamilyComboBox[] followers)
		{
			if (programmaticChanges || programmaticFontChange != 0)
				return;
			programmaticFontChange++;
			try
			{
				foreach (var follower in followers.Where(f => f.Text == fontBox.PreviousText))
					SelectFont(follower, fontBox.Text);
			}
			finally
			{
				programmaticFontChange--;
			}
		}

		private void SetDefaultTitleHeadingChapterStyle() => SetDefaultStyle(ppFontTitleHeadingChapterStyle);
		private void SetDefaultTitleMainStyle() => SetDefaultStyle(ppTitleMainStyle);
		private void SetDefaultTitleSectionStyle() => SetDefaultStyle(ppFontTitleSectionStyle);
		private void SetDefaultTitleMajorSectionStyle() => SetDefaultStyle(ppFontTitleMajorSectionStyle);
		private void SetDefaultTitleSubSectionStyle() => SetDefaultStyle(ppFontTitleSubSectionStyle);

		/// <summary>
		/// A heading font chosen by the user starts with the heading's default style.
		/// </summary>
		private void SetDefaultStyle(FontStyleComboBox styleBox)
		{
			if (programmaticChanges || styleBox.LinkedFontFamilyComboBox == null)
				return;
			styleBox.SelectedIndex = -1;
			PopulateFontStyleCombo(styleBox.LinkedFontFamilyComboBox, styleBox);
		}
		#endregion

		#region Lists
		/// <summary>The numbering choices of the footnote, cross reference and extended note callers.</summary>
		private void PopulateNoteSequenceCombos()
		{
			foreach (var combo in new[] { ppFNoteNumbering, ppXRefNumbering, ppEFNoteNumbering })
			{
				combo.Items.Clear();
				combo.Items.AddRange(new object[] {
					new ListItem(Localizer.Str("Callers in sequence"), "Original"),
					new ListItem(Localizer.Str("Restart every book"), "Book"),
					new ListItem(Localizer.Str("Restart every chapter"), "Chapter"),
					new ListItem(Localizer.Str("Restart every page"), "Page") });
			}
		}

		/// <summary>
		/// The hyphenation choices: none, InDesign's for the language, and the project's
		/// hyphenatedWords.txt where the project or job has one.
		/// </summary>
		private void AddItemsToHyphenationCombo()
		{
			ppHyphenation.Items.Add("No hyphenation");
			ppHyphenation.Items.Add("InDesign - Selected language hyphenation");
			if (scrText == null || File.Exists(Path.Combine(scrText.Directory, "hyphenatedWords.txt"))
				|| (Job != null && File.Exists(Path.Combine(Job.JobDirectory, "hyphenatedWords.txt"))))
			{
				ppHyphenation.Items.Add(TaggedTextUtilities.PARATEXT_HYPHENATED_WORDS);
			}
		}

		/// <summary>Fills the hyphenation list again for the current project and job, keeping the choice.</summary>
		private void PopulateHyphenationCombo()
		{
			string currentChoice = ppHyphenation.Text;
			bool oldIgnoreClick = ignoreClick;
			ignoreClick = true;
			ppHyphenation.Items.Clear();
			AddItemsToHyphenationCombo();
			if (!FormUtilities.SetComboBoxIndex(currentChoice, ppHyphenation))
				ppHyphenation.SelectedIndex = 0;
			ignoreClick = oldIgnoreClick;
		}

		/// <summary>The contents a header position can show (or the user's own codes).</summary>
		private static void PopulateHeaderCombo(ComboBox combo)
		{
			combo.Items.Clear();
			combo.Items.AddRange(new object[] {
				new ListItem("------------------------------------------", HeaderContentsEnum.None),
				new ListItem(Localizer.Str("Page number"), HeaderContentsEnum.PageNumber),
				new ListItem(Localizer.Str("Chapter range"), HeaderContentsEnum.ChapterRefRange),
				new ListItem(Localizer.Str("First chapter"), HeaderContentsEnum.ChapterRefFirst),
				new ListItem(Localizer.Str("Last chapter"), HeaderContentsEnum.ChapterRefLast),
				new ListItem(Localizer.Str("Chapter:verse range"), HeaderContentsEnum.ChapterVerseRefRange),
				new ListItem(Localizer.Str("First chapter:verse"), HeaderContentsEnum.ChapterVerseRefFirst),
				new ListItem(Localizer.Str("Last chapter:verse"), HeaderContentsEnum.ChapterVerseRefLast) });
		}

		/// <summary>A footer position can show the same as a header position.</summary>
		private static void PopulateFooterCombo(ComboBox combo)
		{
			PopulateHeaderCombo(combo);
		}
		#endregion

		#region Custom layout
		/// <summary>
		/// A custom layout job needs its page layout description: with reset, the default one of
		/// its kind replaces it; otherwise the user is offered the default when it is missing.
		/// </summary>
		private void HandleStudyBibleLayoutFileIsRequiredAndExists(bool reset)
		{
			bool simple = GetSelectedJobType() == JobTypes.CustomLayoutStandard;
			if (reset)
				SBUtilities.CopyDefaultLayoutFile(Job.JobDirectory, simple);
			else if (!SBUtilities.DeserializableFileExists(Job.JobDirectory))
				SBUtilities.PromptUserToOverwriteCustomLayoutFile(Job, simple);
		}

		/// <summary>Reads the job's page layout and shows its note categories.</summary>
		private void SetupCategories(ScrText project)
		{
			sbPageDef = SBPageDefinition.InitializeFromFile(Job.JobDirectory);
			if (sbPageDef != null && sbPageDef.ComplexLayout)
				sbPageDef.UpdateCategoriesFromProject(project);
			ShowCategories();
		}

		/// <summary>Adds the project's note categories to a default page layout.</summary>
		private void AddCategoriesToDefault()
		{
			sbPageDef?.UpdateCategoriesFromProject(Job.ScrText);
			ShowCategories();
		}

		/// <summary>One row of settings for each note category of the page layout.</summary>
		private void ShowCategories()
		{
			flowLayoutPanelCategories.Controls.Clear();
			if (sbPageDef == null)
				return;
			foreach (var category in sbPageDef.CategoryDefs)
				flowLayoutPanelCategories.Controls.Add(new CategoryControl(category, sbPageDef.ManualSideBars));
		}
		#endregion
	}
}
