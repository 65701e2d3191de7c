/*
 * Shows the project, typesetting job and books about to be processed, along with pending
 * overwrites, warnings and tests, so the user can continue or cancel. The full constructor stores
 * the inputs, then fills the controls from them and from saved app settings. ShowWarnings rebuilds
 * the list, and runs again whenever the tagged-text-only box is toggled. Continue writes the
 * checkbox states back into the options object, global flags and saved settings. The dialog result
 * itself comes from the buttons' DialogResult values set in the designer.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using Paratext.Base;
using Paratext.Base.CommonForms;
using Paratext.Data;
using PtxUtils;
using NetLoc;
using SIL.Scripture;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// The Confirmation form basically shows the same information as in the Control Form
    /// but gives users a chance to back out before continuing.
    /// </summary>
    public partial class ConfirmationForm : Form
    {
        /// <summary>
        /// Listed as "will be overwritten" entries only while the tagged-text-only box is
        /// unchecked.
        /// </summary>
        private readonly List<string /*book-process*/> docsToOverwrite;
        private readonly List<string> warnings;
        private readonly BookSet docsToProcess;
        private readonly Job job;
        private readonly List<string> testsToRun;
        private readonly OperationOptions options;

        /// <summary>
        /// Chained by the full constructor, so the controls exist before InitializeForm writes to
        /// them.
        /// </summary>
        public ConfirmationForm()
        {
            InitializeComponent();
            ParatextLocalizer.Ctrl(this);
        }

        public ConfirmationForm(Job job, BookSet docsToProcess, 
            List<string /*book*/> docsToOverwrite, List<string> testsToRun, 
            string caption, List<string> warnings, OperationOptions options) : this()
        {
            Icon = ResourceUtilities.GetIconResource("PA7");
            this.docsToOverwrite = docsToOverwrite;
            this.warnings = warnings;
            this.docsToProcess = docsToProcess;
            this.job = job;
            this.testsToRun = testsToRun;
            this.options = options;
            // Must follow the field assignments, because InitializeForm and ShowWarnings read
            // every stored field.
            InitializeForm(caption);
        }

        private void InitializeForm(string caption)
        {
            TextBoxPtwProject.Text = job.ScrText.ToString();
            TextBoxTypesettingJob.Text = job.JobName;
            TextBoxBooksToProcess.Text = BookSetX.Summary(docsToProcess, null);
            ShowWarnings(true);
            Text = caption;
            CheckBoxAdjAllPages.Checked = PAGlobal.AppSettings.AdjustAfterAddBooks;
            // The setting is stored as text, and the match is exact, so only the "True" written by
            // bool.ToString() in ButtonContinue_Click checks the box.
            CheckBoxDoNotStopOnError.Checked = PAGlobal.AppSettings.GetSetting("Current", "IgnoreProblems", "False") == "True";
            CheckBoxDoNotStopForWarnings.Checked = PAGlobal.AppSettings.GetSetting("Current", "IgnoreWarnings", "False") == "True";
        }

        private void ShowWarnings(bool showIdDocOverwrites)
        {
            ListBoxWarnings.Items.Clear();
            // && binds tighter than ||. For example, with showIdDocOverwrites false, three
            // overwrites and no warnings, the else branch runs and nothing but tests is listed.
            if (showIdDocOverwrites && docsToOverwrite.Count > 0 || warnings.Count > 0)
            {
                if (showIdDocOverwrites)
                {
                    foreach (var entry in docsToOverwrite)
                        ListBoxWarnings.Items.Add(String.Format(Localizer.Str("{0} will be overwritten."), entry));
                }
                foreach (var entry in warnings)
                    ListBoxWarnings.Items.Add(entry);
                GroupBoxWarnings.Enabled = true;
            }
            else
                GroupBoxWarnings.Enabled = (testsToRun.Count > 0);
            // Tests are appended in both branches, so they always follow any overwrites and
            // warnings.
            foreach (var entry in testsToRun)
            {
                ListBoxWarnings.Items.Add(entry);
            }
        }

        /// <summary>
        /// Runs before the form closes with OK, so the caller sees the updated options and settings
        /// once ShowDialog returns.
        /// </summary>
        private void ButtonContinue_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                PAGlobal.AppSettings.AdjustAfterAddBooks = CheckBoxAdjAllPages.Checked;
                options.LogErrors = CheckBoxDoNotStopOnError.Checked;
                options.LogTaggedTextErrors = CheckBoxDoNotStopForWarnings.Checked;
                PAGlobal.JustCreateTaggedTextFiles = CheckBoxJustCreateTaggedTextFiles.Checked;
                PAGlobal.AppSettings.SaveSetting("Current", "IgnoreProblems", CheckBoxDoNotStopOnError.Checked.ToString());
                PAGlobal.AppSettings.SaveSetting("Current", "IgnoreWarnings", CheckBoxDoNotStopForWarnings.Checked.ToString());
                Trace.TraceInformation("~~~ Confirmation: Adjust afterwards={0}; Ignore problems={1}; Ignore Warnings={2}; Just Create TT files={3}",
                    CheckBoxAdjAllPages.Checked, 
                    CheckBoxDoNotStopOnError.Checked, 
                    CheckBoxDoNotStopForWarnings.Checked, 
                    CheckBoxJustCreateTaggedTextFiles.Checked);
            });
        }

        private void ButtonViewBooksToProcess_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // The same set is both the selection and the mandatory list, so the chooser is
                // effectively read-only.
                using (var chooserForm = new BookChooserForm(
                    Localizer.Str("These books will be processed"), // title
                    docsToProcess, // current selection
                    docsToProcess, // mandatory; users can't remove any of these
                    (ScrText)null, // No project
                    false, // only show main text books.)
                    true) // Only show ScrText books
                )
                    chooserForm.PAShowDialog();
            });
        }

        private void ConfirmationForm_Shown(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                if (PAGlobal.UiIsRTL)
                    WindowUtilities.SetControlsToRTL(this);
            });
   
        }

        private void CheckBoxJustCreateTaggedTextFiles_CheckedChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // Checking the box hides the overwrite entries, and unchecking it lists them
                // again.
                ShowWarnings(!CheckBoxJustCreateTaggedTextFiles.Checked);
            });
        }
    }
}
