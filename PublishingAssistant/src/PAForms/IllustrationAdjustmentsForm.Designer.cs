namespace PublishingAssistant.PAForms
{
    partial class IllustrationAdjustmentsForm
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.IllustrationTimer = new System.Windows.Forms.Timer(this.components);
            this.adjustIllustrationButton = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.captionGroupBox = new PublishingAssistant.PAForms.Controls.CheckedGroupBox();
            this.RadioButtonHideCaption = new System.Windows.Forms.RadioButton();
            this.RadioButtonShowCaption = new System.Windows.Forms.RadioButton();
            this.flipRotateGroupBox = new PublishingAssistant.PAForms.Controls.CheckedGroupBox();
            this.rotateLeftRadioButton = new System.Windows.Forms.RadioButton();
            this.rotateRightRadioButton = new System.Windows.Forms.RadioButton();
            this.flipVerticalRadioButton = new System.Windows.Forms.RadioButton();
            this.flipHorizontalRadioButton = new System.Windows.Forms.RadioButton();
            this.textWrapGroupBox = new PublishingAssistant.PAForms.Controls.CheckedGroupBox();
            this.wrapRadioButton = new System.Windows.Forms.RadioButton();
            this.RadioButtonWrapColWide = new System.Windows.Forms.RadioButton();
            this.positionGroupBox = new PublishingAssistant.PAForms.Controls.CheckedGroupBox();
            this.bottomButton = new System.Windows.Forms.Button();
            this.verticalCenterButton = new System.Windows.Forms.Button();
            this.topButton = new System.Windows.Forms.Button();
            this.verticallabel = new System.Windows.Forms.Label();
            this.columnRadioButton = new System.Windows.Forms.RadioButton();
            this.rightButton = new System.Windows.Forms.Button();
            this.pageRadioButton = new System.Windows.Forms.RadioButton();
            this.horizontalLabel = new System.Windows.Forms.Label();
            this.horizontalCenterButton = new System.Windows.Forms.Button();
            this.leftButton = new System.Windows.Forms.Button();
            this.sizeGroupBox = new PublishingAssistant.PAForms.Controls.CheckedGroupBox();
            this.RadioButtonLines = new System.Windows.Forms.RadioButton();
            this.ButtonReset = new System.Windows.Forms.Button();
            this.RadioButtonColumns = new System.Windows.Forms.RadioButton();
            this.ComboBoxWidth = new System.Windows.Forms.ComboBox();
            this.RadioButtonExplicit = new System.Windows.Forms.RadioButton();
            this.ComboBoxHeight = new System.Windows.Forms.ComboBox();
            this.RadioButtonPercentage = new System.Windows.Forms.RadioButton();
            this.CheckBoxMaintainAspectRatio = new System.Windows.Forms.CheckBox();
            this.LabelX = new System.Windows.Forms.Label();
            this.LabelHeight = new System.Windows.Forms.Label();
            this.LabelWidth = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.captionGroupBox.SuspendLayout();
            this.flipRotateGroupBox.SuspendLayout();
            this.textWrapGroupBox.SuspendLayout();
            this.positionGroupBox.SuspendLayout();
            this.sizeGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // IllustrationTimer
            // 
            this.IllustrationTimer.Enabled = true;
            this.IllustrationTimer.Interval = 500;
            this.IllustrationTimer.Tick += new System.EventHandler(this.IllustrationTimer_Tick);
            // 
            // adjustIllustrationButton
            // 
            this.adjustIllustrationButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.adjustIllustrationButton.Location = new System.Drawing.Point(0, 655);
            this.adjustIllustrationButton.Margin = new System.Windows.Forms.Padding(0);
            this.adjustIllustrationButton.Name = "adjustIllustrationButton";
            this.adjustIllustrationButton.Size = new System.Drawing.Size(313, 27);
            this.adjustIllustrationButton.TabIndex = 33;
            this.adjustIllustrationButton.Text = "Adjust Illustration";
            this.adjustIllustrationButton.Click += new System.EventHandler(this.adjustIllustrationButton_Click);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.adjustIllustrationButton, 0, 10);
            this.tableLayoutPanel1.Controls.Add(this.captionGroupBox, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.flipRotateGroupBox, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.textWrapGroupBox, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.positionGroupBox, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.sizeGroupBox, 0, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(21, 13);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 12;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 155F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 12F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 185F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 12F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 12F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 12F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(313, 688);
            this.tableLayoutPanel1.TabIndex = 44;
            // 
            // captionGroupBox
            // 
            this.captionGroupBox.Checked = false;
            this.captionGroupBox.Controls.Add(this.RadioButtonHideCaption);
            this.captionGroupBox.Controls.Add(this.RadioButtonShowCaption);
            this.captionGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.captionGroupBox.Location = new System.Drawing.Point(3, 559);
            this.captionGroupBox.Name = "captionGroupBox";
            this.captionGroupBox.Padding = new System.Windows.Forms.Padding(0, 3, 0, 0);
            this.captionGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.captionGroupBox.Size = new System.Drawing.Size(307, 78);
            this.captionGroupBox.TabIndex = 34;
            this.captionGroupBox.TabStop = false;
            this.captionGroupBox.Text = "Caption";
            this.captionGroupBox.CheckedChanged += new System.EventHandler<System.EventArgs>(this.PositionGroupBox_CheckedChanged);
            // 
            // RadioButtonHideCaption
            // 
            this.RadioButtonHideCaption.AutoSize = true;
            this.RadioButtonHideCaption.Location = new System.Drawing.Point(8, 46);
            this.RadioButtonHideCaption.Name = "RadioButtonHideCaption";
            this.RadioButtonHideCaption.Size = new System.Drawing.Size(95, 19);
            this.RadioButtonHideCaption.TabIndex = 19;
            this.RadioButtonHideCaption.TabStop = true;
            this.RadioButtonHideCaption.Text = "Hide Caption";
            this.RadioButtonHideCaption.UseVisualStyleBackColor = true;
            // 
            // RadioButtonShowCaption
            // 
            this.RadioButtonShowCaption.AutoSize = true;
            this.RadioButtonShowCaption.Location = new System.Drawing.Point(8, 25);
            this.RadioButtonShowCaption.Name = "RadioButtonShowCaption";
            this.RadioButtonShowCaption.Size = new System.Drawing.Size(99, 19);
            this.RadioButtonShowCaption.TabIndex = 18;
            this.RadioButtonShowCaption.TabStop = true;
            this.RadioButtonShowCaption.Text = "Show Caption";
            this.RadioButtonShowCaption.UseVisualStyleBackColor = true;
            // 
            // flipRotateGroupBox
            // 
            this.flipRotateGroupBox.Checked = false;
            this.flipRotateGroupBox.Controls.Add(this.rotateLeftRadioButton);
            this.flipRotateGroupBox.Controls.Add(this.rotateRightRadioButton);
            this.flipRotateGroupBox.Controls.Add(this.flipVerticalRadioButton);
            this.flipRotateGroupBox.Controls.Add(this.flipHorizontalRadioButton);
            this.flipRotateGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flipRotateGroupBox.Location = new System.Drawing.Point(3, 463);
            this.flipRotateGroupBox.Name = "flipRotateGroupBox";
            this.flipRotateGroupBox.Padding = new System.Windows.Forms.Padding(0, 3, 0, 0);
            this.flipRotateGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.flipRotateGroupBox.Size = new System.Drawing.Size(307, 78);
            this.flipRotateGroupBox.TabIndex = 35;
            this.flipRotateGroupBox.TabStop = false;
            this.flipRotateGroupBox.Text = "Flip / Rotate";
            this.flipRotateGroupBox.CheckedChanged += new System.EventHandler<System.EventArgs>(this.PositionGroupBox_CheckedChanged);
            // 
            // rotateLeftRadioButton
            // 
            this.rotateLeftRadioButton.AutoSize = true;
            this.rotateLeftRadioButton.Location = new System.Drawing.Point(139, 46);
            this.rotateLeftRadioButton.Name = "rotateLeftRadioButton";
            this.rotateLeftRadioButton.Size = new System.Drawing.Size(102, 19);
            this.rotateLeftRadioButton.TabIndex = 6;
            this.rotateLeftRadioButton.TabStop = true;
            this.rotateLeftRadioButton.Text = "Rotate 90° Left";
            this.rotateLeftRadioButton.UseVisualStyleBackColor = true;
            // 
            // rotateRightRadioButton
            // 
            this.rotateRightRadioButton.AutoSize = true;
            this.rotateRightRadioButton.Location = new System.Drawing.Point(139, 25);
            this.rotateRightRadioButton.Name = "rotateRightRadioButton";
            this.rotateRightRadioButton.Size = new System.Drawing.Size(110, 19);
            this.rotateRightRadioButton.TabIndex = 5;
            this.rotateRightRadioButton.TabStop = true;
            this.rotateRightRadioButton.Text = "Rotate 90° Right";
            this.rotateRightRadioButton.UseVisualStyleBackColor = true;
            // 
            // flipVerticalRadioButton
            // 
            this.flipVerticalRadioButton.AutoSize = true;
            this.flipVerticalRadioButton.Location = new System.Drawing.Point(8, 46);
            this.flipVerticalRadioButton.Name = "flipVerticalRadioButton";
            this.flipVerticalRadioButton.Size = new System.Drawing.Size(85, 19);
            this.flipVerticalRadioButton.TabIndex = 4;
            this.flipVerticalRadioButton.TabStop = true;
            this.flipVerticalRadioButton.Text = "Flip Vertical";
            this.flipVerticalRadioButton.UseVisualStyleBackColor = true;
            // 
            // flipHorizontalRadioButton
            // 
            this.flipHorizontalRadioButton.AutoSize = true;
            this.flipHorizontalRadioButton.Location = new System.Drawing.Point(8, 25);
            this.flipHorizontalRadioButton.Name = "flipHorizontalRadioButton";
            this.flipHorizontalRadioButton.Size = new System.Drawing.Size(102, 19);
            this.flipHorizontalRadioButton.TabIndex = 3;
            this.flipHorizontalRadioButton.TabStop = true;
            this.flipHorizontalRadioButton.Text = "Flip Horizontal";
            this.flipHorizontalRadioButton.UseVisualStyleBackColor = true;
            // 
            // textWrapGroupBox
            // 
            this.textWrapGroupBox.Checked = false;
            this.textWrapGroupBox.Controls.Add(this.wrapRadioButton);
            this.textWrapGroupBox.Controls.Add(this.RadioButtonWrapColWide);
            this.textWrapGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textWrapGroupBox.Location = new System.Drawing.Point(3, 367);
            this.textWrapGroupBox.Name = "textWrapGroupBox";
            this.textWrapGroupBox.Padding = new System.Windows.Forms.Padding(0, 3, 0, 0);
            this.textWrapGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.textWrapGroupBox.Size = new System.Drawing.Size(307, 78);
            this.textWrapGroupBox.TabIndex = 36;
            this.textWrapGroupBox.TabStop = false;
            this.textWrapGroupBox.Text = "Text Wrap";
            this.textWrapGroupBox.CheckedChanged += new System.EventHandler<System.EventArgs>(this.PositionGroupBox_CheckedChanged);
            // 
            // wrapRadioButton
            // 
            this.wrapRadioButton.AutoSize = true;
            this.wrapRadioButton.Location = new System.Drawing.Point(8, 46);
            this.wrapRadioButton.Name = "wrapRadioButton";
            this.wrapRadioButton.Size = new System.Drawing.Size(209, 19);
            this.wrapRadioButton.TabIndex = 19;
            this.wrapRadioButton.TabStop = true;
            this.wrapRadioButton.Text = "Around Illustration (bounding box)";
            this.wrapRadioButton.UseVisualStyleBackColor = true;
            // 
            // RadioButtonWrapColWide
            // 
            this.RadioButtonWrapColWide.AutoSize = true;
            this.RadioButtonWrapColWide.Location = new System.Drawing.Point(8, 25);
            this.RadioButtonWrapColWide.Name = "RadioButtonWrapColWide";
            this.RadioButtonWrapColWide.Size = new System.Drawing.Size(230, 19);
            this.RadioButtonWrapColWide.TabIndex = 18;
            this.RadioButtonWrapColWide.TabStop = true;
            this.RadioButtonWrapColWide.Text = "Above/Below Illustration (jump object)";
            this.RadioButtonWrapColWide.UseVisualStyleBackColor = true;
            // 
            // positionGroupBox
            // 
            this.positionGroupBox.Checked = false;
            this.positionGroupBox.Controls.Add(this.bottomButton);
            this.positionGroupBox.Controls.Add(this.verticalCenterButton);
            this.positionGroupBox.Controls.Add(this.topButton);
            this.positionGroupBox.Controls.Add(this.verticallabel);
            this.positionGroupBox.Controls.Add(this.columnRadioButton);
            this.positionGroupBox.Controls.Add(this.rightButton);
            this.positionGroupBox.Controls.Add(this.pageRadioButton);
            this.positionGroupBox.Controls.Add(this.horizontalLabel);
            this.positionGroupBox.Controls.Add(this.horizontalCenterButton);
            this.positionGroupBox.Controls.Add(this.leftButton);
            this.positionGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.positionGroupBox.Location = new System.Drawing.Point(3, 170);
            this.positionGroupBox.Name = "positionGroupBox";
            this.positionGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.positionGroupBox.Size = new System.Drawing.Size(307, 179);
            this.positionGroupBox.TabIndex = 37;
            this.positionGroupBox.TabStop = false;
            this.positionGroupBox.Text = "Position";
            this.positionGroupBox.CheckedChanged += new System.EventHandler<System.EventArgs>(this.PositionGroupBox_CheckedChanged);
            this.positionGroupBox.Enter += new System.EventHandler(this.positionGroupBox_Enter);
            // 
            // bottomButton
            // 
            this.bottomButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bottomButton.Location = new System.Drawing.Point(110, 101);
            this.bottomButton.Margin = new System.Windows.Forms.Padding(0);
            this.bottomButton.Name = "bottomButton";
            this.bottomButton.Size = new System.Drawing.Size(96, 27);
            this.bottomButton.TabIndex = 8;
            this.bottomButton.Text = "Bottom";
            this.bottomButton.UseVisualStyleBackColor = true;
            this.bottomButton.Click += new System.EventHandler(this.bottomButton_Click);
            // 
            // verticalCenterButton
            // 
            this.verticalCenterButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.verticalCenterButton.Location = new System.Drawing.Point(110, 75);
            this.verticalCenterButton.Margin = new System.Windows.Forms.Padding(0);
            this.verticalCenterButton.Name = "verticalCenterButton";
            this.verticalCenterButton.Size = new System.Drawing.Size(96, 27);
            this.verticalCenterButton.TabIndex = 7;
            this.verticalCenterButton.Text = "Center";
            this.verticalCenterButton.UseVisualStyleBackColor = true;
            this.verticalCenterButton.Click += new System.EventHandler(this.verticalCenterButton_Click);
            // 
            // topButton
            // 
            this.topButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.topButton.Location = new System.Drawing.Point(110, 49);
            this.topButton.Margin = new System.Windows.Forms.Padding(0);
            this.topButton.Name = "topButton";
            this.topButton.Size = new System.Drawing.Size(96, 27);
            this.topButton.TabIndex = 6;
            this.topButton.Text = "Top";
            this.topButton.UseVisualStyleBackColor = true;
            this.topButton.Click += new System.EventHandler(this.topButton_Click);
            // 
            // verticallabel
            // 
            this.verticallabel.AutoSize = true;
            this.verticallabel.Location = new System.Drawing.Point(55, 80);
            this.verticallabel.Name = "verticallabel";
            this.verticallabel.Size = new System.Drawing.Size(45, 15);
            this.verticallabel.TabIndex = 5;
            this.verticallabel.Text = "Vertical";
            // 
            // columnRadioButton
            // 
            this.columnRadioButton.AutoSize = true;
            this.columnRadioButton.Location = new System.Drawing.Point(139, 25);
            this.columnRadioButton.Name = "columnRadioButton";
            this.columnRadioButton.Size = new System.Drawing.Size(106, 19);
            this.columnRadioButton.TabIndex = 3;
            this.columnRadioButton.TabStop = true;
            this.columnRadioButton.Text = "Within Column";
            this.columnRadioButton.UseVisualStyleBackColor = true;
            // 
            // rightButton
            // 
            this.rightButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.rightButton.Location = new System.Drawing.Point(205, 136);
            this.rightButton.Margin = new System.Windows.Forms.Padding(0);
            this.rightButton.Name = "rightButton";
            this.rightButton.Size = new System.Drawing.Size(87, 27);
            this.rightButton.TabIndex = 4;
            this.rightButton.Text = "Right";
            this.rightButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.rightButton.UseVisualStyleBackColor = true;
            this.rightButton.Click += new System.EventHandler(this.rightButton_Click);
            // 
            // pageRadioButton
            // 
            this.pageRadioButton.AutoSize = true;
            this.pageRadioButton.Location = new System.Drawing.Point(8, 25);
            this.pageRadioButton.Name = "pageRadioButton";
            this.pageRadioButton.Size = new System.Drawing.Size(70, 19);
            this.pageRadioButton.TabIndex = 2;
            this.pageRadioButton.TabStop = true;
            this.pageRadioButton.Text = "On Page";
            this.pageRadioButton.UseVisualStyleBackColor = true;
            // 
            // horizontalLabel
            // 
            this.horizontalLabel.AutoSize = true;
            this.horizontalLabel.Location = new System.Drawing.Point(20, 114);
            this.horizontalLabel.Name = "horizontalLabel";
            this.horizontalLabel.Size = new System.Drawing.Size(62, 15);
            this.horizontalLabel.TabIndex = 3;
            this.horizontalLabel.Text = "Horizontal";
            // 
            // horizontalCenterButton
            // 
            this.horizontalCenterButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.horizontalCenterButton.Location = new System.Drawing.Point(110, 136);
            this.horizontalCenterButton.Margin = new System.Windows.Forms.Padding(0);
            this.horizontalCenterButton.Name = "horizontalCenterButton";
            this.horizontalCenterButton.Size = new System.Drawing.Size(96, 27);
            this.horizontalCenterButton.TabIndex = 3;
            this.horizontalCenterButton.Text = "Center";
            this.horizontalCenterButton.UseVisualStyleBackColor = true;
            this.horizontalCenterButton.Click += new System.EventHandler(this.horizontalCenterButton_Click);
            // 
            // leftButton
            // 
            this.leftButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.leftButton.Location = new System.Drawing.Point(15, 136);
            this.leftButton.Margin = new System.Windows.Forms.Padding(0);
            this.leftButton.Name = "leftButton";
            this.leftButton.Size = new System.Drawing.Size(96, 27);
            this.leftButton.TabIndex = 2;
            this.leftButton.Text = "Left";
            this.leftButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.leftButton.UseVisualStyleBackColor = true;
            this.leftButton.Click += new System.EventHandler(this.leftButton_Click);
            // 
            // sizeGroupBox
            // 
            this.sizeGroupBox.Checked = false;
            this.sizeGroupBox.Controls.Add(this.RadioButtonLines);
            this.sizeGroupBox.Controls.Add(this.ButtonReset);
            this.sizeGroupBox.Controls.Add(this.RadioButtonColumns);
            this.sizeGroupBox.Controls.Add(this.ComboBoxWidth);
            this.sizeGroupBox.Controls.Add(this.RadioButtonExplicit);
            this.sizeGroupBox.Controls.Add(this.ComboBoxHeight);
            this.sizeGroupBox.Controls.Add(this.RadioButtonPercentage);
            this.sizeGroupBox.Controls.Add(this.CheckBoxMaintainAspectRatio);
            this.sizeGroupBox.Controls.Add(this.LabelX);
            this.sizeGroupBox.Controls.Add(this.LabelHeight);
            this.sizeGroupBox.Controls.Add(this.LabelWidth);
            this.sizeGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.sizeGroupBox.Location = new System.Drawing.Point(3, 3);
            this.sizeGroupBox.Name = "sizeGroupBox";
            this.sizeGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.sizeGroupBox.Size = new System.Drawing.Size(307, 149);
            this.sizeGroupBox.TabIndex = 38;
            this.sizeGroupBox.TabStop = false;
            this.sizeGroupBox.Text = "Size";
            this.sizeGroupBox.CheckedChanged += new System.EventHandler<System.EventArgs>(this.PositionGroupBox_CheckedChanged);
            // 
            // RadioButtonLines
            // 
            this.RadioButtonLines.AutoSize = true;
            this.RadioButtonLines.Location = new System.Drawing.Point(196, 114);
            this.RadioButtonLines.Name = "RadioButtonLines";
            this.RadioButtonLines.Size = new System.Drawing.Size(52, 19);
            this.RadioButtonLines.TabIndex = 13;
            this.RadioButtonLines.TabStop = true;
            this.RadioButtonLines.Text = "Lines";
            this.RadioButtonLines.UseVisualStyleBackColor = true;
            this.RadioButtonLines.CheckedChanged += new System.EventHandler(this.RadioButtonLines_CheckedChanged);
            // 
            // ButtonReset
            // 
            this.ButtonReset.Location = new System.Drawing.Point(63, 110);
            this.ButtonReset.Name = "ButtonReset";
            this.ButtonReset.Size = new System.Drawing.Size(94, 24);
            this.ButtonReset.TabIndex = 14;
            this.ButtonReset.Text = "Reset";
            this.ButtonReset.UseVisualStyleBackColor = true;
            this.ButtonReset.Click += new System.EventHandler(this.ButtonReset_Click);
            // 
            // RadioButtonColumns
            // 
            this.RadioButtonColumns.AutoSize = true;
            this.RadioButtonColumns.Location = new System.Drawing.Point(196, 93);
            this.RadioButtonColumns.Name = "RadioButtonColumns";
            this.RadioButtonColumns.Size = new System.Drawing.Size(73, 19);
            this.RadioButtonColumns.TabIndex = 9;
            this.RadioButtonColumns.TabStop = true;
            this.RadioButtonColumns.Text = "Columns";
            this.RadioButtonColumns.UseVisualStyleBackColor = true;
            this.RadioButtonColumns.CheckedChanged += new System.EventHandler(this.RadioButtonColumns_CheckedChanged);
            // 
            // ComboBoxWidth
            // 
            this.ComboBoxWidth.FormattingEnabled = true;
            this.ComboBoxWidth.Location = new System.Drawing.Point(62, 49);
            this.ComboBoxWidth.Margin = new System.Windows.Forms.Padding(0);
            this.ComboBoxWidth.Name = "ComboBoxWidth";
            this.ComboBoxWidth.Size = new System.Drawing.Size(94, 23);
            this.ComboBoxWidth.TabIndex = 4;
            this.ComboBoxWidth.SelectedIndexChanged += new System.EventHandler(this.ComboBoxWidth_SelectedIndexChanged);
            this.ComboBoxWidth.DropDownClosed += new System.EventHandler(this.ComboBoxWidth_DropdownClosed);
            this.ComboBoxWidth.Enter += new System.EventHandler(this.ComboBoxWidth_Enter);
            this.ComboBoxWidth.Leave += new System.EventHandler(this.ComboBoxWidth_Leave);
            // 
            // RadioButtonExplicit
            // 
            this.RadioButtonExplicit.AutoSize = true;
            this.RadioButtonExplicit.Location = new System.Drawing.Point(196, 72);
            this.RadioButtonExplicit.Name = "RadioButtonExplicit";
            this.RadioButtonExplicit.Size = new System.Drawing.Size(62, 19);
            this.RadioButtonExplicit.TabIndex = 8;
            this.RadioButtonExplicit.TabStop = true;
            this.RadioButtonExplicit.Text = "Explicit";
            this.RadioButtonExplicit.UseVisualStyleBackColor = true;
            this.RadioButtonExplicit.CheckedChanged += new System.EventHandler(this.RadioButtonExplicit_CheckedChanged);
            // 
            // ComboBoxHeight
            // 
            this.ComboBoxHeight.FormattingEnabled = true;
            this.ComboBoxHeight.Location = new System.Drawing.Point(63, 80);
            this.ComboBoxHeight.Margin = new System.Windows.Forms.Padding(0);
            this.ComboBoxHeight.Name = "ComboBoxHeight";
            this.ComboBoxHeight.Size = new System.Drawing.Size(94, 23);
            this.ComboBoxHeight.TabIndex = 6;
            this.ComboBoxHeight.SelectedIndexChanged += new System.EventHandler(this.ComboBoxHeight_SelectedIndexChanged);
            this.ComboBoxHeight.DropDownClosed += new System.EventHandler(this.ComboBoxHeight_DropdownClosed);
            this.ComboBoxHeight.Enter += new System.EventHandler(this.ComboBoxHeight_Enter);
            this.ComboBoxHeight.Leave += new System.EventHandler(this.ComboBoxHeight_Leave);
            // 
            // RadioButtonPercentage
            // 
            this.RadioButtonPercentage.AutoSize = true;
            this.RadioButtonPercentage.Location = new System.Drawing.Point(196, 51);
            this.RadioButtonPercentage.Name = "RadioButtonPercentage";
            this.RadioButtonPercentage.Size = new System.Drawing.Size(84, 19);
            this.RadioButtonPercentage.TabIndex = 7;
            this.RadioButtonPercentage.TabStop = true;
            this.RadioButtonPercentage.Text = "Percentage";
            this.RadioButtonPercentage.UseVisualStyleBackColor = true;
            this.RadioButtonPercentage.CheckedChanged += new System.EventHandler(this.RadioButtonPercentage_CheckedChanged);
            // 
            // CheckBoxMaintainAspectRatio
            // 
            this.CheckBoxMaintainAspectRatio.Location = new System.Drawing.Point(8, 21);
            this.CheckBoxMaintainAspectRatio.Name = "CheckBoxMaintainAspectRatio";
            this.CheckBoxMaintainAspectRatio.Size = new System.Drawing.Size(161, 28);
            this.CheckBoxMaintainAspectRatio.TabIndex = 12;
            this.CheckBoxMaintainAspectRatio.Text = "Maintain Aspect Ratio";
            this.CheckBoxMaintainAspectRatio.UseVisualStyleBackColor = true;
            // 
            // LabelX
            // 
            this.LabelX.AutoSize = true;
            this.LabelX.Location = new System.Drawing.Point(21, 68);
            this.LabelX.Margin = new System.Windows.Forms.Padding(0);
            this.LabelX.Name = "LabelX";
            this.LabelX.Size = new System.Drawing.Size(12, 15);
            this.LabelX.TabIndex = 5;
            this.LabelX.Text = "x";
            this.LabelX.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // LabelHeight
            // 
            this.LabelHeight.AutoSize = true;
            this.LabelHeight.Location = new System.Drawing.Point(8, 84);
            this.LabelHeight.Name = "LabelHeight";
            this.LabelHeight.Size = new System.Drawing.Size(43, 15);
            this.LabelHeight.TabIndex = 11;
            this.LabelHeight.Text = "Height";
            this.LabelHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // LabelWidth
            // 
            this.LabelWidth.AutoSize = true;
            this.LabelWidth.Location = new System.Drawing.Point(9, 53);
            this.LabelWidth.Name = "LabelWidth";
            this.LabelWidth.Size = new System.Drawing.Size(39, 15);
            this.LabelWidth.TabIndex = 10;
            this.LabelWidth.Text = "Width";
            this.LabelWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // IllustrationAdjustmentsForm
            // 
            this.AcceptButton = this.adjustIllustrationButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(355, 718);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "IllustrationAdjustmentsForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Illustration Adjustments";
            this.TopMost = true;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.IllustrationAdjustmentsForm_FormClosed);
            this.Load += new System.EventHandler(this.IllustrationAdjustmentsForm_Load);
            this.Shown += new System.EventHandler(this.IllustrationAdjustmentsForm_Shown);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.captionGroupBox.ResumeLayout(false);
            this.captionGroupBox.PerformLayout();
            this.flipRotateGroupBox.ResumeLayout(false);
            this.flipRotateGroupBox.PerformLayout();
            this.textWrapGroupBox.ResumeLayout(false);
            this.textWrapGroupBox.PerformLayout();
            this.positionGroupBox.ResumeLayout(false);
            this.positionGroupBox.PerformLayout();
            this.sizeGroupBox.ResumeLayout(false);
            this.sizeGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }

        internal System.Windows.Forms.RadioButton RadioButtonShowCaption;
        internal System.Windows.Forms.RadioButton wrapRadioButton;
        internal System.Windows.Forms.Button ButtonReset;
        internal System.Windows.Forms.RadioButton RadioButtonLines;
        internal System.Windows.Forms.RadioButton RadioButtonColumns;
        internal System.Windows.Forms.RadioButton RadioButtonExplicit;
        internal System.Windows.Forms.RadioButton RadioButtonPercentage;
        internal System.Windows.Forms.CheckBox CheckBoxMaintainAspectRatio;
        internal System.Windows.Forms.ComboBox ComboBoxWidth;
        internal System.Windows.Forms.Label LabelX;
        internal System.Windows.Forms.ComboBox ComboBoxHeight;
        internal System.Windows.Forms.Label LabelHeight;
        internal System.Windows.Forms.Label LabelWidth;
        internal System.Windows.Forms.RadioButton RadioButtonWrapColWide;
        internal System.Windows.Forms.Timer IllustrationTimer;
        internal System.Windows.Forms.RadioButton RadioButtonHideCaption;
        internal System.Windows.Forms.Button adjustIllustrationButton;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private PublishingAssistant.PAForms.Controls.CheckedGroupBox captionGroupBox;
        private PublishingAssistant.PAForms.Controls.CheckedGroupBox flipRotateGroupBox;
        private System.Windows.Forms.RadioButton rotateLeftRadioButton;
        private System.Windows.Forms.RadioButton rotateRightRadioButton;
        private System.Windows.Forms.RadioButton flipVerticalRadioButton;
        private System.Windows.Forms.RadioButton flipHorizontalRadioButton;
        private PublishingAssistant.PAForms.Controls.CheckedGroupBox textWrapGroupBox;
        private PublishingAssistant.PAForms.Controls.CheckedGroupBox positionGroupBox;
        private System.Windows.Forms.RadioButton pageRadioButton;
        private System.Windows.Forms.RadioButton columnRadioButton;
        private System.Windows.Forms.Label horizontalLabel;
        private System.Windows.Forms.Button bottomButton;
        private System.Windows.Forms.Button verticalCenterButton;
        private System.Windows.Forms.Button topButton;
        private System.Windows.Forms.Label verticallabel;
        private System.Windows.Forms.Button rightButton;
        private System.Windows.Forms.Button horizontalCenterButton;
        private System.Windows.Forms.Button leftButton;
        private PublishingAssistant.PAForms.Controls.CheckedGroupBox sizeGroupBox;
    }
}
