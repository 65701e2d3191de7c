/*
 * Edits a job's text-fitting limits (word spacing, letter spacing, glyph scaling), the adjustment
 * increment slider and the illustration import options, all held in one AdjustmentProperties
 * object. A caller must call one of the Init overloads before the form loads, because Load runs
 * LoadSettings, which reads m_AdjustmentProps and the job-specification limits that Init captures.
 * Load copies the properties onto the controls and sets which controls are enabled. OK runs
 * ValidateSettings and, only if it passes, SaveSettings writes the controls back into
 * m_AdjustmentProps. The specification limits bound each range: an adjustment's minimum may not
 * exceed the spec minimum, and its maximum may not fall below the spec maximum.
 */
using System;
using System.Windows.Forms;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;
using Resources = PublishingAssistant.Utilities.ResourceUtilities;
using static PublishingAssistant.Utilities.DebugUtilities;
using static PublishingAssistant.Utilities.FormUtilities;
using static PublishingAssistant.Utilities.ParseUtilities;
using static PublishingAssistant.Utilities.UnitUtilities;
using static PublishingAssistant.Utilities.WindowUtilities;

namespace PublishingAssistant.PAForms
{
	public partial class JobSettingsForm : Form
	{
		/// <summary>
		/// Set true while LoadSettings fills the controls. SaveSettings returns at once while it is
		/// set.
		/// </summary>
		private bool m_LoadingSettings;
		/// <summary>
		/// Read by LoadSettings and written by SaveSettings. It is null until Init runs.
		/// </summary>
		private AdjustmentProperties m_AdjustmentProps;
		/// <summary>
		/// Only the second Init overload sets this. When true, LoadSettings calls FixValues to
		/// widen the loaded ranges so they cover the job specification.
		/// </summary>
		private bool newBook;
		/// <summary>
		/// These six fields are job-specification limits, all in percent. ValidateSettings and
		/// FixValues compare the text boxes against them: each minimum box against its ...Minimum
		/// field, each maximum box against its ...Maximum field.
		/// </summary>
		private double m_GlyphScaleMinimum;
		private double m_GlyphScaleMaximum;
		private double m_InterCharMinimum;
		private double m_InterCharMaximum;
		private double m_InterWordMinimum;
		private double m_InterWordMaximum;

		/// <summary>
		/// Localization runs after InitializeComponent because it works on the controls that call
		/// creates.
		/// </summary>
		public JobSettingsForm()
		{
			InitializeComponent();
			NetLoc.ParatextLocalizer.Ctrl(this);
			Icon = Resources.GetIconResource("PA7");
		}

		/// <summary>
		/// Letter spacing preferences go through EmToPercent so that all six limits compare in
		/// percent with the text boxes; the other four are used as stored. newBook is not touched
		/// here.
		/// </summary>
		public void Init(PADocument doc)
		{
			m_AdjustmentProps = doc.AdjustmentProps;
			m_GlyphScaleMinimum = doc.Preferences.SpacingGlyphScaleSquash;
			m_GlyphScaleMaximum = doc.Preferences.SpacingGlyphScaleStretch;
			m_InterCharMinimum = EmToPercent(doc.Preferences.SpacingLetterSquash);
			m_InterCharMaximum = EmToPercent(doc.Preferences.SpacingLetterStretch);
			m_InterWordMinimum = doc.Preferences.SpacingWordSquash;
			m_InterWordMaximum = doc.Preferences.SpacingWordStretch;
		}

		/// <summary>
		/// Parses the six strings as percentages, with no em conversion for letter spacing, unlike
		/// the PADocument overload. If ParseDoublePercent throws on a string, the exception leaves
		/// Init and the later fields stay unset.
		/// </summary>
		public void Init(string ppSpacingGlyphScaleSquash, string ppSpacingGlyphScaleStretch,
			string ppSpacingLetterSquash, string ppSpacingLetterStretch,
			string ppSpacingWordSquash, string ppSpacingWordStretch,
			Job job, bool newBookValue)
		{
			m_AdjustmentProps = job.AdjustmentProps;
			m_GlyphScaleMinimum = ParseDoublePercent(ppSpacingGlyphScaleSquash);
			m_GlyphScaleMaximum = ParseDoublePercent(ppSpacingGlyphScaleStretch);
			m_InterCharMinimum = ParseDoublePercent(ppSpacingLetterSquash);
			m_InterCharMaximum = ParseDoublePercent(ppSpacingLetterStretch);
			m_InterWordMinimum = ParseDoublePercent(ppSpacingWordSquash);
			m_InterWordMaximum = ParseDoublePercent(ppSpacingWordStretch);
			newBook = newBookValue;
		}

