using NetLoc;

namespace PublishingAssistant.PAForms
{
    partial class MigrateJobForm : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is object)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        [System.Diagnostics.DebuggerNonUserCode()]
        private void InitializeComponent()
        {
            TableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            JobLabel = new System.Windows.Forms.Label();
            ProjectLabel = new System.Windows.Forms.Label();
            ProjectComboBox = new System.Windows.Forms.ComboBox();
            OldJobComboBox = new System.Windows.Forms.ComboBox();
            NewJobTextBox = new System.Windows.Forms.TextBox();
            IDVersionComboBox = new System.Windows.Forms.ComboBox();
            labelIDVersion = new System.Windows.Forms.Label();
            NewJobNameLabel = new System.Windows.Forms.Label();
            labelNewProject = new System.Windows.Forms.Label();
            NewProjectComboBox = new System.Windows.Forms.ComboBox();
            uiMigrateDocumentsCheckBox = new System.Windows.Forms.CheckBox();
            FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            MigrateButton = new System.Windows.Forms.Button();
            ThisCancelButton = new System.Windows.Forms.Button();
            uiTopLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            TableLayoutPanelMain.SuspendLayout();
            FlowLayoutPanel1.SuspendLayout();
            uiTopLayoutPanel.SuspendLayout();
            SuspendLayout();
            // 
            // TableLayoutPanelMain
            // 
            TableLayoutPanelMain.ColumnCount = 2;
            TableLayoutPanelMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.36364F));
            TableLayoutPanelMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.63636F));
            TableLayoutPanelMain.Controls.Add(JobLabel, 0, 1);
            TableLayoutPanelMain.Controls.Add(ProjectLabel, 0, 0);
            TableLayoutPanelMain.Controls.Add(ProjectComboBox, 1, 0);
            TableLayoutPanelMain.Controls.Add(OldJobComboBox, 1, 1);
            TableLayoutPanelMain.Controls.Add(NewJobTextBox, 1, 3);
            TableLayoutPanelMain.Controls.Add(IDVersionComboBox, 1, 4);
            TableLayoutPanelMain.Controls.Add(labelIDVersion, 0, 4);
            TableLayoutPanelMain.Controls.Add(NewJobNameLabel, 0, 3);
            TableLayoutPanelMain.Controls.Add(labelNewProject, 0, 2);
            TableLayoutPanelMain.Controls.Add(NewProjectComboBox, 1, 2);
            TableLayoutPanelMain.Controls.Add(uiMigrateDocumentsCheckBox, 1, 5);
            TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            TableLayoutPanelMain.Location = new System.Drawing.Point(3, 3);
            TableLayoutPanelMain.Name = "TableLayoutPanelMain";
            TableLayoutPanelMain.RowCount = 6;
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            TableLayoutPanelMain.Size = new System.Drawing.Size(331, 152);
            TableLayoutPanelMain.TabIndex = 2;
            // 
            // JobLabel
            // 
            JobLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            JobLabel.AutoSize = true;
            JobLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            JobLabel.Location = new System.Drawing.Point(74, 31);
            JobLabel.Name = "JobLabel";
            JobLabel.Size = new System.Drawing.Size(43, 13);
            JobLabel.TabIndex = 1;
            JobLabel.Text = "Old Job";
            // 
            // ProjectLabel
            // 
            ProjectLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            ProjectLabel.AutoSize = true;
            ProjectLabel.Location = new System.Drawing.Point(58, 6);
            ProjectLabel.Name = "ProjectLabel";
            ProjectLabel.Size = new System.Drawing.Size(59, 13);
            ProjectLabel.TabIndex = 0;
            ProjectLabel.Text = "Old Project";
            // 
            // ProjectComboBox
            // 
            ProjectComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            ProjectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            ProjectComboBox.FormattingEnabled = true;
            ProjectComboBox.Location = new System.Drawing.Point(123, 3);
            ProjectComboBox.Name = "ProjectComboBox";
            ProjectComboBox.Size = new System.Drawing.Size(205, 21);
            ProjectComboBox.TabIndex = 2;
            ProjectComboBox.SelectedIndexChanged += ProjectComboBox_SelectedIndexChanged;
            // 
            // OldJobComboBox
            // 
            OldJobComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            OldJobComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            OldJobComboBox.FormattingEnabled = true;
            OldJobComboBox.Location = new System.Drawing.Point(123, 28);
            OldJobComboBox.Name = "OldJobComboBox";
            OldJobComboBox.Size = new System.Drawing.Size(205, 21);
            OldJobComboBox.TabIndex = 3;
            OldJobComboBox.SelectedIndexChanged += JobComboBox_SelectedIndexChanged;
            // 
            // NewJobTextBox
            // 
            NewJobTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            NewJobTextBox.Location = new System.Drawing.Point(123, 78);
            NewJobTextBox.Name = "NewJobTextBox";
            NewJobTextBox.Size = new System.Drawing.Size(205, 20);
            NewJobTextBox.TabIndex = 5;
            NewJobTextBox.TextChanged += NewJobTextBox_TextChanged;
            // 
            // IDVersionComboBox
            // 
            IDVersionComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            IDVersionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            IDVersionComboBox.FormattingEnabled = true;
            IDVersionComboBox.Location = new System.Drawing.Point(123, 103);
            IDVersionComboBox.Name = "IDVersionComboBox";
            IDVersionComboBox.Size = new System.Drawing.Size(205, 21);
            IDVersionComboBox.TabIndex = 7;
            IDVersionComboBox.SelectedIndexChanged += comboBoxIDVersion_SelectedIndexChanged;
            // 
            // labelIDVersion
            // 
            labelIDVersion.Anchor = System.Windows.Forms.AnchorStyles.Right;
            labelIDVersion.AutoSize = true;
            labelIDVersion.Location = new System.Drawing.Point(36, 106);
            labelIDVersion.Name = "labelIDVersion";
            labelIDVersion.Size = new System.Drawing.Size(81, 13);
            labelIDVersion.TabIndex = 6;
            labelIDVersion.Text = "New ID Version";
            // 
            // NewJobNameLabel
            // 
            NewJobNameLabel.Anchor = System.Windows.Forms.AnchorStyles.Right;
            NewJobNameLabel.AutoSize = true;
            NewJobNameLabel.Location = new System.Drawing.Point(37, 81);
            NewJobNameLabel.Name = "NewJobNameLabel";
            NewJobNameLabel.Size = new System.Drawing.Size(80, 13);
            NewJobNameLabel.TabIndex = 4;
            NewJobNameLabel.Text = "New Job Name";
            // 
            // labelNewProject
            // 
            labelNewProject.Anchor = System.Windows.Forms.AnchorStyles.Right;
            labelNewProject.AutoSize = true;
            labelNewProject.Location = new System.Drawing.Point(52, 56);
            labelNewProject.Name = "labelNewProject";
            labelNewProject.Size = new System.Drawing.Size(65, 13);
            labelNewProject.TabIndex = 8;
            labelNewProject.Text = "New Project";
            // 
            // NewProjectComboBox
            // 
            NewProjectComboBox.Dock = System.Windows.Forms.DockStyle.Fill;
            NewProjectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            NewProjectComboBox.FormattingEnabled = true;
            NewProjectComboBox.Location = new System.Drawing.Point(123, 53);
            NewProjectComboBox.Name = "NewProjectComboBox";
            NewProjectComboBox.Size = new System.Drawing.Size(205, 21);
            NewProjectComboBox.TabIndex = 9;
            NewProjectComboBox.SelectedIndexChanged += NewProjectComboBox_SelectedIndexChanged;
            // 
            // uiMigrateDocumentsCheckBox
            // 
            uiMigrateDocumentsCheckBox.AutoSize = true;
            uiMigrateDocumentsCheckBox.Location = new System.Drawing.Point(123, 130);
            uiMigrateDocumentsCheckBox.Margin = new System.Windows.Forms.Padding(3, 5, 3, 3);
            uiMigrateDocumentsCheckBox.Name = "uiMigrateDocumentsCheckBox";
            uiMigrateDocumentsCheckBox.Size = new System.Drawing.Size(171, 17);
            uiMigrateDocumentsCheckBox.TabIndex = 10;
            uiMigrateDocumentsCheckBox.Text = "Migrate Documents (very slow)";
            uiMigrateDocumentsCheckBox.UseVisualStyleBackColor = true;
            // 
            // FlowLayoutPanel1
            // 
            FlowLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            FlowLayoutPanel1.Controls.Add(MigrateButton);
            FlowLayoutPanel1.Controls.Add(ThisCancelButton);
            FlowLayoutPanel1.Location = new System.Drawing.Point(168, 161);
            FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            FlowLayoutPanel1.Size = new System.Drawing.Size(166, 29);
            FlowLayoutPanel1.TabIndex = 3;
            // 
            // MigrateButton
            // 
            MigrateButton.Dock = System.Windows.Forms.DockStyle.Right;
            MigrateButton.Enabled = false;
            MigrateButton.Location = new System.Drawing.Point(3, 3);
            MigrateButton.Name = "MigrateButton";
            MigrateButton.Size = new System.Drawing.Size(75, 23);
            MigrateButton.TabIndex = 0;
            MigrateButton.Text = "Migrate";
            MigrateButton.UseVisualStyleBackColor = true;
            MigrateButton.Click += MigrateButton_Click;
            // 
            // ThisCancelButton
            // 
            ThisCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            ThisCancelButton.Location = new System.Drawing.Point(84, 3);
            ThisCancelButton.Name = "ThisCancelButton";
            ThisCancelButton.Size = new System.Drawing.Size(75, 23);
            ThisCancelButton.TabIndex = 1;
            ThisCancelButton.Text = "Cancel";
            ThisCancelButton.UseVisualStyleBackColor = true;
            ThisCancelButton.Click += CloseButton_Click;
            // 
            // uiTopLayoutPanel
            // 
            uiTopLayoutPanel.ColumnCount = 1;
            uiTopLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiTopLayoutPanel.Controls.Add(TableLayoutPanelMain, 0, 0);
            uiTopLayoutPanel.Controls.Add(FlowLayoutPanel1, 0, 1);
            uiTopLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            uiTopLayoutPanel.Location = new System.Drawing.Point(0, 0);
            uiTopLayoutPanel.Name = "uiTopLayoutPanel";
            uiTopLayoutPanel.RowCount = 2;
            uiTopLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiTopLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiTopLayoutPanel.Size = new System.Drawing.Size(337, 195);
            uiTopLayoutPanel.TabIndex = 4;
            // 
            // MigrateJobForm
            // 
            AcceptButton = MigrateButton;
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            CancelButton = ThisCancelButton;
            ClientSize = new System.Drawing.Size(337, 195);
            Controls.Add(uiTopLayoutPanel);
            Name = "MigrateJobForm";
            Text = "Migrate Job";
            Load += MigrateJobForm_Load;
            TableLayoutPanelMain.ResumeLayout(false);
            TableLayoutPanelMain.PerformLayout();
            FlowLayoutPanel1.ResumeLayout(false);
            uiTopLayoutPanel.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal System.Windows.Forms.TableLayoutPanel TableLayoutPanelMain;
        internal System.Windows.Forms.Label JobLabel;
        internal System.Windows.Forms.Label ProjectLabel;
        internal System.Windows.Forms.Label NewJobNameLabel;
        internal System.Windows.Forms.ComboBox ProjectComboBox;
        internal System.Windows.Forms.ComboBox OldJobComboBox;
        internal System.Windows.Forms.TextBox NewJobTextBox;
        internal System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
        internal System.Windows.Forms.Button MigrateButton;
        internal System.Windows.Forms.Button ThisCancelButton;
        internal System.Windows.Forms.Label labelIDVersion;
        private System.Windows.Forms.TableLayoutPanel uiTopLayoutPanel;
        private System.Windows.Forms.ComboBox IDVersionComboBox;
        private System.Windows.Forms.Label labelNewProject;
        private System.Windows.Forms.ComboBox NewProjectComboBox;
        private System.Windows.Forms.CheckBox uiMigrateDocumentsCheckBox;
    }
}
