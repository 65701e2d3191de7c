/*
 * Confirmation dialog shown before books are processed: it displays the project, job and book
 * summary, lists overwrites, warnings and tests, and lets the user set run options. The full
 * constructor stores the inputs and fills the form, and the tagged-text checkbox rebuilds the
 * warning list. Continue copies the choices into PAGlobal, persists two of them, and closes with
 * DialogResult.Yes, while Cancel closes with DialogResult.Cancel.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using Paratext.Base.CommonForms;
using Paratext.Data;
using SIL.Scripture;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public partial class ConfirmationForm : Form
    {
        /// <summary>
        /// These fields are set only by the full constructor; the parameterless one leaves them
        /// null.
        /// </summary>
        private readonly List<string> docsToOverwrite;
        private readonly List<string> warnings;
        private readonly BookSet docsToProcess;
        private readonly Job job;
        private readonly List<string> testsToRun;

        /// <summary>
        /// For the Designer
        /// </summary>
        public ConfirmationForm()
        {
            InitializeComponent();
            ParatextLocalizer.Ctrl(this);
        }

        /// <summary>
        /// Chaining to this() runs InitializeComponent and localization first, so the controls
        /// exist before InitializeForm fills them and the caption assigned there replaces the
        /// designer title.
        /// </summary>
        public ConfirmationForm(Job job, BookSet docsToProcess, List<string> docsToOverwrite, List<string> testsToRun,
            string caption, List<string> warnings)
            : this()
        {
            Icon = ResourceUtilities.GetIconResource("PA6");
            this.docsToOverwrite = docsToOverwrite;
            this.warnings = warnings;
            this.docsToProcess = docsToProcess;
            this.job = job;
            this.testsToRun = testsToRun;
            InitializeForm(caption);
        }

        private void InitializeForm(string caption)
        {
            TextBoxPtwProject.Text = job.ScrText.JoinedNameAndFullName;
            TextBoxTypesettingJob.Text = job.JobName;
            TextBoxBooksToProcess.Text = BookSetX.Summary(docsToProcess, null);
            ShowWarnings(true);
            Text = caption;

            CheckBoxAdjAllPages.Checked = PAGlobal.AppSettings.AdjustAfterAddBooks;
            // Settings are stored as strings; the exact comparison with "True" matches what
            // bool.ToString writes on Continue, and any other stored value or a missing one
            // (default "False") leaves the box unchecked.
            CheckBoxDoNotStopOnError.Checked = PAGlobal.AppSettings.GetSetting("Current", "IgnoreProblems", "False") == "True";
            CheckBoxDoNotStopForWarnings.Checked = PAGlobal.AppSettings.GetSetting("Current", "IgnoreWarnings", "False") == "True";
        }

        /// <summary>
        /// Rebuilds the list from scratch each time. The group is enabled when there are warnings,
        /// or overwrites while showIdDocOverwrites is true; otherwise it is enabled only when tests
        /// exist. Test names are appended last in every case.
        /// </summary>
        private void ShowWarnings(bool showIdDocOverwrites)
        {
            ListBoxWarnings.Items.Clear();
            
            if ((showIdDocOverwrites && docsToOverwrite.Count > 0) ||
                (warnings.Count > 0))
            {
                foreach (var idDoc in docsToOverwrite)
                {
                    ListBoxWarnings.Items.Add(
                        string.Format(Localizer.Str("{0} will be overwritten.", "", "", ""), idDoc));
                }
                foreach (var warning in warnings)
                {
                    ListBoxWarnings.Items.Add(warning);
                }
                GroupBoxWarnings.Enabled = true;
            }
            else
            {
                // Example: no overwrites, no warnings and two tests give an enabled group listing
                // just the two tests.
                GroupBoxWarnings.Enabled = testsToRun.Count > 0;
            }
            foreach (string test in testsToRun)
            {
                ListBoxWarnings.Items.Add(test);
            }
        }

        private void ButtonContinue_Click(object sender, EventArgs e)
        {
            PAGlobal.AppSettings.AdjustAfterAddBooks = CheckBoxAdjAllPages.Checked;
            PAGlobal.IgnoreProblems = CheckBoxDoNotStopOnError.Checked;
            PAGlobal.IgnoreWarnings = CheckBoxDoNotStopForWarnings.Checked;
            // This option is not saved, so its box starts unchecked each time the form opens.
            PAGlobal.JustCreateTaggedTextFiles = CheckBoxJustCreateTaggedTextFiles.Checked;
            PAGlobal.AppSettings.SaveSetting("Current", "IgnoreProblems", CheckBoxDoNotStopOnError.Checked.ToString());
            PAGlobal.AppSettings.SaveSetting("Current", "IgnoreWarnings", CheckBoxDoNotStopForWarnings.Checked.ToString());
            Trace.TraceInformation(
                "~~~ Confirmation: Adjust afterwards={0}; Ignore problems={1}; Ignore Warnings={2}; Just Create TT files={3}",
                    CheckBoxAdjAllPages.Checked, CheckBoxDoNotStopOnError.Checked,
                    CheckBoxDoNotStopForWarnings.Checked, CheckBoxJustCreateTaggedTextFiles.Checked);
            // Callers see Yes, not OK, when the user continues.
            DialogResult = DialogResult.Yes;
            Close();
        }

        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void ButtonViewBooksToProcess_Click(object sender, EventArgs e)
        {
            var dlg = new BookChooserForm(Localizer.Str("These books will be processed", "", "", ""), "", docsToProcess, docsToProcess, false, true);
            // Matches this form, which is itself TopMost.
            dlg.TopMost = true; 
            dlg.ShowDialog();
        }

        private void FrmConfirmation_Shown(object sender, EventArgs e)
        {
            // Applied on Shown, after the controls have been created and laid out.
            if (PAGlobal.UiIsRTL)
                WindowUtilities.SetControlsToRTL(this);
        }

        private void CheckBoxJustCreateTaggedTextFiles_CheckedChanged(object sender, EventArgs e)
        {
            // Checking the box passes false, so pending overwrites alone no longer enable the
            // warnings group.
            ShowWarnings(!CheckBoxJustCreateTaggedTextFiles.Checked);
        }
    }
}
