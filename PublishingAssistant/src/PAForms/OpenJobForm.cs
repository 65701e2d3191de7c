/*
 * Lets the user choose a Paratext project and one of its typesetting jobs, then opens that job in
 * InDesign. Loading fills the project list and prefers the last project by its saved id. A project
 * change rebuilds the job list from that project's jobs directory, and a job change enables or
 * disables Open. Opening loads the job's specifications, reads the InDesign release and region
 * from them, and passes project, job name and version to IDUtilities.OpenJobInId behind a progress
 * form. Handler exceptions go through DebugUtilities wrappers.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Class OpenJobForm.
    /// </summary>
    public class OpenJobForm : Form
    {
        private IContainer components;
        internal TableLayoutPanel TableLayoutPanel1;
        internal Label JobLabel;
        internal Label ProjectLabel;
        internal ComboBox ProjectComboBox;
        internal ComboBox JobComboBox;
        internal FlowLayoutPanel FlowLayoutPanel1;
        internal Button OpenButton;
        internal Button CloseButton;

        public OpenJobForm()
        {
            // This creates the controls before the form is localized and its icon is set.
            InitializeComponent();
            // Localize the form
            ParatextLocalizer.Ctrl(this);

            Icon = ResourceUtilities.GetIconResource("PA7");
        }

        /// <summary>
        /// A false result from the wrapper closes the dialog.
        /// </summary>
        private void OpenJobForm_Load(object sender, EventArgs e)
        {
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                // FindById is only called with a non-null id. Without one, the combo is filled
                // with no preferred project.
                var lastProjectGuid = HexId.FromStr(PAGlobal.AppSettings.GetSetting("Current", "LastParatextProjectGuid", ""));
                var lastUsedProject =
                    lastProjectGuid == null
                        ? null
                        : ScrTextCollection.FindById(lastProjectGuid);
                // If filling changes the project selection, it raises SelectedIndexChanged, and
                // that handler builds the job list.
                FormUtilities.FillPAProjectCombo(ProjectComboBox, lastUsedProject);
            }))
                Close();

        }

        /// <summary>
        /// Rebuilds the job list whenever the project changes. Job names are the subdirectory names
        /// of the project's jobs directory. If that directory does not exist, it is created and the
        /// list stays empty. The last used job is matched by name only, so a job with the same name
        /// in another project is also preselected.
        /// </summary>
        private void ProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                // The cast assumes the project box holds ScrText items, and each project has its
                // own jobs directory.
                var selProjectDir =
                    PathUtilities.GetJobsDirectory((ScrText) ProjectComboBox.SelectedItem);
                var lastUsedJob = PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", "");

                JobComboBox.BeginUpdate();
                // Clearing drops the previous project's jobs along with any job selection, so a
                // job from the old project can never stay selected.
                JobComboBox.Items.Clear();
                if (Directory.Exists(selProjectDir))
                {
                    // Jobs are listed by folder name in the order the file system returns them,
                    // because the box is not sorted. For example, a jobs directory with folders NT
                    // and Gospels gives the entries NT and Gospels.
                    foreach (var dir in Directory.GetDirectories(selProjectDir))
                    {
                        JobComboBox.Items.Add(Path.GetFileName(dir));
                        // Folder names are unique within one directory, so at most one entry
                        // matches and gets preselected.
                        if (Path.GetFileName(dir) == lastUsedJob)
                            JobComboBox.SelectedIndex = JobComboBox.Items.Count - 1;
                    }
                }
                else
                    Directory.CreateDirectory(selProjectDir);

                JobComboBox.EndUpdate();
            });
        }

        /// <summary>
        /// Open is allowed only while both a project and a job are selected. OpenButton starts
        /// disabled.
        /// </summary>
        private void CheckEnableOpenButton(object sender, EventArgs e)
        {
            // For example, a selected project with no job selected (job index -1) keeps Open
            // disabled. Only the job box's selection change calls this method.
            if (ProjectComboBox.SelectedIndex > -1 && JobComboBox.SelectedIndex > -1)
                OpenButton.Enabled = true;
            else
                OpenButton.Enabled = false;
        }

        private void OpenButton_Click(object sender, EventArgs e)
        {
            // OpenJob is passed as the delegate, so any exception it throws goes to the click
            // wrapper.
            DebugUtilities.CatchClickExceptions(OpenJob);
        }

        /// <summary>
        /// Open a job in InDesign.
        /// </summary>
        private void OpenJob()
        {
            // This is the same project that built the job list, and the job name is its folder
            // name under that project's jobs directory.
            var scrText = (ScrText) ProjectComboBox.SelectedItem;
            var jobName = JobComboBox.Text;

            // A null JobSpecs stops the open with a message naming JobSpecs.ini.
            var job = new Job(jobName, scrText, null);
            // The JobSpecs check comes before any value is read from the specifications.
            if (job.JobSpecs == null)
                throw new InvalidPADataException(
                    string.Format("Something went wrong opening this job. Maybe \"{0}\" is missing.", "JobSpecs.ini"),
                    string.Format(Localizer.Str("Something went wrong opening this job. Maybe \"{0}\" is missing."), "JobSpecs.ini"));

            // The InDesign release and region come from this job's own specifications, not from
            // the settings OpenIDForm uses. If either is None, the method throws before the dialog
            // is hidden.
            var idVersionStr = job.JobSpecs.GetValue("ppIDVersion");
            var idVersionRegionStr = job.JobSpecs.GetValue("ppIDVersionRegion");
            var idVersion = new IDApplicationVersion(idVersionStr, idVersionRegionStr);
            if (idVersion.IDRegion == IDRegions.None || idVersion.IDRelease == IDReleases.None)
                throw new InvalidPADataException(
                    "You need to open the Job Specifications for this job and select a version of InDesign.",
                    Localizer.Str("You need to open the Job Specifications for this job and select a version of InDesign."));

            // This runs only after both checks pass, so an error about missing specifications or
            // version appears while the dialog is still shown.
            Hide();
            // The using block disposes the progress form even if OpenJobInId throws before Close.
            using (var progressForm = ProgressForm.Reinitialize())
            {
                progressForm.Show();

                // The English and localized texts are passed side by side.
                progressForm.ProgressSetMax(-1, "Opening Job in InDesign", Localizer.Str("Opening Job in InDesign"));
                progressForm.ProgressSetValue(0);

                // The progress form stays shown while the job is opened with the version from its
                // own specifications.
                IDUtilities.OpenJobInId(scrText, jobName, idVersion);
                // This closes the progress form on the success path, and the using block then
                // disposes it.
                progressForm.Close();
            }
        }

        /// <summary>
        /// When called with disposing true, this releases the designer container if it exists, then
        /// lets the base Form clean up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// OpenButton is set to start disabled here, and the job box's SelectedIndexChanged is
        /// wired to CheckEnableOpenButton. Enter maps to Open and Esc maps to Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            TableLayoutPanel1 = new TableLayoutPanel();
            JobLabel = new Label();
            ProjectLabel = new Label();
            ProjectComboBox = new ComboBox();
            JobComboBox = new ComboBox();
            FlowLayoutPanel1 = new FlowLayoutPanel();
            OpenButton = new Button();
            CloseButton = new Button();
            TableLayoutPanel1.SuspendLayout();
            FlowLayoutPanel1.SuspendLayout();
            SuspendLayout();
            // 
            // TableLayoutPanel1
            // 
            TableLayoutPanel1.ColumnCount = 2;
            TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 36.36364f));
            TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 63.63636f));
            TableLayoutPanel1.Controls.Add(JobLabel, 0, 1);
            TableLayoutPanel1.Controls.Add(ProjectLabel, 0, 0);
            TableLayoutPanel1.Controls.Add(ProjectComboBox, 1, 0);
            TableLayoutPanel1.Controls.Add(JobComboBox, 1, 1);
            TableLayoutPanel1.Location = new Point(12, 9);
            TableLayoutPanel1.Name = "TableLayoutPanel1";
            TableLayoutPanel1.RowCount = 2;
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20f));
            TableLayoutPanel1.Size = new Size(242, 71);
            TableLayoutPanel1.TabIndex = 2;
            // 
            // JobLabel
            // 
            JobLabel.Anchor = AnchorStyles.Right;
            JobLabel.AutoSize = true;
            JobLabel.ImageAlign = ContentAlignment.MiddleRight;
            JobLabel.Location = new Point(61, 46);
            JobLabel.Name = "JobLabel";
            JobLabel.Size = new Size(24, 13);
            JobLabel.TabIndex = 1;
            JobLabel.Text = "Job";
            // 
            // ProjectLabel
            // 
            ProjectLabel.Anchor = AnchorStyles.Right;
            ProjectLabel.AutoSize = true;
            ProjectLabel.Location = new Point(45, 11);
            ProjectLabel.Name = "ProjectLabel";
            ProjectLabel.Size = new Size(40, 13);
            ProjectLabel.TabIndex = 0;
            ProjectLabel.Text = "Project";
            // 
            // ProjectComboBox
            // 
            ProjectComboBox.Anchor = AnchorStyles.Left;
            ProjectComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            ProjectComboBox.FormattingEnabled = true;
            ProjectComboBox.Location = new Point(91, 7);
            ProjectComboBox.Name = "ProjectComboBox";
            ProjectComboBox.Size = new Size(148, 21);
            ProjectComboBox.TabIndex = 2;
            ProjectComboBox.SelectedIndexChanged += ProjectComboBox_SelectedIndexChanged;
            // 
            // JobComboBox
            // 
            JobComboBox.Anchor = AnchorStyles.Left;
            JobComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            JobComboBox.FormattingEnabled = true;
            JobComboBox.Location = new Point(91, 42);
            JobComboBox.Name = "JobComboBox";
            JobComboBox.Size = new Size(148, 21);
            JobComboBox.TabIndex = 3;
            JobComboBox.SelectedIndexChanged += CheckEnableOpenButton;
            // 
            // FlowLayoutPanel1
            // 
            FlowLayoutPanel1.Controls.Add(OpenButton);
            FlowLayoutPanel1.Controls.Add(CloseButton);
            FlowLayoutPanel1.Location = new Point(88, 86);
            FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            FlowLayoutPanel1.Size = new Size(166, 29);
            FlowLayoutPanel1.TabIndex = 3;
            // 
            // OpenButton
            // 
            OpenButton.DialogResult = DialogResult.OK;
            OpenButton.Enabled = false;
            OpenButton.Location = new Point(3, 3);
            OpenButton.Name = "OpenButton";
            OpenButton.Size = new Size(75, 23);
            OpenButton.TabIndex = 0;
            OpenButton.Text = "Open";
            OpenButton.UseVisualStyleBackColor = true;
            OpenButton.Click += OpenButton_Click;
            // 
            // CloseButton
            // 
            CloseButton.DialogResult = DialogResult.Cancel;
            CloseButton.Location = new Point(84, 3);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new Size(75, 23);
            CloseButton.TabIndex = 1;
            CloseButton.Text = "Cancel";
            CloseButton.UseVisualStyleBackColor = true;
            // 
            // OpenJobForm
            // 
            AcceptButton = OpenButton;
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = CloseButton;
            ClientSize = new Size(266, 124);
            Controls.Add(TableLayoutPanel1);
            Controls.Add(FlowLayoutPanel1);
            Name = "OpenJobForm";
            Text = "Open Job";
            Load += OpenJobForm_Load;
            TableLayoutPanel1.ResumeLayout(false);
            TableLayoutPanel1.PerformLayout();
            FlowLayoutPanel1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
