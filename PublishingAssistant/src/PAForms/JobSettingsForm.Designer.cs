namespace PublishingAssistant.PAForms
{
	partial class JobSettingsForm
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
			this.components = new System.ComponentModel.Container();
			this.FolderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
			this.uiIllustrationsGroupBox = new System.Windows.Forms.GroupBox();
			this.uiIllustrationsTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.uiAutoImportIllustrationsCheckBox = new System.Windows.Forms.CheckBox();
			this.ButtonBrowse = new System.Windows.Forms.Button();
			this.TextBoxOptionalIllustrationFolder = new System.Windows.Forms.TextBox();
			this.uiOptionalFolderLabel = new System.Windows.Forms.Label();
			this.chkAllowGS = new System.Windows.Forms.CheckBox();
			this.txtMaxGS = new System.Windows.Forms.TextBox();
			this.txtMinGS = new System.Windows.Forms.TextBox();
			this.LabelCoarse = new System.Windows.Forms.Label();
			this.TextTrackBarSlider = new System.Windows.Forms.TrackBar();
			this.uiFineLabel = new System.Windows.Forms.Label();
			this.cmdOK = new System.Windows.Forms.Button();
			this.uiAdjustmentIncrementGroupBox = new System.Windows.Forms.GroupBox();
			this.uiAdjustmentIncrementsFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
			this.ToolTipSlider = new System.Windows.Forms.ToolTip(this.components);
			this.txtMaxIC = new System.Windows.Forms.TextBox();
			this.txtMinIC = new System.Windows.Forms.TextBox();
			this.txtMaxIW = new System.Windows.Forms.TextBox();
			this.txtMinIW = new System.Windows.Forms.TextBox();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.chkAllowIC = new System.Windows.Forms.CheckBox();
			this.chkAllowIW = new System.Windows.Forms.CheckBox();
			this.uiMainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.uiButtonFlowPanel = new System.Windows.Forms.FlowLayoutPanel();
			this.uiAdjustmentsGroupBox = new System.Windows.Forms.GroupBox();
			this.uiAdjustmentsTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.uiLetterSpacingLabel = new System.Windows.Forms.Label();
			this.uiGlyphScalingLabel = new System.Windows.Forms.Label();
			this.uiMinimumLable = new System.Windows.Forms.Label();
			this.uiMaximumLabel = new System.Windows.Forms.Label();
			this.uiWordSpacingLabel = new System.Windows.Forms.Label();
			this.uiIllustrationsGroupBox.SuspendLayout();
			this.uiIllustrationsTableLayoutPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.TextTrackBarSlider)).BeginInit();
			this.uiAdjustmentIncrementGroupBox.SuspendLayout();
			this.uiAdjustmentIncrementsFlowLayoutPanel.SuspendLayout();
			this.uiMainTableLayoutPanel.SuspendLayout();
			this.uiButtonFlowPanel.SuspendLayout();
			this.uiAdjustmentsGroupBox.SuspendLayout();
			this.uiAdjustmentsTableLayoutPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiIllustrationsGroupBox
			// 
			this.uiIllustrationsGroupBox.AutoSize = true;
			this.uiIllustrationsGroupBox.Controls.Add(this.uiIllustrationsTableLayoutPanel);
			this.uiIllustrationsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiIllustrationsGroupBox.Location = new System.Drawing.Point(24, 260);
			this.uiIllustrationsGroupBox.Name = "uiIllustrationsGroupBox";
			this.uiIllustrationsGroupBox.Size = new System.Drawing.Size(591, 106);
			this.uiIllustrationsGroupBox.TabIndex = 2;
			this.uiIllustrationsGroupBox.TabStop = false;
			this.uiIllustrationsGroupBox.Text = "Illustrations";
			// 
			// uiIllustrationsTableLayoutPanel
			// 
			this.uiIllustrationsTableLayoutPanel.AutoSize = true;
			this.uiIllustrationsTableLayoutPanel.ColumnCount = 2;
			this.uiIllustrationsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 85F));
			this.uiIllustrationsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.uiIllustrationsTableLayoutPanel.Controls.Add(this.uiAutoImportIllustrationsCheckBox, 0, 0);
			this.uiIllustrationsTableLayoutPanel.Controls.Add(this.ButtonBrowse, 1, 2);
			this.uiIllustrationsTableLayoutPanel.Controls.Add(this.TextBoxOptionalIllustrationFolder, 0, 2);
			this.uiIllustrationsTableLayoutPanel.Controls.Add(this.uiOptionalFolderLabel, 0, 1);
			this.uiIllustrationsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiIllustrationsTableLayoutPanel.Location = new System.Drawing.Point(3, 19);
			this.uiIllustrationsTableLayoutPanel.Name = "uiIllustrationsTableLayoutPanel";
			this.uiIllustrationsTableLayoutPanel.RowCount = 4;
			this.uiIllustrationsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.uiIllustrationsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.uiIllustrationsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
			this.uiIllustrationsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.uiIllustrationsTableLayoutPanel.Size = new System.Drawing.Size(585, 84);
			this.uiIllustrationsTableLayoutPanel.TabIndex = 21;
			// 
			// uiAutoImportIllustrationsCheckBox
			// 
			this.uiAutoImportIllustrationsCheckBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.uiAutoImportIllustrationsCheckBox.AutoSize = true;
			this.uiAutoImportIllustrationsCheckBox.BackColor = System.Drawing.SystemColors.Control;
			this.uiAutoImportIllustrationsCheckBox.Cursor = System.Windows.Forms.Cursors.Default;
			this.uiAutoImportIllustrationsCheckBox.ForeColor = System.Drawing.SystemColors.ControlText;
			this.uiAutoImportIllustrationsCheckBox.Location = new System.Drawing.Point(3, 5);
			this.uiAutoImportIllustrationsCheckBox.Margin = new System.Windows.Forms.Padding(3, 0, 3, 3);
			this.uiAutoImportIllustrationsCheckBox.Name = "uiAutoImportIllustrationsCheckBox";
			this.uiAutoImportIllustrationsCheckBox.Size = new System.Drawing.Size(203, 19);
			this.uiAutoImportIllustrationsCheckBox.TabIndex = 20;
			this.uiAutoImportIllustrationsCheckBox.Text = "Automatically import illustrations";
			this.uiAutoImportIllustrationsCheckBox.UseVisualStyleBackColor = false;
			this.uiAutoImportIllustrationsCheckBox.CheckedChanged += new System.EventHandler(this.chkAutoImportFigs_CheckedChanged);
			// 
			// ButtonBrowse
			// 
			this.ButtonBrowse.AutoSize = true;
			this.ButtonBrowse.BackColor = System.Drawing.SystemColors.Control;
			this.ButtonBrowse.Cursor = System.Windows.Forms.Cursors.Default;
			this.ButtonBrowse.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ButtonBrowse.Location = new System.Drawing.Point(500, 44);
			this.ButtonBrowse.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ButtonBrowse.Name = "ButtonBrowse";
			this.ButtonBrowse.Size = new System.Drawing.Size(82, 29);
			this.ButtonBrowse.TabIndex = 25;
			this.ButtonBrowse.Text = "Browse";
			this.ButtonBrowse.UseVisualStyleBackColor = false;
			this.ButtonBrowse.Click += new System.EventHandler(this.ButtonBrowse_Click);
			// 
			// TextBoxOptionalIllustrationFolder
			// 
			this.TextBoxOptionalIllustrationFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.TextBoxOptionalIllustrationFolder.Location = new System.Drawing.Point(3, 47);
			this.TextBoxOptionalIllustrationFolder.Name = "TextBoxOptionalIllustrationFolder";
			this.TextBoxOptionalIllustrationFolder.ReadOnly = true;
			this.TextBoxOptionalIllustrationFolder.Size = new System.Drawing.Size(450, 23);
			this.TextBoxOptionalIllustrationFolder.TabIndex = 20;
			// 
			// uiOptionalFolderLabel
			// 
			this.uiOptionalFolderLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.uiOptionalFolderLabel.AutoSize = true;
			this.uiOptionalFolderLabel.Location = new System.Drawing.Point(3, 28);
			this.uiOptionalFolderLabel.Margin = new System.Windows.Forms.Padding(3, 0, 10, 1);
			this.uiOptionalFolderLabel.Name = "uiOptionalFolderLabel";
			this.uiOptionalFolderLabel.Size = new System.Drawing.Size(156, 15);
			this.uiOptionalFolderLabel.TabIndex = 21;
			this.uiOptionalFolderLabel.Text = "Optional Illustrations Folder:";
			// 
			// chkAllowGS
			// 
			this.chkAllowGS.AutoSize = true;
			this.chkAllowGS.BackColor = System.Drawing.SystemColors.Control;
			this.chkAllowGS.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkAllowGS.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkAllowGS.Location = new System.Drawing.Point(346, 83);
			this.chkAllowGS.Name = "chkAllowGS";
			this.chkAllowGS.Size = new System.Drawing.Size(131, 19);
			this.chkAllowGS.TabIndex = 17;
			this.chkAllowGS.Text = "Allow Glyph Scaling";
			this.chkAllowGS.UseVisualStyleBackColor = false;
			this.chkAllowGS.CheckedChanged += new System.EventHandler(this.chkAllowGS_CheckedChanged);
			// 
			// txtMaxGS
			// 
			this.txtMaxGS.AcceptsReturn = true;
			this.txtMaxGS.BackColor = System.Drawing.SystemColors.Window;
			this.txtMaxGS.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMaxGS.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMaxGS.Location = new System.Drawing.Point(256, 83);
			this.txtMaxGS.MaxLength = 0;
			this.txtMaxGS.Name = "txtMaxGS";
			this.txtMaxGS.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMaxGS.Size = new System.Drawing.Size(58, 23);
			this.txtMaxGS.TabIndex = 14;
			this.ToolTipSlider.SetToolTip(this.txtMaxGS, "The maximum amount that PA can expand the width of the letters to make notes fit " +
        "on the page, specified as a percentage (eg.103)");
			this.txtMaxGS.Leave += new System.EventHandler(this.txtMaxGS_Leave);
			// 
			// txtMinGS
			// 
			this.txtMinGS.AcceptsReturn = true;
			this.txtMinGS.BackColor = System.Drawing.SystemColors.Window;
			this.txtMinGS.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMinGS.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMinGS.Location = new System.Drawing.Point(166, 83);
			this.txtMinGS.MaxLength = 0;
			this.txtMinGS.Name = "txtMinGS";
			this.txtMinGS.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMinGS.Size = new System.Drawing.Size(58, 23);
			this.txtMinGS.TabIndex = 13;
			this.ToolTipSlider.SetToolTip(this.txtMinGS, "The minimum amount that PA can reduce the width of the letters to make notes fit o" +
        "n the page, specified as a percentage (eg. 97)");
			this.txtMinGS.Leave += new System.EventHandler(this.txtMinGS_Leave);
			// 
			// LabelCoarse
			// 
			this.LabelCoarse.AutoSize = true;
			this.LabelCoarse.BackColor = System.Drawing.SystemColors.Control;
			this.LabelCoarse.Cursor = System.Windows.Forms.Cursors.Default;
			this.LabelCoarse.ForeColor = System.Drawing.SystemColors.ControlText;
			this.LabelCoarse.Location = new System.Drawing.Point(431, 8);
			this.LabelCoarse.Margin = new System.Windows.Forms.Padding(8, 8, 8, 0);
			this.LabelCoarse.Name = "LabelCoarse";
			this.LabelCoarse.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LabelCoarse.Size = new System.Drawing.Size(43, 15);
			this.LabelCoarse.TabIndex = 17;
			this.LabelCoarse.Text = "Coarse";
			// 
			// TextTrackBarSlider
			// 
			this.TextTrackBarSlider.Location = new System.Drawing.Point(48, 3);
			this.TextTrackBarSlider.Margin = new System.Windows.Forms.Padding(3, 3, 3, 0);
			this.TextTrackBarSlider.Maximum = 50;
			this.TextTrackBarSlider.Minimum = 5;
			this.TextTrackBarSlider.Name = "TextTrackBarSlider";
			this.TextTrackBarSlider.Size = new System.Drawing.Size(372, 45);
			this.TextTrackBarSlider.TabIndex = 19;
			this.TextTrackBarSlider.TickFrequency = 5;
			this.TextTrackBarSlider.Value = 5;
			this.TextTrackBarSlider.ValueChanged += new System.EventHandler(this.TrackBarSlider_ValueChanged);
			// 
			// uiFineLabel
			// 
			this.uiFineLabel.AutoSize = true;
			this.uiFineLabel.BackColor = System.Drawing.SystemColors.Control;
			this.uiFineLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.uiFineLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.uiFineLabel.Location = new System.Drawing.Point(8, 8);
			this.uiFineLabel.Margin = new System.Windows.Forms.Padding(8, 8, 8, 0);
			this.uiFineLabel.Name = "uiFineLabel";
			this.uiFineLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.uiFineLabel.Size = new System.Drawing.Size(29, 15);
			this.uiFineLabel.TabIndex = 2;
			this.uiFineLabel.Text = "Fine";
			this.uiFineLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// cmdOK
			// 
			this.cmdOK.AutoSize = true;
			this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
			this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdOK.Location = new System.Drawing.Point(418, 3);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(73, 30);
			this.cmdOK.TabIndex = 31;
			this.cmdOK.Text = "OK";
			this.cmdOK.UseVisualStyleBackColor = false;
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// uiAdjustmentIncrementGroupBox
			// 
			this.uiAdjustmentIncrementGroupBox.AutoSize = true;
			this.uiAdjustmentIncrementGroupBox.BackColor = System.Drawing.SystemColors.Control;
			this.uiAdjustmentIncrementGroupBox.Controls.Add(this.uiAdjustmentIncrementsFlowLayoutPanel);
			this.uiAdjustmentIncrementGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiAdjustmentIncrementGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			this.uiAdjustmentIncrementGroupBox.Location = new System.Drawing.Point(24, 178);
			this.uiAdjustmentIncrementGroupBox.Name = "uiAdjustmentIncrementGroupBox";
			this.uiAdjustmentIncrementGroupBox.Size = new System.Drawing.Size(591, 66);
			this.uiAdjustmentIncrementGroupBox.TabIndex = 1;
			this.uiAdjustmentIncrementGroupBox.TabStop = false;
			this.uiAdjustmentIncrementGroupBox.Text = "Adjustment Increment";
			// 
			// uiAdjustmentIncrementsFlowLayoutPanel
			// 
			this.uiAdjustmentIncrementsFlowLayoutPanel.Controls.Add(this.uiFineLabel);
			this.uiAdjustmentIncrementsFlowLayoutPanel.Controls.Add(this.TextTrackBarSlider);
			this.uiAdjustmentIncrementsFlowLayoutPanel.Controls.Add(this.LabelCoarse);
			this.uiAdjustmentIncrementsFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiAdjustmentIncrementsFlowLayoutPanel.Location = new System.Drawing.Point(3, 19);
			this.uiAdjustmentIncrementsFlowLayoutPanel.Name = "uiAdjustmentIncrementsFlowLayoutPanel";
			this.uiAdjustmentIncrementsFlowLayoutPanel.Size = new System.Drawing.Size(585, 44);
			this.uiAdjustmentIncrementsFlowLayoutPanel.TabIndex = 0;
			// 
			// ToolTipSlider
			// 
			this.ToolTipSlider.AutomaticDelay = 0;
			this.ToolTipSlider.AutoPopDelay = 0;
			this.ToolTipSlider.InitialDelay = 0;
			this.ToolTipSlider.ReshowDelay = 100;
			this.ToolTipSlider.ShowAlways = true;
			// 
			// txtMaxIC
			// 
			this.txtMaxIC.AcceptsReturn = true;
			this.txtMaxIC.BackColor = System.Drawing.SystemColors.Window;
			this.txtMaxIC.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMaxIC.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMaxIC.Location = new System.Drawing.Point(256, 53);
			this.txtMaxIC.MaxLength = 0;
			this.txtMaxIC.Name = "txtMaxIC";
			this.txtMaxIC.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMaxIC.Size = new System.Drawing.Size(58, 23);
			this.txtMaxIC.TabIndex = 12;
			this.ToolTipSlider.SetToolTip(this.txtMaxIC, "The maximum amount that PA can expand the space between letters to make notes fit" +
        " on the page, specified as a percentage of an em space (eg. +5)");
			this.txtMaxIC.Leave += new System.EventHandler(this.txtMaxIC_Leave);
			// 
			// txtMinIC
			// 
			this.txtMinIC.AcceptsReturn = true;
			this.txtMinIC.BackColor = System.Drawing.SystemColors.Window;
			this.txtMinIC.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMinIC.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMinIC.Location = new System.Drawing.Point(166, 53);
			this.txtMinIC.MaxLength = 0;
			this.txtMinIC.Name = "txtMinIC";
			this.txtMinIC.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMinIC.Size = new System.Drawing.Size(58, 23);
			this.txtMinIC.TabIndex = 11;
			this.ToolTipSlider.SetToolTip(this.txtMinIC, "The minimum amount that PA can reduce the space between letters to make notes fit" +
        " on the page, specified as a percentage of an em space (eg. -5)");
			this.txtMinIC.Leave += new System.EventHandler(this.txtMinIC_Leave);
			// 
			// txtMaxIW
			// 
			this.txtMaxIW.AcceptsReturn = true;
			this.txtMaxIW.BackColor = System.Drawing.SystemColors.Window;
			this.txtMaxIW.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMaxIW.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMaxIW.Location = new System.Drawing.Point(256, 23);
			this.txtMaxIW.MaxLength = 0;
			this.txtMaxIW.Name = "txtMaxIW";
			this.txtMaxIW.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMaxIW.Size = new System.Drawing.Size(58, 23);
			this.txtMaxIW.TabIndex = 6;
			this.ToolTipSlider.SetToolTip(this.txtMaxIW, "The maximum amount that PA can expand the space between words to make notes fit o" +
        "n the page, specified as a percentage of a space (eg. 125)");
			this.txtMaxIW.Leave += new System.EventHandler(this.txtMaxIW_Leave);
			// 
			// txtMinIW
			// 
			this.txtMinIW.AcceptsReturn = true;
			this.txtMinIW.BackColor = System.Drawing.SystemColors.Window;
			this.txtMinIW.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtMinIW.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtMinIW.Location = new System.Drawing.Point(166, 23);
			this.txtMinIW.MaxLength = 0;
			this.txtMinIW.Name = "txtMinIW";
			this.txtMinIW.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtMinIW.Size = new System.Drawing.Size(58, 23);
			this.txtMinIW.TabIndex = 5;
			this.ToolTipSlider.SetToolTip(this.txtMinIW, "The minimum amount that PA can reduce the space between words to make notes fit o" +
        "n the page, specified as a percentage of a space (eg. 75)");
			this.txtMinIW.Leave += new System.EventHandler(this.txtMinIW_Leave);
			// 
			// cmdCancel
			// 
			this.cmdCancel.AutoSize = true;
			this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
			this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdCancel.Location = new System.Drawing.Point(497, 3);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(91, 30);
			this.cmdCancel.TabIndex = 32;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.UseVisualStyleBackColor = false;
			// 
			// chkAllowIC
			// 
			this.chkAllowIC.AutoSize = true;
			this.chkAllowIC.BackColor = System.Drawing.SystemColors.Control;
			this.chkAllowIC.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkAllowIC.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkAllowIC.Location = new System.Drawing.Point(346, 53);
			this.chkAllowIC.Name = "chkAllowIC";
			this.chkAllowIC.Size = new System.Drawing.Size(183, 19);
			this.chkAllowIC.TabIndex = 16;
			this.chkAllowIC.Text = "Allow Inter-Char Adjustments";
			this.chkAllowIC.UseVisualStyleBackColor = false;
			this.chkAllowIC.CheckedChanged += new System.EventHandler(this.chkAllowIC_CheckedChanged);
			// 
			// chkAllowIW
			// 
			this.chkAllowIW.AutoSize = true;
			this.chkAllowIW.BackColor = System.Drawing.SystemColors.Control;
			this.chkAllowIW.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkAllowIW.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkAllowIW.Location = new System.Drawing.Point(346, 23);
			this.chkAllowIW.Name = "chkAllowIW";
			this.chkAllowIW.Size = new System.Drawing.Size(187, 19);
			this.chkAllowIW.TabIndex = 15;
			this.chkAllowIW.Text = "Allow Inter-Word Adjustments";
			this.chkAllowIW.UseVisualStyleBackColor = false;
			this.chkAllowIW.CheckedChanged += new System.EventHandler(this.chkAllowIW_CheckedChanged);
			// 
			// uiMainTableLayoutPanel
			// 
			this.uiMainTableLayoutPanel.AutoSize = true;
			this.uiMainTableLayoutPanel.ColumnCount = 3;
			this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
			this.uiMainTableLayoutPanel.Controls.Add(this.uiAdjustmentIncrementGroupBox, 1, 3);
			this.uiMainTableLayoutPanel.Controls.Add(this.uiIllustrationsGroupBox, 1, 5);
			this.uiMainTableLayoutPanel.Controls.Add(this.uiButtonFlowPanel, 1, 7);
			this.uiMainTableLayoutPanel.Controls.Add(this.uiAdjustmentsGroupBox, 1, 1);
			this.uiMainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiMainTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
			this.uiMainTableLayoutPanel.Name = "uiMainTableLayoutPanel";
			this.uiMainTableLayoutPanel.RowCount = 8;
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 147F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 72F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 112F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 9F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.uiMainTableLayoutPanel.Size = new System.Drawing.Size(639, 429);
			this.uiMainTableLayoutPanel.TabIndex = 36;
			// 
			// uiButtonFlowPanel
			// 
			this.uiButtonFlowPanel.AutoSize = true;
			this.uiButtonFlowPanel.Controls.Add(this.cmdCancel);
			this.uiButtonFlowPanel.Controls.Add(this.cmdOK);
			this.uiButtonFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiButtonFlowPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.uiButtonFlowPanel.Location = new System.Drawing.Point(24, 381);
			this.uiButtonFlowPanel.Name = "uiButtonFlowPanel";
			this.uiButtonFlowPanel.Size = new System.Drawing.Size(591, 45);
			this.uiButtonFlowPanel.TabIndex = 3;
			// 
			// uiAdjustmentsGroupBox
			// 
			this.uiAdjustmentsGroupBox.Controls.Add(this.uiAdjustmentsTableLayoutPanel);
			this.uiAdjustmentsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiAdjustmentsGroupBox.Location = new System.Drawing.Point(24, 21);
			this.uiAdjustmentsGroupBox.Name = "uiAdjustmentsGroupBox";
			this.uiAdjustmentsGroupBox.Size = new System.Drawing.Size(591, 141);
			this.uiAdjustmentsGroupBox.TabIndex = 0;
			this.uiAdjustmentsGroupBox.TabStop = false;
			this.uiAdjustmentsGroupBox.Text = "Adjustments";
			// 
			// uiAdjustmentsTableLayoutPanel
			// 
			this.uiAdjustmentsTableLayoutPanel.AutoSize = true;
			this.uiAdjustmentsTableLayoutPanel.ColumnCount = 7;
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 3F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 3F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 3F));
			this.uiAdjustmentsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41F));
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMaxGS, 4, 4);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.chkAllowGS, 6, 4);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMaxIC, 4, 3);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMinGS, 2, 4);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.chkAllowIC, 6, 3);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMaxIW, 4, 2);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.chkAllowIW, 6, 2);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMinIC, 2, 3);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.txtMinIW, 2, 2);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.uiLetterSpacingLabel, 0, 3);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.uiGlyphScalingLabel, 0, 4);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.uiMinimumLable, 2, 1);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.uiMaximumLabel, 4, 1);
			this.uiAdjustmentsTableLayoutPanel.Controls.Add(this.uiWordSpacingLabel, 0, 2);
			this.uiAdjustmentsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiAdjustmentsTableLayoutPanel.Location = new System.Drawing.Point(3, 19);
			this.uiAdjustmentsTableLayoutPanel.Margin = new System.Windows.Forms.Padding(3, 0, 3, 3);
			this.uiAdjustmentsTableLayoutPanel.Name = "uiAdjustmentsTableLayoutPanel";
			this.uiAdjustmentsTableLayoutPanel.RowCount = 6;
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4F));
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16F));
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.uiAdjustmentsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.uiAdjustmentsTableLayoutPanel.Size = new System.Drawing.Size(585, 119);
			this.uiAdjustmentsTableLayoutPanel.TabIndex = 35;
			// 
			// uiLetterSpacingLabel
			// 
			this.uiLetterSpacingLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.uiLetterSpacingLabel.AutoSize = true;
			this.uiLetterSpacingLabel.Location = new System.Drawing.Point(61, 54);
			this.uiLetterSpacingLabel.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
			this.uiLetterSpacingLabel.Name = "uiLetterSpacingLabel";
			this.uiLetterSpacingLabel.Size = new System.Drawing.Size(82, 15);
			this.uiLetterSpacingLabel.TabIndex = 1;
			this.uiLetterSpacingLabel.Text = "Letter Spacing";
			this.uiLetterSpacingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// uiGlyphScalingLabel
			// 
			this.uiGlyphScalingLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.uiGlyphScalingLabel.AutoSize = true;
			this.uiGlyphScalingLabel.Location = new System.Drawing.Point(64, 84);
			this.uiGlyphScalingLabel.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
			this.uiGlyphScalingLabel.Name = "uiGlyphScalingLabel";
			this.uiGlyphScalingLabel.Size = new System.Drawing.Size(79, 15);
			this.uiGlyphScalingLabel.TabIndex = 2;
			this.uiGlyphScalingLabel.Text = "Glyph Scaling";
			this.uiGlyphScalingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// uiMinimumLable
			// 
			this.uiMinimumLable.AutoSize = true;
			this.uiMinimumLable.Location = new System.Drawing.Point(166, 4);
			this.uiMinimumLable.Name = "uiMinimumLable";
			this.uiMinimumLable.Size = new System.Drawing.Size(60, 15);
			this.uiMinimumLable.TabIndex = 3;
			this.uiMinimumLable.Text = "Minimum";
			// 
			// uiMaximumLabel
			// 
			this.uiMaximumLabel.AutoSize = true;
			this.uiMaximumLabel.Location = new System.Drawing.Point(256, 4);
			this.uiMaximumLabel.Name = "uiMaximumLabel";
			this.uiMaximumLabel.Size = new System.Drawing.Size(62, 15);
			this.uiMaximumLabel.TabIndex = 4;
			this.uiMaximumLabel.Text = "Maximum";
			// 
			// uiWordSpacingLabel
			// 
			this.uiWordSpacingLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.uiWordSpacingLabel.AutoSize = true;
			this.uiWordSpacingLabel.Location = new System.Drawing.Point(62, 24);
			this.uiWordSpacingLabel.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
			this.uiWordSpacingLabel.Name = "uiWordSpacingLabel";
			this.uiWordSpacingLabel.Size = new System.Drawing.Size(81, 15);
			this.uiWordSpacingLabel.TabIndex = 0;
			this.uiWordSpacingLabel.Text = "Word Spacing";
			this.uiWordSpacingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// JobSettingsForm
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.AutoSize = true;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(639, 429);
			this.Controls.Add(this.uiMainTableLayoutPanel);
			this.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.Name = "JobSettingsForm";
			this.Text = "Job Settings / Shrink-Expand Limits";
			this.Load += new System.EventHandler(this.JobSettingsForm_Load);
			this.Shown += new System.EventHandler(this.JobSettingsForm_Shown);
			this.uiIllustrationsGroupBox.ResumeLayout(false);
			this.uiIllustrationsGroupBox.PerformLayout();
			this.uiIllustrationsTableLayoutPanel.ResumeLayout(false);
			this.uiIllustrationsTableLayoutPanel.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.TextTrackBarSlider)).EndInit();
			this.uiAdjustmentIncrementGroupBox.ResumeLayout(false);
			this.uiAdjustmentIncrementsFlowLayoutPanel.ResumeLayout(false);
			this.uiAdjustmentIncrementsFlowLayoutPanel.PerformLayout();
			this.uiMainTableLayoutPanel.ResumeLayout(false);
			this.uiMainTableLayoutPanel.PerformLayout();
			this.uiButtonFlowPanel.ResumeLayout(false);
			this.uiButtonFlowPanel.PerformLayout();
			this.uiAdjustmentsGroupBox.ResumeLayout(false);
			this.uiAdjustmentsGroupBox.PerformLayout();
			this.uiAdjustmentsTableLayoutPanel.ResumeLayout(false);
			this.uiAdjustmentsTableLayoutPanel.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		internal System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog1;
		internal System.Windows.Forms.GroupBox uiIllustrationsGroupBox;

		#region // Controls
		public System.Windows.Forms.CheckBox uiAutoImportIllustrationsCheckBox;
		public System.Windows.Forms.Button ButtonBrowse;
		internal System.Windows.Forms.TextBox TextBoxOptionalIllustrationFolder;
		internal System.Windows.Forms.Label uiOptionalFolderLabel;
		public System.Windows.Forms.CheckBox chkAllowGS;
		public System.Windows.Forms.TextBox txtMaxGS;
		public System.Windows.Forms.ToolTip ToolTipSlider;
		public System.Windows.Forms.TextBox txtMinGS;
		public System.Windows.Forms.Label LabelCoarse;
		internal System.Windows.Forms.TrackBar TextTrackBarSlider;
		public System.Windows.Forms.Label uiFineLabel;
		public System.Windows.Forms.Button cmdOK;
		public System.Windows.Forms.GroupBox uiAdjustmentIncrementGroupBox;
		public System.Windows.Forms.TextBox txtMaxIC;
		public System.Windows.Forms.TextBox txtMinIC;
		public System.Windows.Forms.TextBox txtMaxIW;
		public System.Windows.Forms.TextBox txtMinIW;
		public System.Windows.Forms.Button cmdCancel;
		public System.Windows.Forms.CheckBox chkAllowIC;
		public System.Windows.Forms.CheckBox chkAllowIW;
		#endregion

		private System.Windows.Forms.TableLayoutPanel uiMainTableLayoutPanel;
		private System.Windows.Forms.FlowLayoutPanel uiButtonFlowPanel;
		private System.Windows.Forms.TableLayoutPanel uiAdjustmentsTableLayoutPanel;
		private System.Windows.Forms.Label uiWordSpacingLabel;
		private System.Windows.Forms.Label uiLetterSpacingLabel;
		private System.Windows.Forms.Label uiGlyphScalingLabel;
		private System.Windows.Forms.GroupBox uiAdjustmentsGroupBox;
		private System.Windows.Forms.Label uiMinimumLable;
		private System.Windows.Forms.Label uiMaximumLabel;
		private System.Windows.Forms.FlowLayoutPanel uiAdjustmentIncrementsFlowLayoutPanel;
		private System.Windows.Forms.TableLayoutPanel uiIllustrationsTableLayoutPanel;
	}
}
