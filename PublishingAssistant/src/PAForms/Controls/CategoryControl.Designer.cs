namespace PublishingAssistant.PAForms.Controls
{
	partial class CategoryControl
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

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.uiCategorySpecificStylesCheckBox = new System.Windows.Forms.CheckBox();
			this.uiCategoryNameTextBox = new System.Windows.Forms.TextBox();
			this.uiSelectImageButton = new System.Windows.Forms.Button();
			this.uiImagePlacementTypeComboBox = new System.Windows.Forms.ComboBox();
			this.ToolTipControl = new System.Windows.Forms.ToolTip(this.components);
			this.uiUseCategorySettingsCheckBox = new System.Windows.Forms.CheckBox();
			this.SuspendLayout();
			// 
			// uiCategorySpecificStylesCheckBox
			// 
			this.uiCategorySpecificStylesCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.uiCategorySpecificStylesCheckBox.Location = new System.Drawing.Point(207, 1);
			this.uiCategorySpecificStylesCheckBox.Name = "uiCategorySpecificStylesCheckBox";
			this.uiCategorySpecificStylesCheckBox.Size = new System.Drawing.Size(185, 20);
			this.uiCategorySpecificStylesCheckBox.TabIndex = 8;
			this.uiCategorySpecificStylesCheckBox.Text = "Use Category Specific Styles";
			this.uiCategorySpecificStylesCheckBox.UseVisualStyleBackColor = true;
			this.uiCategorySpecificStylesCheckBox.CheckedChanged += new System.EventHandler(this.CheckBoxCatStyles_CheckedChanged);
			// 
			// uiCategoryNameTextBox
			// 
			this.uiCategoryNameTextBox.Location = new System.Drawing.Point(20, 1);
			this.uiCategoryNameTextBox.Name = "uiCategoryNameTextBox";
			this.uiCategoryNameTextBox.ReadOnly = true;
			this.uiCategoryNameTextBox.Size = new System.Drawing.Size(182, 20);
			this.uiCategoryNameTextBox.TabIndex = 7;
			// 
			// uiSelectImageButton
			// 
			this.uiSelectImageButton.Location = new System.Drawing.Point(517, 0);
			this.uiSelectImageButton.Name = "uiSelectImageButton";
			this.uiSelectImageButton.Size = new System.Drawing.Size(419, 21);
			this.uiSelectImageButton.TabIndex = 10;
			this.uiSelectImageButton.Text = "Click to Select Image";
			this.uiSelectImageButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.uiSelectImageButton.UseVisualStyleBackColor = true;
			this.uiSelectImageButton.Click += new System.EventHandler(this.ButtonCatImageFile_Click);
			// 
			// uiImagePlacementTypeComboBox
			// 
			this.uiImagePlacementTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiImagePlacementTypeComboBox.FormattingEnabled = true;
			this.uiImagePlacementTypeComboBox.Location = new System.Drawing.Point(390, 0);
			this.uiImagePlacementTypeComboBox.Name = "uiImagePlacementTypeComboBox";
			this.uiImagePlacementTypeComboBox.Size = new System.Drawing.Size(121, 21);
			this.uiImagePlacementTypeComboBox.TabIndex = 9;
			this.uiImagePlacementTypeComboBox.SelectedIndexChanged += new System.EventHandler(this.ComboCatType_SelectedIndexChanged);
			// 
			// ToolTipControl
			// 
			this.ToolTipControl.ShowAlways = true;
			// 
			// uiUseCategorySettingsCheckBox
			// 
			this.uiUseCategorySettingsCheckBox.Location = new System.Drawing.Point(0, 1);
			this.uiUseCategorySettingsCheckBox.Name = "uiUseCategorySettingsCheckBox";
			this.uiUseCategorySettingsCheckBox.Size = new System.Drawing.Size(14, 20);
			this.uiUseCategorySettingsCheckBox.TabIndex = 6;
			this.uiUseCategorySettingsCheckBox.UseVisualStyleBackColor = true;
			this.uiUseCategorySettingsCheckBox.CheckedChanged += new System.EventHandler(this.CheckBoxUseCatSettings_CheckedChanged);
			// 
			// CategoryControl
			// 
			this.Controls.Add(this.uiCategorySpecificStylesCheckBox);
			this.Controls.Add(this.uiCategoryNameTextBox);
			this.Controls.Add(this.uiSelectImageButton);
			this.Controls.Add(this.uiImagePlacementTypeComboBox);
			this.Controls.Add(this.uiUseCategorySettingsCheckBox);
			this.Name = "CategoryControl";
			this.Size = new System.Drawing.Size(936, 20);
			this.Load += new System.EventHandler(this.ctlCategory_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
		internal System.Windows.Forms.CheckBox uiCategorySpecificStylesCheckBox;
		internal System.Windows.Forms.TextBox uiCategoryNameTextBox;
		internal System.Windows.Forms.Button uiSelectImageButton;
		internal System.Windows.Forms.ComboBox uiImagePlacementTypeComboBox;
		internal System.Windows.Forms.CheckBox uiUseCategorySettingsCheckBox;
		internal System.Windows.Forms.ToolTip ToolTipControl;
	}
}
