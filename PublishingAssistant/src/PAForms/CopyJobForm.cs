/*
 * Lets the user copy a typesetting job inside one project under a new name and choose which
 * installed InDesign release the copy targets. On load it fills the project and version lists,
 * then restores the last project and job from app settings while the loading flag is set. Picking
 * a project refills the job list. Picking a job reads the job's specs file, stores its version and
 * region in selectedJobVersion, sets the version combo, and suggests a free name. Copy builds the
 * target version from the combo and the stored region, copies the job, and saves the new job as
 * the last one. CheckEnableImportButton runs after each change to decide whether Copy is enabled.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Utilities;
using static PtxUtils.ErrorUtils;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Dialog that copies a typesetting job inside one project under a new name, optionally
    /// retargeting its InDesign version.
    /// </summary>
    public class CopyJobForm : Form
    {
        /// <summary>
        /// Version and region read from the chosen job's specs; its region is reused for the copy.
        /// </summary>
        private IDApplicationVersion selectedJobVersion;
        /// <summary>
        /// True only while Load restores saved selections; JobComboBox_SelectedIndexChanged reads
        /// it to pick QuietPACancel over InvalidPADataException.
        /// </summary>
        private bool loading;

        public CopyJobForm()
        {
            // Creates every control first, so the localizer and icon steps act on a fully built
            // form.
            InitializeComponent();
            ParatextLocalizer.Ctrl(this);
            Icon = ResourceUtilities.GetIconResource("PA7");
        }

        /// <summary>
        /// Fills the lists, then restores the last project and job; returning false from the
        /// wrapper means setup threw.
        /// </summary>
        private void CopyJobForm_Load(object sender, EventArgs e)
        {
            // Any exception in the setup closes the dialog instead of leaving it half filled.
            if (!DebugUtilities.CatchEventExceptions(() =>
                {
                    // Projects are filled before the restore below, which checks
                    // ProjectComboBox.Items for the saved project.
                    FormUtilities.FillPAProjectCombo(ProjectComboBox, null);
                    // Several installs can share a release name (for example by region); each name
                    // is listed once.
                    var idVersions = new HashSet<string>();
                    // BeginUpdate and EndUpdate hold back redrawing while the list is rebuilt.
                    comboBoxIDVersion.BeginUpdate();
                    comboBoxIDVersion.Items.Clear();
                    // Names keep the order of their first appearance in the installed list.
                    foreach (var v in IDUtilities.GetAllInstalledIDVersions())
                    {
                        if (!idVersions.Contains(v.ReleaseName))
                        {
                            idVersions.Add(v.ReleaseName);
                            comboBoxIDVersion.Items.Add(v.ReleaseName);
                        }
                    }

                    comboBoxIDVersion.EndUpdate();

                    // Setting the restored selections raises the SelectedIndexChanged handlers;
                    // this flag makes them treat failures as silent cancels.
                    loading = true;
                    // The restore runs only if the saved guid resolves to a project and that
                    // project is in the combo.
                    var lastProjectGuid = HexId.FromStr(PAGlobal.AppSettings.GetSetting("Current", "LastParatextProjectGuid", ""));
                    var lastProject = lastProjectGuid == null ? null : ScrTextCollection.FindById(lastProjectGuid, null, false, false);
                    if (lastProject != null && ProjectComboBox.Items.Contains(lastProject))
                    {
                        // Selecting the project refills the job combo, so the saved job is only
                        // looked up after this line.
                        ProjectComboBox.SelectedIndex = ProjectComboBox.Items.IndexOf(lastProject);
                        var lastJob = PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", "");
                        if (JobComboBox.Items.Contains(lastJob))
                            JobComboBox.SelectedIndex = JobComboBox.Items.IndexOf(lastJob);
                    }

                    // Cleared before the button check, so later job changes report their problems
                    // normally.
                    loading = false;
                    CheckEnableImportButton();
                }))
                Close();
        }

        /// <summary>
        /// Refills the job list for the newly selected project and rechecks the Copy button.
        /// </summary>
        private void ProjectComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    // Items in the project combo are ScrText objects, so the cast gives the chosen
                    // project.
                    JobSpecificationsForm.PopulateJobComboBoxForScrText((ScrText)ProjectComboBox.SelectedItem, JobComboBox);
                    CheckEnableImportButton();
                });
        }

        private void JobComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    try
                    {
                        {
                            // Text is empty once the selection is cleared, including the
                            // SelectedIndex = -1 reset in the catch below, which raises this
                            // handler again; the early return stops that second call from reading
                            // specs.
                            var job = JobComboBox.Text;
                            if (string.IsNullOrEmpty(job))
                                return;
                            // The specs path comes from the project and job name; the version and
                            // region keys are read from the TypesettingSpecs section.
                            var iniFile = new IniFile(PathUtilities.GetJobSpecsPath((ScrText)ProjectComboBox.SelectedItem, job));
                            iniFile.Load();
                            var idVersion = iniFile.Read("TypesettingSpecs", "ppIDVersion");
                            if (string.IsNullOrEmpty(idVersion))
                            {
                                // During load a restored job without a version is dropped quietly
                                // instead of asking the user to fix it.
                                if (loading)
                                    throw new QuietPACancel($"The \"{job}\" job does not have an InDesign version selected.", "");
                                // The exception gets the English text and the localized text
                                // separately.
                                throw new InvalidPADataException(string.Format("You need to open the \"{0}\" job and choose the InDesign version before you can copy it.", job),
                                    string.Format(Localizer.Str("You need to open the \"{0}\" job and choose the InDesign version before you can copy it."), job));
                            }
                            var idRegion = iniFile.Read("TypesettingSpecs", "ppIDVersionRegion");
                            if (string.IsNullOrEmpty(idRegion))
                            {
                                if (loading)
                                    throw new QuietPACancel($"The \"{job}\" job does not have an InDesign region selected.", "");
                                throw new InvalidPADataException(string.Format("You need to open the \"{0}\" job and choose the InDesign region before you can copy it.", job),
                                    string.Format(Localizer.Str("You need to open the \"{0}\" job and choose the InDesign region before you can copy it."), job));
                            }
                            // Kept for the copy step, which takes its IDRegion even if the user
                            // picks another release.
                            selectedJobVersion = new IDApplicationVersion(idVersion, idRegion);
                            // The installed list is searched by version and region together, while
                            // the combo only shows release names.
                            if (IDUtilities.GetAllInstalledIDVersions().Contains(selectedJobVersion))
                            {
                                // The combo holds ReleaseName strings, so setting the string
                                // selects the matching entry.
                                comboBoxIDVersion.SelectedItem = selectedJobVersion.ReleaseName;
                                // Re-enabled because the previous job may have disabled the combo.
                                comboBoxIDVersion.Enabled = true;
                            }
                            else
                            {
                                // Disabling the combo also tells the copy step to pass no target
                                // version.
                                comboBoxIDVersion.Text = Localizer.Str("InDesign version not installed");
                                comboBoxIDVersion.Enabled = false;
                            }
                            // A name is proposed only while the box is empty, so a name the user typed
                            // survives later job changes.
                            if (NewJobTextBox.Text.Length <= 0)
                                NewJobTextBox.Text = GetUniqueNameForJob(job);
                        }
                    }
                    catch (PAException ex)
                    {
                        // Shows the problem to the user; the job selection is then cleared below.
                        ex.ReportToUser();
                        // Clearing the selection keeps a job that cannot be copied from enabling
                        // the Copy button.
                        JobComboBox.SelectedIndex = -1;
                    }
                    finally
                    {
                        // Also runs after the early return for an empty job, so the button state
                        // always matches the controls.
                        CheckEnableImportButton();
                    }
                });
        }

        /// <summary>
        /// Returns a job name with no existing job directory in the selected project.
        /// </summary>
        private string GetUniqueNameForJob(string job)
        {
            var project = (ScrText)ProjectComboBox.SelectedItem;
            string retval = job;
            int num = 1;

            // Probes job, job_Copy1, job_Copy2, ... until no directory exists; e.g. with "Main"
            // and "Main_Copy1" taken this returns "Main_Copy2". The original name itself is tried
            // first, but it always exists for a listed job.
            while (Directory.Exists(PathUtilities.GetJobDirectory(project, retval)))
            {
                // The suffix is added to the base name, not to the last try, so names read
                // Main_Copy2, never Main_Copy1_Copy2.
                retval = job + "_Copy" + num;
                // Checked so that an exhausted counter throws instead of wrapping to negative
                // suffixes.
                num = checked(num + 1);
            }

            // The returned name is checked only once; the copy step does not check it again here.
            return retval;
        }

        /// <summary>
        /// Copy needs a project, a job and a nonempty new name; the version combo is not part of
        /// this test.
        /// </summary>
        private void CheckEnableImportButton()
        {
            // Any nonempty text counts, including spaces only; the name is not checked for
            // uniqueness here.
            if (ProjectComboBox.SelectedIndex > -1 &&
                JobComboBox.SelectedIndex > -1 &&
                NewJobTextBox.Text.Length > 0)
            {
                CopyButton.Enabled = true;
                return;
            }

            CopyButton.Enabled = false;
        }

        /// <summary>
        /// Copies the job, records it as the last job, and confirms; any exception goes to
        /// CatchClickExceptions.
        /// </summary>
        private void CopyButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
            {
                // The dialog is hidden before the copy so it is not left on screen during the copy
                // and the success message.
                Hide();

                // Records the combo choice and the stored source version before they are combined.
                LogParameters("comboBoxIDVersion.SelectedItem", comboBoxIDVersion.SelectedItem, "selectedJobVersion", selectedJobVersion);
                // The region always comes from the source job; only the release name is chosen
                // here.
                var targetVersion = comboBoxIDVersion.Enabled
                    ? new IDApplicationVersion(comboBoxIDVersion.SelectedItem.ToString(), selectedJobVersion.IDRegion)
                    : null;

                var oldProject = (ScrText)ProjectComboBox.SelectedItem;
                Trace.TraceInformation("~~~ TargetVersion: {0}; oldProject: {1}; oldJob: {2}; newJob: {3}", targetVersion, oldProject.Name, JobComboBox.Text, NewJobTextBox.Text);
                // Receives null as the target when the installed-version check disabled the combo.
                MigrationUtilities.CopyJobWithinProject(oldProject, JobComboBox.Text, NewJobTextBox.Text, targetVersion);

                // The new job is saved as the last one, so the next dialog opens with the copy
                // selected.
                PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProject", oldProject.Settings.AnnotatedName);
                // The guid is what Load uses to find the project again; the annotated name is
                // saved alongside it.
                PAGlobal.AppSettings.SaveSetting("Current", "LastParatextProjectGuid", oldProject.Guid.Id);
                PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", NewJobTextBox.Text);

                // Shown only when the copy and the saves above returned without throwing.
                UI.TestableMessageBox("Copy Successful",
                    Localizer.Str("Copy Successful"),
                    Localizer.Str("Job Migration"),
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
            });
        }

        /// <summary>
        /// Editing the name can enable or disable Copy, because an empty name blocks it.
        /// </summary>
        private void NewJobTextBox_TextChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(CheckEnableImportButton);
        }

        /// <summary>
        /// The version choice is not part of the button test, but the check is re-run anyway.
        /// </summary>
        private void comboBoxIDVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(CheckEnableImportButton);
        }

        /// <summary>
        /// Disposes the designer container only on an explicit dispose, then lets the base form
        /// dispose the controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private IContainer components;
        internal TableLayoutPanel TableLayoutPanelMain;
        internal Label JobLabel;
        internal Label ProjectLabel;
        internal Label NewJobNameLabel;
        /// <summary>
        /// The selections in these two combos and the new-name box decide whether Copy is enabled.
        /// </summary>
        internal ComboBox ProjectComboBox;
        internal ComboBox JobComboBox;
        internal TextBox NewJobTextBox;
        internal FlowLayoutPanel FlowLayoutPanel1;
        internal Button CopyButton;
        internal Button ThisCancelButton;
        internal Label labelIDVersion;
        private TableLayoutPanel tableLayoutPanel2;
        /// <summary>
        /// Its Enabled state also tells CopyButton_Click whether to pass a target version.
        /// </summary>
        private ComboBox comboBoxIDVersion;

        /// <summary>
        /// Builds four label and control rows above a Copy and Cancel panel; Copy starts disabled,
        /// is the accept button, and returns OK; Cancel returns Cancel. Every event handler,
        /// including Load, is attached here.
        /// </summary>
        private void InitializeComponent()
        {
            this.TableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.labelIDVersion = new System.Windows.Forms.Label();
            this.JobLabel = new System.Windows.Forms.Label();
            this.ProjectLabel = new System.Windows.Forms.Label();
            this.NewJobNameLabel = new System.Windows.Forms.Label();
            this.ProjectComboBox = new System.Windows.Forms.ComboBox();
            this.JobComboBox = new System.Windows.Forms.ComboBox();
            this.NewJobTextBox = new System.Windows.Forms.TextBox();
            this.comboBoxIDVersion = new System.Windows.Forms.ComboBox();
            this.FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.CopyButton = new System.Windows.Forms.Button();
            this.ThisCancelButton = new System.Windows.Forms.Button();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.TableLayoutPanelMain.SuspendLayout();
            this.FlowLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // TableLayoutPanelMain
            // 
            this.TableLayoutPanelMain.ColumnCount = 2;
            this.TableLayoutPanelMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.36364F));
            this.TableLayoutPanelMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.63636F));
            this.TableLayoutPanelMain.Controls.Add(this.labelIDVersion, 0, 3);
            this.TableLayoutPanelMain.Controls.Add(this.JobLabel, 0, 1);
            this.TableLayoutPanelMain.Controls.Add(this.ProjectLabel, 0, 0);
            this.TableLayoutPanelMain.Controls.Add(this.NewJobNameLabel, 0, 2);
            this.TableLayoutPanelMain.Controls.Add(this.ProjectComboBox, 1, 0);
            this.TableLayoutPanelMain.Controls.Add(this.JobComboBox, 1, 1);
            this.TableLayoutPanelMain.Controls.Add(this.NewJobTextBox, 1, 2);
            this.TableLayoutPanelMain.Controls.Add(this.comboBoxIDVersion, 1, 3);
            this.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TableLayoutPanelMain.Location = new System.Drawing.Point(3, 3);
            this.TableLayoutPanelMain.Name = "TableLayoutPanelMain";
            this.TableLayoutPanelMain.RowCount = 4;
            this.TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TableLayoutPanelMain.Size = new System.Drawing.Size(245, 107);
            this.TableLayoutPanelMain.TabIndex = 2;
            // 
            // labelIDVersion
            // 
            this.labelIDVersion.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.labelIDVersion.AutoSize = true;
            this.labelIDVersion.Location = new System.Drawing.Point(5, 87);
            this.labelIDVersion.Name = "labelIDVersion";
            this.labelIDVersion.Size = new System.Drawing.Size(81, 13);
            this.labelIDVersion.TabIndex = 6;
            this.labelIDVersion.Text = "New ID Version";
            // 
            // JobLabel
            // 
            this.JobLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.JobLabel.AutoSize = true;
            this.JobLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.JobLabel.Location = new System.Drawing.Point(62, 34);
            this.JobLabel.Name = "JobLabel";
            this.JobLabel.Size = new System.Drawing.Size(24, 13);
            this.JobLabel.TabIndex = 1;
            this.JobLabel.Text = "Job";
            // 
            // ProjectLabel
            // 
            this.ProjectLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.ProjectLabel.AutoSize = true;
            this.ProjectLabel.Location = new System.Drawing.Point(46, 7);
            this.ProjectLabel.Name = "ProjectLabel";
            this.ProjectLabel.Size = new System.Drawing.Size(40, 13);
            this.ProjectLabel.TabIndex = 0;
            this.ProjectLabel.Text = "Project";
            // 
            // NewJobNameLabel
            // 
            this.NewJobNameLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.NewJobNameLabel.AutoSize = true;
            this.NewJobNameLabel.Location = new System.Drawing.Point(6, 60);
            this.NewJobNameLabel.Name = "NewJobNameLabel";
            this.NewJobNameLabel.Size = new System.Drawing.Size(80, 13);
            this.NewJobNameLabel.TabIndex = 4;
            this.NewJobNameLabel.Text = "New Job Name";
            // 
            // ProjectComboBox
            // 
            this.ProjectComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProjectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ProjectComboBox.FormattingEnabled = true;
            this.ProjectComboBox.Location = new System.Drawing.Point(92, 3);
            this.ProjectComboBox.Name = "ProjectComboBox";
            this.ProjectComboBox.Size = new System.Drawing.Size(150, 21);
            this.ProjectComboBox.TabIndex = 2;
            this.ProjectComboBox.SelectedIndexChanged += new System.EventHandler(this.ProjectComboBox_SelectedIndexChanged);
            // 
            // JobComboBox
            // 
            this.JobComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.JobComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.JobComboBox.FormattingEnabled = true;
            this.JobComboBox.Location = new System.Drawing.Point(92, 30);
            this.JobComboBox.Name = "JobComboBox";
            this.JobComboBox.Size = new System.Drawing.Size(150, 21);
            this.JobComboBox.TabIndex = 3;
            this.JobComboBox.SelectedIndexChanged += new System.EventHandler(this.JobComboBox_SelectedIndexChanged);
            // 
            // NewJobTextBox
            // 
            this.NewJobTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.NewJobTextBox.Location = new System.Drawing.Point(92, 57);
            this.NewJobTextBox.Name = "NewJobTextBox";
            this.NewJobTextBox.Size = new System.Drawing.Size(150, 20);
            this.NewJobTextBox.TabIndex = 5;
            this.NewJobTextBox.TextChanged += new System.EventHandler(this.NewJobTextBox_TextChanged);
            // 
            // comboBoxIDVersion
            // 
            this.comboBoxIDVersion.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxIDVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxIDVersion.FormattingEnabled = true;
            this.comboBoxIDVersion.Location = new System.Drawing.Point(92, 83);
            this.comboBoxIDVersion.Name = "comboBoxIDVersion";
            this.comboBoxIDVersion.Size = new System.Drawing.Size(150, 21);
            this.comboBoxIDVersion.TabIndex = 7;
            this.comboBoxIDVersion.SelectedIndexChanged += new System.EventHandler(this.comboBoxIDVersion_SelectedIndexChanged);
            // 
            // FlowLayoutPanel1
            // 
            this.FlowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel1.Controls.Add(this.CopyButton);
            this.FlowLayoutPanel1.Controls.Add(this.ThisCancelButton);
            this.FlowLayoutPanel1.Location = new System.Drawing.Point(82, 116);
            this.FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            this.FlowLayoutPanel1.Size = new System.Drawing.Size(166, 29);
            this.FlowLayoutPanel1.TabIndex = 3;
            // 
            // CopyButton
            // 
            this.CopyButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.CopyButton.Dock = System.Windows.Forms.DockStyle.Right;
            this.CopyButton.Enabled = false;
            this.CopyButton.Location = new System.Drawing.Point(3, 3);
            this.CopyButton.Name = "CopyButton";
            this.CopyButton.Size = new System.Drawing.Size(75, 23);
            this.CopyButton.TabIndex = 0;
            this.CopyButton.Text = "Copy";
            this.CopyButton.UseVisualStyleBackColor = true;
            this.CopyButton.Click += new System.EventHandler(this.CopyButton_Click);
            // 
            // ThisCancelButton
            // 
            this.ThisCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ThisCancelButton.Location = new System.Drawing.Point(84, 3);
            this.ThisCancelButton.Name = "ThisCancelButton";
            this.ThisCancelButton.Size = new System.Drawing.Size(75, 23);
            this.ThisCancelButton.TabIndex = 1;
            this.ThisCancelButton.Text = "Cancel";
            this.ThisCancelButton.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 1;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel2.Controls.Add(this.TableLayoutPanelMain, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.FlowLayoutPanel1, 0, 1);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 2;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel2.Size = new System.Drawing.Size(251, 149);
            this.tableLayoutPanel2.TabIndex = 4;
            // 
            // CopyJobForm
            // 
            this.AcceptButton = this.CopyButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.ThisCancelButton;
            this.ClientSize = new System.Drawing.Size(251, 149);
            this.Controls.Add(this.tableLayoutPanel2);
            this.Name = "CopyJobForm";
            this.Text = "Copy Job As...";
            this.Load += new System.EventHandler(this.CopyJobForm_Load);
            this.TableLayoutPanelMain.ResumeLayout(false);
            this.TableLayoutPanelMain.PerformLayout();
            this.FlowLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
