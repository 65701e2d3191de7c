namespace PublishingAssistant
{
	partial class CopyJobForm
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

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
			this.ThisCancelButton.Click += new System.EventHandler(this.CloseButton_Click);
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

		#endregion

		internal System.Windows.Forms.TableLayoutPanel TableLayoutPanelMain;
		internal System.Windows.Forms.Label JobLabel;
		internal System.Windows.Forms.Label ProjectLabel;
		internal System.Windows.Forms.Label NewJobNameLabel;
		internal System.Windows.Forms.ComboBox ProjectComboBox;
		internal System.Windows.Forms.ComboBox JobComboBox;
		internal System.Windows.Forms.TextBox NewJobTextBox;
		internal System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
		internal System.Windows.Forms.Button CopyButton;
		internal System.Windows.Forms.Button ThisCancelButton;
		internal System.Windows.Forms.Label labelIDVersion;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private System.Windows.Forms.ComboBox comboBoxIDVersion;
	}
}