		/// <summary>
		/// Lowers any minimum above its spec minimum and raises any maximum below its spec maximum;
		/// values already inside are kept. Example: word spacing spec 80/120 with loaded 90/110
		/// gives text boxes 80/120, while loaded 75/125 is left as is. Afterward these boxes pass
		/// ValidateSettings' spec checks.
		/// </summary>
		private void FixValues()
		{
			if (ParseDoublePercent(txtMinIW.Text) > m_InterWordMinimum)
				txtMinIW.Text = m_InterWordMinimum.ToString();
			if (ParseDoublePercent(txtMaxIW.Text) < m_InterWordMaximum)
				txtMaxIW.Text = m_InterWordMaximum.ToString();
			if (ParseDoublePercent(txtMinGS.Text) > m_GlyphScaleMinimum)
				txtMinGS.Text = m_GlyphScaleMinimum.ToString();
			if (ParseDoublePercent(txtMaxGS.Text) < m_GlyphScaleMaximum)
				txtMaxGS.Text = m_GlyphScaleMaximum.ToString();
			if (ParseDoublePercent(txtMinIC.Text) > m_InterCharMinimum)
				txtMinIC.Text = m_InterCharMinimum.ToString();
			if (ParseDoublePercent(txtMaxIC.Text) < m_InterCharMaximum)
				txtMaxIC.Text = m_InterCharMaximum.ToString();
		}

		/// <summary>
		/// Each check box handler in this form reruns EnableDisable, so the dependent controls
		/// follow the box.
		/// </summary>
		private void chkAllowIC_CheckedChanged(object eventSender, EventArgs eventArgs)
		{
			CatchEventExceptions(EnableDisable);
		}

		private void chkAllowIW_CheckedChanged(object eventSender, EventArgs eventArgs)
		{
			CatchEventExceptions(EnableDisable);
		}

		/// <summary>
		/// Derives every enabled state from the check boxes alone, so repeated calls give the same
		/// result for the same check states. The adjustment increment box stays enabled while any
		/// of the three adjustments is allowed. ValidateSettings still parses disabled text boxes.
		/// </summary>
		private void EnableDisable()
		{
			// Inter-Word
			uiWordSpacingLabel.Enabled = chkAllowIW.Checked;
			txtMinIW.Enabled = chkAllowIW.Checked;
			txtMaxIW.Enabled = chkAllowIW.Checked;
			// Inter-Char
			uiLetterSpacingLabel.Enabled = chkAllowIC.Checked;
			txtMinIC.Enabled = chkAllowIC.Checked;
			txtMaxIC.Enabled = chkAllowIC.Checked;
			// Glyph Scale
			uiGlyphScalingLabel.Enabled = chkAllowGS.Checked;
			txtMinGS.Enabled = chkAllowGS.Checked;
			txtMaxGS.Enabled = chkAllowGS.Checked;
			// Adjustment
			uiAdjustmentIncrementGroupBox.Enabled = chkAllowIW.Checked || chkAllowIC.Checked || chkAllowGS.Checked;
			// Illustrations
			uiOptionalFolderLabel.Enabled = uiAutoImportIllustrationsCheckBox.Checked;
			// The folder label, text box and Browse button follow the auto-import box.
			TextBoxOptionalIllustrationFolder.Enabled = uiAutoImportIllustrationsCheckBox.Checked;
			ButtonBrowse.Enabled = uiAutoImportIllustrationsCheckBox.Checked;
		}

