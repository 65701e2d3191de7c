namespace PublishingAssistant.PAForms
{
	partial class CreateTemplateForm : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components = null;
		internal System.Windows.Forms.Button ButtonCancel;
		internal System.Windows.Forms.Button ButtonContinue;
		internal System.Windows.Forms.TextBox TextBoxTemplateName;
		internal System.Windows.Forms.ListBox ListBoxTemplateFiles;
		internal System.Windows.Forms.TextBox TextBoxTemplateSampleImageFile;
		internal System.Windows.Forms.GroupBox GroupBoxTemplateSampleImageFile;
		internal System.Windows.Forms.Button Browse;
		internal System.Windows.Forms.CheckBox CheckBoxUseCurrent;
		internal System.Windows.Forms.GroupBox GroupBoxTemplateType;
		internal System.Windows.Forms.RadioButton RadioButtonTemplateBundle;
		internal System.Windows.Forms.RadioButton RadioButtonTemplate;
		internal System.Windows.Forms.Label LabelExistingTemplates;
		internal System.Windows.Forms.Label LabelTemplate;
		internal System.Windows.Forms.CheckBox uiAllPeripheralsCheckBox;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
				components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.ButtonCancel = new System.Windows.Forms.Button();
			this.ButtonContinue = new System.Windows.Forms.Button();
			this.TextBoxTemplateName = new System.Windows.Forms.TextBox();
			this.ListBoxTemplateFiles = new System.Windows.Forms.ListBox();
			this.TextBoxTemplateSampleImageFile = new System.Windows.Forms.TextBox();
			this.GroupBoxTemplateSampleImageFile = new System.Windows.Forms.GroupBox();
			this.Browse = new System.Windows.Forms.Button();
			this.CheckBoxUseCurrent = new System.Windows.Forms.CheckBox();
			this.GroupBoxTemplateType = new System.Windows.Forms.GroupBox();
			this.RadioButtonTemplateBundle = new System.Windows.Forms.RadioButton();
			this.RadioButtonTemplate = new System.Windows.Forms.RadioButton();
			this.LabelExistingTemplates = new System.Windows.Forms.Label();
			this.LabelTemplate = new System.Windows.Forms.Label();
			this.uiAllPeripheralsCheckBox = new System.Windows.Forms.CheckBox();
			this.GroupBoxTemplateSampleImageFile.SuspendLayout();
			this.GroupBoxTemplateType.SuspendLayout();
			this.SuspendLayout();
			// 
			// ButtonCancel
			// 
			this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.ButtonCancel.Location = new System.Drawing.Point(391, 428);
			this.ButtonCancel.Name = "ButtonCancel";
			this.ButtonCancel.Size = new System.Drawing.Size(80, 23);
			this.ButtonCancel.TabIndex = 16;
			this.ButtonCancel.Text = "Cancel";
			this.ButtonCancel.UseVisualStyleBackColor = true;
			this.ButtonCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
			// 
			// ButtonContinue
			// 
			this.ButtonContinue.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.ButtonContinue.Location = new System.Drawing.Point(296, 428);
			this.ButtonContinue.Name = "ButtonContinue";
			this.ButtonContinue.Size = new System.Drawing.Size(80, 23);
			this.ButtonContinue.TabIndex = 15;
			this.ButtonContinue.Text = "Continue";
			this.ButtonContinue.UseVisualStyleBackColor = true;
			this.ButtonContinue.Click += new System.EventHandler(this.ButtonContinue_Click);
			// 
			// TextBoxTemplateName
			// 
			this.TextBoxTemplateName.Location = new System.Drawing.Point(85, 201);
			this.TextBoxTemplateName.Name = "TextBoxTemplateName";
			this.TextBoxTemplateName.Size = new System.Drawing.Size(386, 20);
			this.TextBoxTemplateName.TabIndex = 13;
			this.TextBoxTemplateName.TextChanged += new System.EventHandler(this.TextBoxTemplateName_TextChanged);
			// 
			// ListBoxTemplateFiles
			// 
			this.ListBoxTemplateFiles.FormattingEnabled = true;
			this.ListBoxTemplateFiles.Location = new System.Drawing.Point(14, 22);
			this.ListBoxTemplateFiles.Name = "ListBoxTemplateFiles";
			this.ListBoxTemplateFiles.Size = new System.Drawing.Size(457, 173);
			this.ListBoxTemplateFiles.TabIndex = 12;
			this.ListBoxTemplateFiles.SelectedIndexChanged += new System.EventHandler(this.ListBoxTemplateFiles_SelectedIndexChanged);
			// 
			// TextBoxTemplateSampleImageFile
			// 
			this.TextBoxTemplateSampleImageFile.Location = new System.Drawing.Point(13, 19);
			this.TextBoxTemplateSampleImageFile.Name = "TextBoxTemplateSampleImageFile";
			this.TextBoxTemplateSampleImageFile.ReadOnly = true;
			this.TextBoxTemplateSampleImageFile.Size = new System.Drawing.Size(349, 20);
			this.TextBoxTemplateSampleImageFile.TabIndex = 6;
			// 
			// GroupBoxTemplateSampleImageFile
			// 
			this.GroupBoxTemplateSampleImageFile.Controls.Add(this.Browse);
			this.GroupBoxTemplateSampleImageFile.Controls.Add(this.TextBoxTemplateSampleImageFile);
			this.GroupBoxTemplateSampleImageFile.Location = new System.Drawing.Point(14, 358);
			this.GroupBoxTemplateSampleImageFile.Name = "GroupBoxTemplateSampleImageFile";
			this.GroupBoxTemplateSampleImageFile.Size = new System.Drawing.Size(457, 55);
			this.GroupBoxTemplateSampleImageFile.TabIndex = 18;
			this.GroupBoxTemplateSampleImageFile.TabStop = false;
			this.GroupBoxTemplateSampleImageFile.Text = "Template Sample Image File";
			// 
			// Browse
			// 
			this.Browse.Location = new System.Drawing.Point(368, 17);
			this.Browse.Name = "Browse";
			this.Browse.Size = new System.Drawing.Size(80, 23);
			this.Browse.TabIndex = 7;
			this.Browse.Text = "Browse";
			this.Browse.UseVisualStyleBackColor = true;
			this.Browse.Click += new System.EventHandler(this.Browse_Click);
			// 
			// CheckBoxUseCurrent
			// 
			this.CheckBoxUseCurrent.AutoSize = true;
			this.CheckBoxUseCurrent.Checked = true;
			this.CheckBoxUseCurrent.CheckState = System.Windows.Forms.CheckState.Checked;
			this.CheckBoxUseCurrent.Location = new System.Drawing.Point(14, 298);
			this.CheckBoxUseCurrent.Name = "CheckBoxUseCurrent";
			this.CheckBoxUseCurrent.Size = new System.Drawing.Size(278, 17);
			this.CheckBoxUseCurrent.TabIndex = 17;
			this.CheckBoxUseCurrent.Text = "Include this job's exported InDesign styles (current.txt)";
			this.CheckBoxUseCurrent.UseVisualStyleBackColor = true;
			// 
			// GroupBoxTemplateType
			// 
			this.GroupBoxTemplateType.Controls.Add(this.RadioButtonTemplateBundle);
			this.GroupBoxTemplateType.Controls.Add(this.RadioButtonTemplate);
			this.GroupBoxTemplateType.Location = new System.Drawing.Point(15, 228);
			this.GroupBoxTemplateType.Name = "GroupBoxTemplateType";
			this.GroupBoxTemplateType.Size = new System.Drawing.Size(456, 58);
			this.GroupBoxTemplateType.TabIndex = 21;
			this.GroupBoxTemplateType.TabStop = false;
			// 
			// RadioButtonTemplateBundle
			// 
			this.RadioButtonTemplateBundle.AutoSize = true;
			this.RadioButtonTemplateBundle.Location = new System.Drawing.Point(18, 35);
			this.RadioButtonTemplateBundle.Name = "RadioButtonTemplateBundle";
			this.RadioButtonTemplateBundle.Size = new System.Drawing.Size(367, 17);
			this.RadioButtonTemplateBundle.TabIndex = 1;
			this.RadioButtonTemplateBundle.Text = "Create Template Bundle [.tb]  (Includes object styles and supporting files)";
			this.RadioButtonTemplateBundle.UseVisualStyleBackColor = true;
			// 
			// RadioButtonTemplate
			// 
			this.RadioButtonTemplate.AutoSize = true;
			this.RadioButtonTemplate.Checked = true;
			this.RadioButtonTemplate.Location = new System.Drawing.Point(18, 12);
			this.RadioButtonTemplate.Name = "RadioButtonTemplate";
			this.RadioButtonTemplate.Size = new System.Drawing.Size(195, 17);
			this.RadioButtonTemplate.TabIndex = 0;
			this.RadioButtonTemplate.TabStop = true;
			this.RadioButtonTemplate.Text = "Create Simple Styles Template [.isty]";
			this.RadioButtonTemplate.UseVisualStyleBackColor = true;
			this.RadioButtonTemplate.CheckedChanged += new System.EventHandler(this.RadioButtonTemplate_CheckedChanged);
			// 
			// LabelExistingTemplates
			// 
			this.LabelExistingTemplates.AutoSize = true;
			this.LabelExistingTemplates.Location = new System.Drawing.Point(14, 6);
			this.LabelExistingTemplates.Name = "LabelExistingTemplates";
			this.LabelExistingTemplates.Size = new System.Drawing.Size(95, 13);
			this.LabelExistingTemplates.TabIndex = 20;
			this.LabelExistingTemplates.Text = "Existing Templates";
			// 
			// LabelTemplate
			// 
			this.LabelTemplate.AutoSize = true;
			this.LabelTemplate.Location = new System.Drawing.Point(12, 204);
			this.LabelTemplate.Name = "LabelTemplate";
			this.LabelTemplate.Size = new System.Drawing.Size(54, 13);
			this.LabelTemplate.TabIndex = 19;
			this.LabelTemplate.Text = "Template:";
			// 
			// uiAllPeripheralsCheckBox
			// 
			this.uiAllPeripheralsCheckBox.AutoSize = true;
			this.uiAllPeripheralsCheckBox.Location = new System.Drawing.Point(15, 321);
			this.uiAllPeripheralsCheckBox.Name = "uiAllPeripheralsCheckBox";
			this.uiAllPeripheralsCheckBox.Size = new System.Drawing.Size(128, 17);
			this.uiAllPeripheralsCheckBox.TabIndex = 22;
			this.uiAllPeripheralsCheckBox.Text = "Include all peripherals";
			this.uiAllPeripheralsCheckBox.UseVisualStyleBackColor = true;
			// 
			// CreateTemplateForm
			// 
			this.AcceptButton = this.ButtonContinue;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.ButtonCancel;
			this.ClientSize = new System.Drawing.Size(479, 467);
			this.Controls.Add(this.uiAllPeripheralsCheckBox);
			this.Controls.Add(this.ButtonCancel);
			this.Controls.Add(this.ButtonContinue);
			this.Controls.Add(this.TextBoxTemplateName);
			this.Controls.Add(this.ListBoxTemplateFiles);
			this.Controls.Add(this.GroupBoxTemplateSampleImageFile);
			this.Controls.Add(this.CheckBoxUseCurrent);
			this.Controls.Add(this.GroupBoxTemplateType);
			this.Controls.Add(this.LabelExistingTemplates);
			this.Controls.Add(this.LabelTemplate);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Name = "CreateTemplateForm";
			this.Text = "Create Template";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CreateTemplateForm_FormClosing);
			this.Load += new System.EventHandler(this.CreateTemplateForm_Load);
			this.Shown += new System.EventHandler(this.CreateTemplateForm_Shown);
			this.GroupBoxTemplateSampleImageFile.ResumeLayout(false);
			this.GroupBoxTemplateSampleImageFile.PerformLayout();
			this.GroupBoxTemplateType.ResumeLayout(false);
			this.GroupBoxTemplateType.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
