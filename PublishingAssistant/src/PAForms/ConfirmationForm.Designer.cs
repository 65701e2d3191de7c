namespace PublishingAssistant.PAForms
{
	partial class ConfirmationForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.CheckBoxDoNotShowAgain = new System.Windows.Forms.CheckBox();
			this.GroupBoxOptions = new System.Windows.Forms.GroupBox();
			this.CheckBoxDoNotStopForWarnings = new System.Windows.Forms.CheckBox();
			this.CheckBoxJustCreateTaggedTextFiles = new System.Windows.Forms.CheckBox();
			this.CheckBoxDoNotStopOnError = new System.Windows.Forms.CheckBox();
			this.CheckBoxAdjAllPages = new System.Windows.Forms.CheckBox();
			this.GroupBoxValues = new System.Windows.Forms.GroupBox();
			this.ButtonViewBooksToProcess = new System.Windows.Forms.Button();
			this.TextBoxBooksToProcess = new System.Windows.Forms.TextBox();
			this.LabelBooksToProcess = new System.Windows.Forms.Label();
			this.TextBoxTypesettingJob = new System.Windows.Forms.TextBox();
			this.LabelTypesettingJob = new System.Windows.Forms.Label();
			this.TextBoxPtwProject = new System.Windows.Forms.TextBox();
			this.LabelPtwProject = new System.Windows.Forms.Label();
			this.GroupBoxWarnings = new System.Windows.Forms.GroupBox();
			this.ListBoxWarnings = new System.Windows.Forms.ListBox();
			this.ButtonCancel = new System.Windows.Forms.Button();
			this.ButtonContinue = new System.Windows.Forms.Button();
			this.GroupBoxOptions.SuspendLayout();
			this.GroupBoxValues.SuspendLayout();
			this.GroupBoxWarnings.SuspendLayout();
			this.SuspendLayout();
			// 
			// CheckBoxDoNotShowAgain
			// 
			this.CheckBoxDoNotShowAgain.AutoSize = true;
			this.CheckBoxDoNotShowAgain.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CheckBoxDoNotShowAgain.Location = new System.Drawing.Point(364, 492);
			this.CheckBoxDoNotShowAgain.Name = "CheckBoxDoNotShowAgain";
			this.CheckBoxDoNotShowAgain.Size = new System.Drawing.Size(134, 17);
			this.CheckBoxDoNotShowAgain.TabIndex = 28;
			this.CheckBoxDoNotShowAgain.Text = "Do not show this again";
			this.CheckBoxDoNotShowAgain.UseVisualStyleBackColor = true;
			this.CheckBoxDoNotShowAgain.Visible = false;
			// 
			// GroupBoxOptions
			// 
			this.GroupBoxOptions.Controls.Add(this.CheckBoxDoNotStopForWarnings);
			this.GroupBoxOptions.Controls.Add(this.CheckBoxJustCreateTaggedTextFiles);
			this.GroupBoxOptions.Controls.Add(this.CheckBoxDoNotStopOnError);
			this.GroupBoxOptions.Controls.Add(this.CheckBoxAdjAllPages);
			this.GroupBoxOptions.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBoxOptions.Location = new System.Drawing.Point(14, 347);
			this.GroupBoxOptions.Name = "GroupBoxOptions";
			this.GroupBoxOptions.Size = new System.Drawing.Size(675, 134);
			this.GroupBoxOptions.TabIndex = 27;
			this.GroupBoxOptions.TabStop = false;
			this.GroupBoxOptions.Text = "Options";
			// 
			// CheckBoxDoNotStopForWarnings
			// 
			this.CheckBoxDoNotStopForWarnings.AutoSize = true;
			this.CheckBoxDoNotStopForWarnings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CheckBoxDoNotStopForWarnings.Location = new System.Drawing.Point(30, 74);
			this.CheckBoxDoNotStopForWarnings.Name = "CheckBoxDoNotStopForWarnings";
			this.CheckBoxDoNotStopForWarnings.Size = new System.Drawing.Size(364, 17);
			this.CheckBoxDoNotStopForWarnings.TabIndex = 15;
			this.CheckBoxDoNotStopForWarnings.Text = "Do not stop to show warnings generated when creating tagged text files";
			this.CheckBoxDoNotStopForWarnings.UseVisualStyleBackColor = true;
			// 
			// CheckBoxJustCreateTaggedTextFiles
			// 
			this.CheckBoxJustCreateTaggedTextFiles.AutoSize = true;
			this.CheckBoxJustCreateTaggedTextFiles.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CheckBoxJustCreateTaggedTextFiles.Location = new System.Drawing.Point(30, 97);
			this.CheckBoxJustCreateTaggedTextFiles.Name = "CheckBoxJustCreateTaggedTextFiles";
			this.CheckBoxJustCreateTaggedTextFiles.Size = new System.Drawing.Size(436, 17);
			this.CheckBoxJustCreateTaggedTextFiles.TabIndex = 14;
			this.CheckBoxJustCreateTaggedTextFiles.Text = "Just create InDesign tagged text files - useful when creating Diglot Secondary Te" +
    "xt files";
			this.CheckBoxJustCreateTaggedTextFiles.UseVisualStyleBackColor = true;
			this.CheckBoxJustCreateTaggedTextFiles.CheckedChanged += new System.EventHandler(this.CheckBoxJustCreateTaggedTextFiles_CheckedChanged);
			// 
			// CheckBoxDoNotStopOnError
			// 
			this.CheckBoxDoNotStopOnError.AutoSize = true;
			this.CheckBoxDoNotStopOnError.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CheckBoxDoNotStopOnError.Location = new System.Drawing.Point(30, 51);
			this.CheckBoxDoNotStopOnError.Name = "CheckBoxDoNotStopOnError";
			this.CheckBoxDoNotStopOnError.Size = new System.Drawing.Size(254, 17);
			this.CheckBoxDoNotStopOnError.TabIndex = 13;
			this.CheckBoxDoNotStopOnError.Text = "Do not stop if validate fails while adjusting pages";
			this.CheckBoxDoNotStopOnError.UseVisualStyleBackColor = true;
			// 
			// CheckBoxAdjAllPages
			// 
			this.CheckBoxAdjAllPages.AutoSize = true;
			this.CheckBoxAdjAllPages.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CheckBoxAdjAllPages.Location = new System.Drawing.Point(30, 28);
			this.CheckBoxAdjAllPages.Name = "CheckBoxAdjAllPages";
			this.CheckBoxAdjAllPages.Size = new System.Drawing.Size(219, 17);
			this.CheckBoxAdjAllPages.TabIndex = 12;
			this.CheckBoxAdjAllPages.Text = "&Adjust all pages after creating each book";
			this.CheckBoxAdjAllPages.UseVisualStyleBackColor = true;
			// 
			// GroupBoxValues
			// 
			this.GroupBoxValues.Controls.Add(this.ButtonViewBooksToProcess);
			this.GroupBoxValues.Controls.Add(this.TextBoxBooksToProcess);
			this.GroupBoxValues.Controls.Add(this.LabelBooksToProcess);
			this.GroupBoxValues.Controls.Add(this.TextBoxTypesettingJob);
			this.GroupBoxValues.Controls.Add(this.LabelTypesettingJob);
			this.GroupBoxValues.Controls.Add(this.TextBoxPtwProject);
			this.GroupBoxValues.Controls.Add(this.LabelPtwProject);
			this.GroupBoxValues.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBoxValues.Location = new System.Drawing.Point(13, 17);
			this.GroupBoxValues.Name = "GroupBoxValues";
			this.GroupBoxValues.Size = new System.Drawing.Size(675, 119);
			this.GroupBoxValues.TabIndex = 26;
			this.GroupBoxValues.TabStop = false;
			this.GroupBoxValues.Text = "Values";
			// 
			// ButtonViewBooksToProcess
			// 
			this.ButtonViewBooksToProcess.BackColor = System.Drawing.SystemColors.Control;
			this.ButtonViewBooksToProcess.Cursor = System.Windows.Forms.Cursors.Default;
			this.ButtonViewBooksToProcess.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ButtonViewBooksToProcess.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ButtonViewBooksToProcess.Location = new System.Drawing.Point(548, 77);
			this.ButtonViewBooksToProcess.Margin = new System.Windows.Forms.Padding(2);
			this.ButtonViewBooksToProcess.Name = "ButtonViewBooksToProcess";
			this.ButtonViewBooksToProcess.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ButtonViewBooksToProcess.Size = new System.Drawing.Size(114, 23);
			this.ButtonViewBooksToProcess.TabIndex = 11;
			this.ButtonViewBooksToProcess.Text = "View List";
			this.ButtonViewBooksToProcess.UseVisualStyleBackColor = false;
			this.ButtonViewBooksToProcess.Click += new System.EventHandler(this.ButtonViewBooksToProcess_Click);
			// 
			// TextBoxBooksToProcess
			// 
			this.TextBoxBooksToProcess.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.TextBoxBooksToProcess.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.TextBoxBooksToProcess.Location = new System.Drawing.Point(169, 80);
			this.TextBoxBooksToProcess.Name = "TextBoxBooksToProcess";
			this.TextBoxBooksToProcess.Size = new System.Drawing.Size(374, 20);
			this.TextBoxBooksToProcess.TabIndex = 7;
			// 
			// LabelBooksToProcess
			// 
			this.LabelBooksToProcess.AutoSize = true;
			this.LabelBooksToProcess.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.LabelBooksToProcess.Location = new System.Drawing.Point(27, 83);
			this.LabelBooksToProcess.Name = "LabelBooksToProcess";
			this.LabelBooksToProcess.Size = new System.Drawing.Size(92, 13);
			this.LabelBooksToProcess.TabIndex = 6;
			this.LabelBooksToProcess.Text = "Books to process:";
			// 
			// TextBoxTypesettingJob
			// 
			this.TextBoxTypesettingJob.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.TextBoxTypesettingJob.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.TextBoxTypesettingJob.Location = new System.Drawing.Point(169, 54);
			this.TextBoxTypesettingJob.Name = "TextBoxTypesettingJob";
			this.TextBoxTypesettingJob.Size = new System.Drawing.Size(494, 20);
			this.TextBoxTypesettingJob.TabIndex = 5;
			// 
			// LabelTypesettingJob
			// 
			this.LabelTypesettingJob.AutoSize = true;
			this.LabelTypesettingJob.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.LabelTypesettingJob.Location = new System.Drawing.Point(27, 57);
			this.LabelTypesettingJob.Name = "LabelTypesettingJob";
			this.LabelTypesettingJob.Size = new System.Drawing.Size(85, 13);
			this.LabelTypesettingJob.TabIndex = 4;
			this.LabelTypesettingJob.Text = "Typesetting Job:";
			// 
			// TextBoxPtwProject
			// 
			this.TextBoxPtwProject.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.TextBoxPtwProject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.TextBoxPtwProject.Location = new System.Drawing.Point(169, 28);
			this.TextBoxPtwProject.Name = "TextBoxPtwProject";
			this.TextBoxPtwProject.Size = new System.Drawing.Size(494, 20);
			this.TextBoxPtwProject.TabIndex = 3;
			// 
			// LabelPtwProject
			// 
			this.LabelPtwProject.AutoSize = true;
			this.LabelPtwProject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.LabelPtwProject.Location = new System.Drawing.Point(27, 31);
			this.LabelPtwProject.Name = "LabelPtwProject";
			this.LabelPtwProject.Size = new System.Drawing.Size(85, 13);
			this.LabelPtwProject.TabIndex = 2;
			this.LabelPtwProject.Text = "Paratext Project:";
			// 
			// GroupBoxWarnings
			// 
			this.GroupBoxWarnings.Controls.Add(this.ListBoxWarnings);
			this.GroupBoxWarnings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBoxWarnings.ForeColor = System.Drawing.Color.Red;
			this.GroupBoxWarnings.Location = new System.Drawing.Point(14, 142);
			this.GroupBoxWarnings.Name = "GroupBoxWarnings";
			this.GroupBoxWarnings.Size = new System.Drawing.Size(675, 198);
			this.GroupBoxWarnings.TabIndex = 25;
			this.GroupBoxWarnings.TabStop = false;
			this.GroupBoxWarnings.Text = "Warning!";
			// 
			// ListBoxWarnings
			// 
			this.ListBoxWarnings.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.ListBoxWarnings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ListBoxWarnings.FormattingEnabled = true;
			this.ListBoxWarnings.HorizontalScrollbar = true;
			this.ListBoxWarnings.Location = new System.Drawing.Point(18, 19);
			this.ListBoxWarnings.Name = "ListBoxWarnings";
			this.ListBoxWarnings.Size = new System.Drawing.Size(644, 160);
			this.ListBoxWarnings.TabIndex = 0;
			// 
			// ButtonCancel
			// 
			this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.ButtonCancel.Location = new System.Drawing.Point(609, 488);
			this.ButtonCancel.Margin = new System.Windows.Forms.Padding(3, 3, 3, 5);
			this.ButtonCancel.Name = "ButtonCancel";
			this.ButtonCancel.Size = new System.Drawing.Size(80, 23);
			this.ButtonCancel.TabIndex = 24;
			this.ButtonCancel.Text = "Cancel";
			this.ButtonCancel.UseVisualStyleBackColor = true;
			// 
			// ButtonContinue
			// 
			this.ButtonContinue.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.ButtonContinue.Location = new System.Drawing.Point(519, 488);
			this.ButtonContinue.Name = "ButtonContinue";
			this.ButtonContinue.Size = new System.Drawing.Size(80, 23);
			this.ButtonContinue.TabIndex = 23;
			this.ButtonContinue.Text = "Continue";
			this.ButtonContinue.UseVisualStyleBackColor = true;
			this.ButtonContinue.Click += new System.EventHandler(this.ButtonContinue_Click);
			// 
			// ConfirmationForm
			// 
			this.AcceptButton = this.ButtonContinue;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.ButtonCancel;
			this.ClientSize = new System.Drawing.Size(702, 529);
			this.Controls.Add(this.CheckBoxDoNotShowAgain);
			this.Controls.Add(this.GroupBoxOptions);
			this.Controls.Add(this.GroupBoxValues);
			this.Controls.Add(this.GroupBoxWarnings);
			this.Controls.Add(this.ButtonCancel);
			this.Controls.Add(this.ButtonContinue);
			this.Name = "ConfirmationForm";
			this.Text = "Replace at run time";
			this.Shown += new System.EventHandler(this.ConfirmationForm_Shown);
			this.GroupBoxOptions.ResumeLayout(false);
			this.GroupBoxOptions.PerformLayout();
			this.GroupBoxValues.ResumeLayout(false);
			this.GroupBoxValues.PerformLayout();
			this.GroupBoxWarnings.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		internal System.Windows.Forms.CheckBox CheckBoxDoNotShowAgain;
		internal System.Windows.Forms.GroupBox GroupBoxOptions;
		internal System.Windows.Forms.CheckBox CheckBoxDoNotStopForWarnings;
		internal System.Windows.Forms.CheckBox CheckBoxJustCreateTaggedTextFiles;
		internal System.Windows.Forms.CheckBox CheckBoxDoNotStopOnError;
		internal System.Windows.Forms.CheckBox CheckBoxAdjAllPages;
		internal System.Windows.Forms.GroupBox GroupBoxValues;
		public System.Windows.Forms.Button ButtonViewBooksToProcess;
		internal System.Windows.Forms.TextBox TextBoxBooksToProcess;
		internal System.Windows.Forms.Label LabelBooksToProcess;
		internal System.Windows.Forms.TextBox TextBoxTypesettingJob;
		internal System.Windows.Forms.Label LabelTypesettingJob;
		internal System.Windows.Forms.TextBox TextBoxPtwProject;
		internal System.Windows.Forms.Label LabelPtwProject;
		internal System.Windows.Forms.GroupBox GroupBoxWarnings;
		internal System.Windows.Forms.ListBox ListBoxWarnings;
		internal System.Windows.Forms.Button ButtonCancel;
		internal System.Windows.Forms.Button ButtonContinue;
	}
}