		/// <summary>
		/// Loads settings onto the form
		/// </summary>
		private void LoadSettings()
		{
			// Setting the check boxes below raises CheckedChanged and so calls EnableDisable.
			// While this flag is set, SaveSettings does nothing.
			m_LoadingSettings = true;

			chkAllowIW.Checked = m_AdjustmentProps.AllowWordSpacing;
			txtMinIW.Text = m_AdjustmentProps.MinWordSpacing.ToString();
			txtMaxIW.Text = m_AdjustmentProps.MaxWordSpacing.ToString();
			chkAllowIC.Checked = m_AdjustmentProps.AllowTracking;
			// Tracking is stored in em and shown in percent. SaveSettings applies PercentToEm on
			// the way back.
			txtMinIC.Text = EmToPercent(m_AdjustmentProps.MinTracking).ToString();
			txtMaxIC.Text = EmToPercent(m_AdjustmentProps.MaxTracking).ToString();
			chkAllowGS.Checked = m_AdjustmentProps.AllowGlyphScale;
			txtMinGS.Text = m_AdjustmentProps.MinGlyphScale.ToString();
			txtMaxGS.Text = m_AdjustmentProps.MaxGlyphScale.ToString();
			// The TrackBar accepts only 5 to 50. A value outside that range raises
			// ArgumentOutOfRangeException, which reaches the CatchEventExceptions call in the Load
			// handler.
			TextTrackBarSlider.Value = Convert.ToInt32(m_AdjustmentProps.TextAdjustAmount);
			uiAutoImportIllustrationsCheckBox.Checked = m_AdjustmentProps.ImportIllustrations;
			// FixValues must run after the text boxes are filled, because it reads them, and
			// before the unit formatting below.
			if (newBook)
				FixValues();
			TextBoxOptionalIllustrationFolder.Text = m_AdjustmentProps.OptionalIllustrationsFolder;

			// Update display to current default units
			UpdateDefaultUnitsInTextBox(txtMinIW, MeasuringUnits.MuPercent);
			UpdateDefaultUnitsInTextBox(txtMaxIW, MeasuringUnits.MuPercent);
			UpdateDefaultUnitsInTextBox(txtMinIC, MeasuringUnits.MuPercent);
			UpdateDefaultUnitsInTextBox(txtMaxIC, MeasuringUnits.MuPercent);
			UpdateDefaultUnitsInTextBox(txtMinGS, MeasuringUnits.MuPercent);
			UpdateDefaultUnitsInTextBox(txtMaxGS, MeasuringUnits.MuPercent);

			// Cleared only at the end. If any step above throws, the flag stays true and later
			// SaveSettings calls return without writing.
			m_LoadingSettings = false;
		}

		/// <summary>
		/// Parses the text boxes as percentages and converts letter spacing back to em. It does no
		/// validation of its own, so cmdOK_Click runs ValidateSettings first to keep unparsable
		/// text out of this path.
		/// </summary>
		private void SaveSettings()
		{
			if (m_LoadingSettings)
				return;

			m_AdjustmentProps.AllowWordSpacing = chkAllowIW.Checked;
			m_AdjustmentProps.MinWordSpacing = ParseDoublePercent(txtMinIW.Text);
			m_AdjustmentProps.MaxWordSpacing = ParseDoublePercent(txtMaxIW.Text);
			m_AdjustmentProps.AllowTracking = chkAllowIC.Checked;
			m_AdjustmentProps.MinTracking = PercentToEm(ParseDoublePercent(txtMinIC.Text));
			m_AdjustmentProps.MaxTracking = PercentToEm(ParseDoublePercent(txtMaxIC.Text));
			m_AdjustmentProps.AllowGlyphScale = chkAllowGS.Checked;
			m_AdjustmentProps.MinGlyphScale = ParseDoublePercent(txtMinGS.Text);
			m_AdjustmentProps.MaxGlyphScale = ParseDoublePercent(txtMaxGS.Text);
			m_AdjustmentProps.TextAdjustAmount = TextTrackBarSlider.Value;
			m_AdjustmentProps.ImportIllustrations = uiAutoImportIllustrationsCheckBox.Checked;
			m_AdjustmentProps.OptionalIllustrationsFolder = TextBoxOptionalIllustrationFolder.Text;
		}

		/// <summary>
		/// cmdOK carries DialogResult.OK, so the form would close on click. Setting None on failure
		/// keeps it open with the user's entries, and saving happens only after validation passes.
		/// </summary>
		private void cmdOK_Click(object eventSender, EventArgs eventArgs)
		{
			CatchClickExceptions(() => {
				if (!ValidateSettings())
				{
					// Invalid settings, so do not close.
					DialogResult = DialogResult.None;
					return;
				}

				SaveSettings();
			});
		}

		/// <summary>
		/// Restores the window position, loads settings, then sets the enabled states. If
		/// CatchEventExceptions returns false, the form closes.
		/// </summary>
		private void JobSettingsForm_Load(object eventSender, EventArgs eventArgs)
		{
			// Load the Form's saved settings
			if (!CatchEventExceptions(() => {
				PAGlobal.AppSettings.SetFormPosition(this, true);

				LoadSettings();

				// Enable/disable controls based on the user's choices.
				EnableDisable();
			}))
				Close();
		}

		/// <summary>
		/// Any exception from ParseDoublePercent counts as invalid. The parsed value itself is
		/// discarded.
		/// </summary>
		private static bool ValidateValue(string value)
		{
			try
			{
				ParseDoublePercent(value);
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Checks word spacing, then glyph scaling, then letter spacing, and stops at the first
		/// failure with a message. Every text box pair is checked for parse errors, even when its
		/// Allow box is clear, but range rules apply only to allowed adjustments. For each allowed
		/// adjustment the order is: min above max, min equal to max, outside the spec, then a
		/// Yes/No warning for unusual values, where Yes lets validation continue.
		/// </summary>
		private bool ValidateSettings()
		{
			if (!ValidateValue(txtMinIW.Text) || !ValidateValue(txtMaxIW.Text))
			{
				UI.TestableMessageBox("There are invalid Inter-Word Adjustment value(s).",
					NetLoc.Localizer.Str("There are invalid Inter-Word Adjustment value(s)."),
					NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return false;
			}

			if (chkAllowIW.Checked)
			{
				if (ParseDoublePercent(txtMinIW.Text) > ParseDoublePercent(txtMaxIW.Text))
				{
					UI.TestableMessageBox("Minimum Inter-Word Adjustment must be less than Maximum.",
						NetLoc.Localizer.Str("Minimum Inter-Word Adjustment must be less than Maximum."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				// Equal minimum and maximum leave no room to adjust, so the user is told to clear
				// the Allow box instead.
				if (ParseDoublePercent(txtMinIW.Text) == ParseDoublePercent(txtMaxIW.Text))
				{
					UI.TestableMessageBox("Since the Minimum and Maximum Inter-Word Adjustments are the same, you should disallow Inter-Word Adjustments.",
						NetLoc.Localizer.Str("Since the Minimum and Maximum Inter-Word Adjustments are the same, you should disallow Inter-Word Adjustments."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				// Example: with a spec minimum of 80, an entered minimum of 85 fails here and 75
				// passes.
				if (ParseDoublePercent(txtMinIW.Text) > m_InterWordMinimum)
				{
					string formatString = string.Format("Minimum Inter-Word Adjustment cannot be greater than the minimum word spacing ({0}) you set in the Job Specifications.", m_InterWordMinimum);
					string locString = string.Format(NetLoc.Localizer.Str("Minimum Inter-Word Adjustment cannot be greater than the minimum word spacing ({0}) you set in the Job Specifications."), m_InterWordMinimum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				if (ParseDoublePercent(txtMaxIW.Text) < m_InterWordMaximum)
				{
					string formatString = string.Format("Maximum Inter-Word Adjustment cannot be less than the maximum word spacing ({0}) you set in the Job Specifications.", m_InterWordMaximum);
					string locString = string.Format(NetLoc.Localizer.Str("Maximum Inter-Word Adjustment cannot be less than the maximum word spacing ({0}) you set in the Job Specifications."), m_InterWordMaximum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				// Unusual means a minimum below 10, or a maximum below 100 or above 200. So 75/125
				// passes silently, while 5/125 asks.
				if (ParseDoublePercent(txtMinIW.Text) < 10 || ParseDoublePercent(txtMaxIW.Text) < 100 || ParseDoublePercent(txtMaxIW.Text) > 200)
				{
					string locMessage = NetLoc.Localizer.Str("Minimum/Maximum Inter-Word Adjustment values seem questionable. (Normally about 75/125)") +
						"\r\n" + NetLoc.Localizer.Str("Are they correct?");
					if (DialogResult.No == UI.TestableMessageBox("Minimum/Maximum Inter-Word Adjustment values seem questionable. (Normally about 75/125) " +
					   "Are they correct?", locMessage,
					   NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
						return false;
				}
			}

			if (!ValidateValue(txtMinGS.Text) || !ValidateValue(txtMaxGS.Text))
			{
				UI.TestableMessageBox("There are invalid Glyph Scaling value(s).",
					NetLoc.Localizer.Str("There are invalid Glyph Scaling value(s)."),
					NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return false;
			}

			if (chkAllowGS.Checked)
			{
				if (ParseDoublePercent(txtMinGS.Text) > ParseDoublePercent(txtMaxGS.Text))
				{
					UI.TestableMessageBox("Minimum Glyph Scaling must be less than Maximum.",
						NetLoc.Localizer.Str("Minimum Glyph Scaling must be less than Maximum."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				if (ParseDoublePercent(txtMinGS.Text) == ParseDoublePercent(txtMaxGS.Text))
				{
					UI.TestableMessageBox("Since the Minimum and Maximum Glyph Scaling are the same, you should disallow Glyph Scaling.",
						NetLoc.Localizer.Str("Since the Minimum and Maximum Glyph Scaling are the same, you should disallow Glyph Scaling."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				if (ParseDoublePercent(txtMinGS.Text) > m_GlyphScaleMinimum)
				{
					string formatString = string.Format("Minimum Glyph Scaling cannot be greater than the minimum ({0}) you set in the Job Specifications.", m_GlyphScaleMinimum);
					string locString = string.Format(NetLoc.Localizer.Str("Minimum Glyph Scaling cannot be greater than the minimum ({0}) you set in the Job Specifications."), m_GlyphScaleMinimum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				if (ParseDoublePercent(txtMaxGS.Text) < m_GlyphScaleMaximum)
				{
					string formatString = string.Format("Maximum Glyph Scaling cannot be less than the maximum ({0}) you set in the Job Specifications.", m_GlyphScaleMaximum);
					string locString = string.Format(NetLoc.Localizer.Str("Maximum Glyph Scaling cannot be less than the maximum ({0}) you set in the Job Specifications."), m_GlyphScaleMaximum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				// Unusual means a minimum below 50, or a maximum outside 100 to 140. So 97/103
				// passes silently.
				if (ParseDoublePercent(txtMinGS.Text) < 50 || ParseDoublePercent(txtMaxGS.Text) < 100 || ParseDoublePercent(txtMaxGS.Text) > 140)
				{
					string locMessage = NetLoc.Localizer.Str("Minimum/Maximum Glyph Scaling values seem questionable. (Normally about 97/103)") +
						"\r\n" + NetLoc.Localizer.Str("Are they correct?");
					if (DialogResult.No == UI.TestableMessageBox("Minimum/Maximum Glyph Scaling values seem questionable. (Normally about 97/103) " +
					   "Are they correct?", locMessage,
					   NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
						return false;
				}
			}

			if (!ValidateValue(txtMinIC.Text) || !ValidateValue(txtMaxIC.Text))
			{
				UI.TestableMessageBox("There are invalid Inter-Char Adjustment value(s).",
					NetLoc.Localizer.Str("There are invalid Inter-Char Adjustment value(s)."),
					NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return false;
			}

			if (chkAllowIC.Checked)
			{
				if (ParseDoublePercent(txtMinIC.Text) > ParseDoublePercent(txtMaxIC.Text))
				{
					UI.TestableMessageBox("Minimum Inter-Char Adjustment must be less than Maximum.",
						NetLoc.Localizer.Str("Minimum Inter-Char Adjustment must be less than Maximum."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				if (ParseDoublePercent(txtMinIC.Text) == ParseDoublePercent(txtMaxIC.Text))
				{
					UI.TestableMessageBox("Since the Minimum and Maximum Inter-Char Adjustments are the same, you should disallow Inter-Char Adjustments.",
						NetLoc.Localizer.Str("Since the Minimum and Maximum Inter-Char Adjustments are the same, you should disallow Inter-Char Adjustments."),
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				if (ParseDoublePercent(txtMinIC.Text) > m_InterCharMinimum)
				{
					string formatString = string.Format("Minimum Inter-Character Adjustment cannot be greater than the minimum letter spacing ({0}) you set in the Job Specifications.", m_InterCharMinimum);
					string locString = string.Format(NetLoc.Localizer.Str("Minimum Inter-Character Adjustment cannot be greater than the minimum letter spacing ({0}) you set in the Job Specifications."), m_InterCharMinimum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}
				if (ParseDoublePercent(txtMaxIC.Text) < m_InterCharMaximum)
				{
					string formatString = string.Format("Maximum Inter-Character Adjustment cannot be less than the maximum letter spacing ({0}) you set in the Job Specifications.", m_InterCharMaximum);
					string locString = string.Format(NetLoc.Localizer.Str("Maximum Inter-Character Adjustment cannot be less than the maximum letter spacing ({0}) you set in the Job Specifications."), m_InterCharMaximum);
					UI.TestableMessageBox(formatString, locString,
						NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return false;
				}

				// Values are percent of an em. Unusual means a minimum above 0 or below -90, or a
				// maximum above 100 or below -50. So -3/+3 passes silently.
				if (ParseDoublePercent(txtMinIC.Text) > 0 || ParseDoublePercent(txtMaxIC.Text) > 100 ||
					ParseDoublePercent(txtMinIC.Text) < -90 || ParseDoublePercent(txtMaxIC.Text) < -50)
				{
					string locMessage = NetLoc.Localizer.Str("Minimum/Maximum Inter-Char Spacing values seem questionable. (Normally -3/+3)") +
						"\r\n" + NetLoc.Localizer.Str("Are they correct?");
					if (DialogResult.No == UI.TestableMessageBox("Minimum/Maximum Inter-Char Spacing values seem questionable. (Normally -3/+3) " +
					   "Are they correct?", locMessage,
					   NetLoc.Localizer.Str("Validate Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
						return false;
					// Records that the user accepted unusual tracking. The flag is written to
					// m_AdjustmentProps before SaveSettings runs, and it is left unchanged when
					// inter-char adjustment is not allowed.
					m_AdjustmentProps.UnReasonableTrackingOK = true;
				}
				else
					m_AdjustmentProps.UnReasonableTrackingOK = false;
			}

			return true;
		}

		/// <summary>
		/// Shows the slider's current value as its tooltip.
		/// </summary>
		private void TrackBarSlider_ValueChanged(object sender, EventArgs e)
		{
			CatchEventExceptions(() => ToolTipSlider.SetToolTip(TextTrackBarSlider, TextTrackBarSlider.Value.ToString()));
		}

		private void chkAllowGS_CheckedChanged(object sender, EventArgs e)
		{
			CatchEventExceptions(EnableDisable);
		}

		/// <summary>
		/// Mirrors the controls for a right-to-left UI when the form is first shown.
		/// </summary>
		private void JobSettingsForm_Shown(object sender, EventArgs e)
		{
			CatchEventExceptions(() => {
				if (PAGlobal.UiIsRTL)
					SetControlsToRTL(this);
			});
		}

		private void chkAutoImportFigs_CheckedChanged(object sender, EventArgs e)
		{
			CatchEventExceptions(EnableDisable);
		}

		/// <summary>
		/// Starts the dialog at the current folder and copies SelectedPath back without checking
		/// the result of PAShowDialog. The text box is read-only, so this button is how its value
		/// changes.
		/// </summary>
		private void ButtonBrowse_Click(object sender, EventArgs e)
		{
			FolderBrowserDialog1.SelectedPath = TextBoxOptionalIllustrationFolder.Text;
			FolderBrowserDialog1.PAShowDialog();
			TextBoxOptionalIllustrationFolder.Text = FolderBrowserDialog1.SelectedPath;
			FolderBrowserDialog1.Dispose();
		}

		/// <summary>
		/// Each Leave handler reformats its box to the default unit display, the same way
		/// LoadSettings formats it on load.
		/// </summary>
		private void txtMinIW_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMinIW, MeasuringUnits.MuPercent));
		}

		private void txtMaxIW_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMaxIW, MeasuringUnits.MuPercent));
		}

		private void txtMinIC_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMinIC, MeasuringUnits.MuPercent));
		}

		private void txtMaxIC_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMaxIC, MeasuringUnits.MuPercent));
		}

		private void txtMinGS_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMinGS, MeasuringUnits.MuPercent));
		}

		private void txtMaxGS_Leave(object sender, EventArgs e)
		{
			CatchEventExceptions(() =>
				UpdateDefaultUnitsInTextBox(txtMaxGS, MeasuringUnits.MuPercent));
		}
	}
}
