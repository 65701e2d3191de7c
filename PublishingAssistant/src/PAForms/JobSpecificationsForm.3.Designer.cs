namespace PublishingAssistant.PAForms
{
	partial class JobSpecificationsForm
	{
		private void InitializeComponentPart10()
		{
			this.linkLabelppConcContinuationChar.Location = new System.Drawing.Point(17, 87);
			this.linkLabelppConcContinuationChar.Margin = new System.Windows.Forms.Padding(0);
			this.linkLabelppConcContinuationChar.Name = "linkLabelppConcContinuationChar";
			this.linkLabelppConcContinuationChar.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppConcContinuationChar.Size = new System.Drawing.Size(80, 30);
			this.linkLabelppConcContinuationChar.TabIndex = 14;
			this.linkLabelppConcContinuationChar.Text = "Continuation Indicator";
			// 
			// ppConcContinuationChar
			// 
			this.ppConcContinuationChar.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppConcContinuationChar.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppConcContinuationChar.Location = new System.Drawing.Point(100, 91);
			this.ppConcContinuationChar.Name = "ppConcContinuationChar";
			this.ppConcContinuationChar.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppConcContinuationChar.Size = new System.Drawing.Size(63, 23);
			this.ppConcContinuationChar.TabIndex = 20;
			// 
			// ppConcContinueKeyword
			// 
			this.ppConcContinueKeyword.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppConcContinueKeyword.AutoSize = true;
			this.ppConcContinueKeyword.Checked = true;
			this.ppConcContinueKeyword.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelConcordance.SetColumnSpan(this.ppConcContinueKeyword, 3);
			this.ppConcContinueKeyword.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppConcContinueKeyword.Location = new System.Drawing.Point(100, 65);
			this.ppConcContinueKeyword.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppConcContinueKeyword.Name = "ppConcContinueKeyword";
			this.ppConcContinueKeyword.Size = new System.Drawing.Size(204, 19);
			this.ppConcContinueKeyword.TabIndex = 22;
			this.ppConcContinueKeyword.Text = "Continue Heading at Column Top";
			this.ppConcContinueKeyword.UseVisualStyleBackColor = true;
			// 
			// linkLabelppConcContinuationCharLoc
			// 
			this.linkLabelppConcContinuationCharLoc.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppConcContinuationCharLoc.AutoSize = true;
			this.linkLabelppConcContinuationCharLoc.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppConcContinuationCharLoc.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppConcContinuationCharLoc.Location = new System.Drawing.Point(215, 87);
			this.linkLabelppConcContinuationCharLoc.Margin = new System.Windows.Forms.Padding(0);
			this.linkLabelppConcContinuationCharLoc.Name = "linkLabelppConcContinuationCharLoc";
			this.linkLabelppConcContinuationCharLoc.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppConcContinuationCharLoc.Size = new System.Drawing.Size(57, 30);
			this.linkLabelppConcContinuationCharLoc.TabIndex = 15;
			this.linkLabelppConcContinuationCharLoc.Text = "Indicator Location";
			// 
			// ppConcContinuationCharLoc
			// 
			this.ppConcContinuationCharLoc.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppConcContinuationCharLoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppConcContinuationCharLoc.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppConcContinuationCharLoc.FormattingEnabled = true;
			this.ppConcContinuationCharLoc.Location = new System.Drawing.Point(275, 91);
			this.ppConcContinuationCharLoc.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppConcContinuationCharLoc.Name = "ppConcContinuationCharLoc";
			this.ppConcContinuationCharLoc.Size = new System.Drawing.Size(96, 23);
			this.ppConcContinuationCharLoc.TabIndex = 19;
			// 
			// groupBoxTypefaceNames
			// 
			this.groupBoxTypefaceNames.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
			this.tableLayoutPanelOther.SetColumnSpan(this.groupBoxTypefaceNames, 3);
			this.groupBoxTypefaceNames.Controls.Add(this.tableLayoutPanelTypeface);
			this.groupBoxTypefaceNames.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxTypefaceNames.Location = new System.Drawing.Point(3, 3);
			this.groupBoxTypefaceNames.Name = "groupBoxTypefaceNames";
			this.groupBoxTypefaceNames.Size = new System.Drawing.Size(811, 209);
			this.groupBoxTypefaceNames.TabIndex = 0;
			this.groupBoxTypefaceNames.TabStop = false;
			this.groupBoxTypefaceNames.Text = "Font Styles";
			// 
			// tableLayoutPanelTypeface
			// 
			this.tableLayoutPanelTypeface.ColumnCount = 10;
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 23.34453F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.0791F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.920904F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.24294F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.757062F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.887006F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.344633F));
			this.tableLayoutPanelTypeface.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.188691F));
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeSkew, 9, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeWeight, 7, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldItalicFontName, 1, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFontName, 1, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFontName, 1, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFontName, 2, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFontName, 2, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldItalicFontName, 2, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFaceName, 3, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFaceName, 3, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldItalicFaceName, 3, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelBodyFonts, 0, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelNotesFonts, 0, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFontNameNotes, 1, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFontNameNotes, 1, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFontNameNotes, 2, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFontNameNotes, 2, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFaceNameNotes, 3, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFaceNameNotes, 3, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeWeight, 6, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeWeight, 6, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldItalicFakeWeight, 6, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeWeightNotes, 6, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeWeightNotes, 6, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeBase, 4, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeBase, 4, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldItalicFakeBase, 4, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeBaseNotes, 4, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeBaseNotes, 4, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeSkew, 8, 0);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeSkew, 8, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldItalicFakeSkew, 8, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppItalicFakeSkewNotes, 8, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.linkLabelppBoldFakeSkewNotes, 8, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeWeight, 7, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldItalicFakeWeight, 7, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeWeightNotes, 7, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeWeightNotes, 7, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeBase, 5, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldItalicFakeBase, 5, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeBaseNotes, 5, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeBaseNotes, 5, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeSkewNotes, 9, 5);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeSkewNotes, 9, 4);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldItalicFakeSkew, 9, 2);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppBoldFakeSkew, 9, 1);
			this.tableLayoutPanelTypeface.Controls.Add(this.ppItalicFakeBase, 5, 0);
			this.tableLayoutPanelTypeface.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelTypeface.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelTypeface.Name = "tableLayoutPanelTypeface";
			this.tableLayoutPanelTypeface.RowCount = 7;
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelTypeface.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelTypeface.Size = new System.Drawing.Size(805, 187);
			this.tableLayoutPanelTypeface.TabIndex = 0;
			// 
			// ppItalicFakeSkew
			// 
			this.ppItalicFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppItalicFakeSkew.ForeColor = System.Drawing.Color.Gray;
			this.ppItalicFakeSkew.Location = new System.Drawing.Point(741, 7);
			this.ppItalicFakeSkew.Name = "ppItalicFakeSkew";
			this.ppItalicFakeSkew.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeSkew.Size = new System.Drawing.Size(57, 23);
			this.ppItalicFakeSkew.TabIndex = 44;
			this.ppItalicFakeSkew.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppItalicFakeWeight
			// 
			this.ppItalicFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppItalicFakeWeight.ForeColor = System.Drawing.Color.Gray;
			this.ppItalicFakeWeight.Location = new System.Drawing.Point(619, 7);
			this.ppItalicFakeWeight.Name = "ppItalicFakeWeight";
			this.ppItalicFakeWeight.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeWeight.Size = new System.Drawing.Size(57, 23);
			this.ppItalicFakeWeight.TabIndex = 35;
			this.ppItalicFakeWeight.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// linkLabelppBoldItalicFontName
			// 
			this.linkLabelppBoldItalicFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldItalicFontName.AutoSize = true;
			this.linkLabelppBoldItalicFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldItalicFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppBoldItalicFontName.Location = new System.Drawing.Point(38, 73);
			this.linkLabelppBoldItalicFontName.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldItalicFontName.Name = "linkLabelppBoldItalicFontName";
			this.linkLabelppBoldItalicFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppBoldItalicFontName.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppBoldItalicFontName.TabIndex = 10;
			this.linkLabelppBoldItalicFontName.Text = "Bold Italic";
			// 
			// linkLabelppBoldFontName
			// 
			this.linkLabelppBoldFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFontName.AutoSize = true;
			this.linkLabelppBoldFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppBoldFontName.Location = new System.Drawing.Point(66, 42);
			this.linkLabelppBoldFontName.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFontName.Name = "linkLabelppBoldFontName";
			this.linkLabelppBoldFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppBoldFontName.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppBoldFontName.TabIndex = 9;
			this.linkLabelppBoldFontName.Text = "Bold";
			// 
			// linkLabelppItalicFontName
			// 
			this.linkLabelppItalicFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFontName.AutoSize = true;
			this.linkLabelppItalicFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppItalicFontName.Location = new System.Drawing.Point(65, 11);
			this.linkLabelppItalicFontName.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFontName.Name = "linkLabelppItalicFontName";
			this.linkLabelppItalicFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppItalicFontName.Size = new System.Drawing.Size(32, 15);
			this.linkLabelppItalicFontName.TabIndex = 8;
			this.linkLabelppItalicFontName.Text = "Italic";
			// 
			// ppItalicFontName
			// 
			this.ppItalicFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppItalicFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppItalicFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFontName.FormattingEnabled = true;
			this.ppItalicFontName.IntegralHeight = false;
			this.ppItalicFontName.Location = new System.Drawing.Point(100, 7);
			this.ppItalicFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFontName.MaxDropDownItems = 20;
			this.ppItalicFontName.Name = "ppItalicFontName";
			this.ppItalicFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFontName.Size = new System.Drawing.Size(142, 23);
			this.ppItalicFontName.TabIndex = 11;
			this.ppItalicFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppItalicFontName.SelectedIndexChanged += new System.EventHandler(this.ppItalicFontName_SelectedIndexChanged);
			this.ppItalicFontName.EnabledChanged += new System.EventHandler(this.ppItalicFontName_EnabledChanged);
			// 
			// ppBoldFontName
			// 
			this.ppBoldFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppBoldFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppBoldFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFontName.FormattingEnabled = true;
			this.ppBoldFontName.IntegralHeight = false;
			this.ppBoldFontName.Location = new System.Drawing.Point(100, 38);
			this.ppBoldFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFontName.MaxDropDownItems = 20;
			this.ppBoldFontName.Name = "ppBoldFontName";
			this.ppBoldFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFontName.Size = new System.Drawing.Size(142, 23);
			this.ppBoldFontName.TabIndex = 12;
			this.ppBoldFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppBoldFontName.SelectedIndexChanged += new System.EventHandler(this.ppBoldFontName_SelectedIndexChanged);
			this.ppBoldFontName.EnabledChanged += new System.EventHandler(this.ppBoldFontName_EnabledChanged);
			// 
			// ppBoldItalicFontName
			// 
			this.ppBoldItalicFontName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppBoldItalicFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldItalicFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppBoldItalicFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldItalicFontName.FormattingEnabled = true;
			this.ppBoldItalicFontName.IntegralHeight = false;
			this.ppBoldItalicFontName.Location = new System.Drawing.Point(100, 69);
			this.ppBoldItalicFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldItalicFontName.MaxDropDownItems = 20;
			this.ppBoldItalicFontName.Name = "ppBoldItalicFontName";
			this.ppBoldItalicFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldItalicFontName.Size = new System.Drawing.Size(142, 23);
			this.ppBoldItalicFontName.TabIndex = 13;
			this.ppBoldItalicFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppBoldItalicFontName.EnabledChanged += new System.EventHandler(this.ppBoldItalicFontName_EnabledChanged);
			// 
			// ppItalicFaceName
			// 
			this.ppItalicFaceName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFaceName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFaceName.FormattingEnabled = true;
			this.ppItalicFaceName.Location = new System.Drawing.Point(265, 7);
			this.ppItalicFaceName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFaceName.Name = "ppItalicFaceName";
			this.ppItalicFaceName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFaceName.Size = new System.Drawing.Size(105, 23);
			this.ppItalicFaceName.TabIndex = 14;
			this.ppItalicFaceName.SelectedIndexChanged += new System.EventHandler(this.ppItalicFaceName_SelectedIndexChanged);
			// 
			// ppBoldFaceName
			// 
			this.ppBoldFaceName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFaceName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFaceName.FormattingEnabled = true;
			this.ppBoldFaceName.Location = new System.Drawing.Point(265, 38);
			this.ppBoldFaceName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFaceName.Name = "ppBoldFaceName";
			this.ppBoldFaceName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFaceName.Size = new System.Drawing.Size(105, 23);
			this.ppBoldFaceName.TabIndex = 15;
			this.ppBoldFaceName.SelectedIndexChanged += new System.EventHandler(this.ppBoldFaceName_SelectedIndexChanged);
			// 
			// ppBoldItalicFaceName
			// 
			this.ppBoldItalicFaceName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldItalicFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldItalicFaceName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldItalicFaceName.FormattingEnabled = true;
			this.ppBoldItalicFaceName.Location = new System.Drawing.Point(265, 69);
			this.ppBoldItalicFaceName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldItalicFaceName.Name = "ppBoldItalicFaceName";
			this.ppBoldItalicFaceName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldItalicFaceName.Size = new System.Drawing.Size(105, 23);
			this.ppBoldItalicFaceName.TabIndex = 16;
			this.ppBoldItalicFaceName.SelectedIndexChanged += new System.EventHandler(this.ppBoldItalicFaceName_SelectedIndexChanged);
			// 
			// linkLabelBodyFonts
			// 
			this.linkLabelBodyFonts.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.linkLabelBodyFonts.AutoSize = true;
			this.linkLabelBodyFonts.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelBodyFonts.ForeColor = System.Drawing.Color.Black;
			this.linkLabelBodyFonts.Location = new System.Drawing.Point(0, 11);
			this.linkLabelBodyFonts.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelBodyFonts.Name = "linkLabelBodyFonts";
			this.linkLabelBodyFonts.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelBodyFonts.Size = new System.Drawing.Size(34, 15);
			this.linkLabelBodyFonts.TabIndex = 17;
			this.linkLabelBodyFonts.Text = "Body";
			// 
			// linkLabelNotesFonts
			// 
			this.linkLabelNotesFonts.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.linkLabelNotesFonts.AutoSize = true;
			this.linkLabelNotesFonts.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelNotesFonts.ForeColor = System.Drawing.Color.Black;
			this.linkLabelNotesFonts.Location = new System.Drawing.Point(0, 124);
			this.linkLabelNotesFonts.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelNotesFonts.Name = "linkLabelNotesFonts";
			this.linkLabelNotesFonts.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelNotesFonts.Size = new System.Drawing.Size(38, 15);
			this.linkLabelNotesFonts.TabIndex = 18;
			this.linkLabelNotesFonts.Text = "Notes";
			// 
			// linkLabelppItalicFontNameNotes
			// 
			this.linkLabelppItalicFontNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFontNameNotes.AutoSize = true;
			this.linkLabelppItalicFontNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFontNameNotes.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppItalicFontNameNotes.Location = new System.Drawing.Point(65, 124);
			this.linkLabelppItalicFontNameNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFontNameNotes.Name = "linkLabelppItalicFontNameNotes";
			this.linkLabelppItalicFontNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppItalicFontNameNotes.Size = new System.Drawing.Size(32, 15);
			this.linkLabelppItalicFontNameNotes.TabIndex = 19;
			this.linkLabelppItalicFontNameNotes.Text = "Italic";
			// 
			// linkLabelppBoldFontNameNotes
			// 
			this.linkLabelppBoldFontNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFontNameNotes.AutoSize = true;
			this.linkLabelppBoldFontNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFontNameNotes.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppBoldFontNameNotes.Location = new System.Drawing.Point(66, 155);
			this.linkLabelppBoldFontNameNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFontNameNotes.Name = "linkLabelppBoldFontNameNotes";
			this.linkLabelppBoldFontNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppBoldFontNameNotes.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppBoldFontNameNotes.TabIndex = 20;
			this.linkLabelppBoldFontNameNotes.Text = "Bold";
			// 
			// ppItalicFontNameNotes
			// 
			this.ppItalicFontNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppItalicFontNameNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFontNameNotes.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppItalicFontNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFontNameNotes.FormattingEnabled = true;
			this.ppItalicFontNameNotes.IntegralHeight = false;
			this.ppItalicFontNameNotes.Location = new System.Drawing.Point(100, 120);
			this.ppItalicFontNameNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFontNameNotes.MaxDropDownItems = 20;
			this.ppItalicFontNameNotes.Name = "ppItalicFontNameNotes";
			this.ppItalicFontNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFontNameNotes.Size = new System.Drawing.Size(142, 23);
			this.ppItalicFontNameNotes.TabIndex = 21;
			this.ppItalicFontNameNotes.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppItalicFontNameNotes.EnabledChanged += new System.EventHandler(this.ppItalicFontNameNotes_EnabledChanged);
			// 
			// ppBoldFontNameNotes
			// 
			this.ppBoldFontNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.ppBoldFontNameNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFontNameNotes.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppBoldFontNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFontNameNotes.FormattingEnabled = true;
			this.ppBoldFontNameNotes.IntegralHeight = false;
			this.ppBoldFontNameNotes.Location = new System.Drawing.Point(100, 151);
			this.ppBoldFontNameNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFontNameNotes.MaxDropDownItems = 20;
			this.ppBoldFontNameNotes.Name = "ppBoldFontNameNotes";
			this.ppBoldFontNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFontNameNotes.Size = new System.Drawing.Size(142, 23);
			this.ppBoldFontNameNotes.TabIndex = 22;
			this.ppBoldFontNameNotes.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppBoldFontNameNotes.EnabledChanged += new System.EventHandler(this.ppBoldFontNameNotes_EnabledChanged);
			// 
			// ppItalicFaceNameNotes
			// 
			this.ppItalicFaceNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFaceNameNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFaceNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFaceNameNotes.FormattingEnabled = true;
			this.ppItalicFaceNameNotes.Location = new System.Drawing.Point(265, 120);
			this.ppItalicFaceNameNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFaceNameNotes.Name = "ppItalicFaceNameNotes";
			this.ppItalicFaceNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFaceNameNotes.Size = new System.Drawing.Size(105, 23);
			this.ppItalicFaceNameNotes.TabIndex = 23;
			this.ppItalicFaceNameNotes.SelectedIndexChanged += new System.EventHandler(this.ppItalicFaceNameNotes_SelectedIndexChanged);
			// 
			// ppBoldFaceNameNotes
			// 
			this.ppBoldFaceNameNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFaceNameNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFaceNameNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFaceNameNotes.FormattingEnabled = true;
			this.ppBoldFaceNameNotes.Location = new System.Drawing.Point(265, 151);
			this.ppBoldFaceNameNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFaceNameNotes.Name = "ppBoldFaceNameNotes";
			this.ppBoldFaceNameNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFaceNameNotes.Size = new System.Drawing.Size(105, 23);
			this.ppBoldFaceNameNotes.TabIndex = 24;
			this.ppBoldFaceNameNotes.SelectedIndexChanged += new System.EventHandler(this.ppBoldFaceNameNotes_SelectedIndexChanged);
			// 
			// linkLabelppItalicFakeWeight
			// 
			this.linkLabelppItalicFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeWeight.AutoSize = true;
			this.linkLabelppItalicFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeWeight.Location = new System.Drawing.Point(571, 11);
			this.linkLabelppItalicFakeWeight.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeWeight.Name = "linkLabelppItalicFakeWeight";
			this.linkLabelppItalicFakeWeight.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppItalicFakeWeight.TabIndex = 25;
			this.linkLabelppItalicFakeWeight.Text = "Weight";
			// 
			// linkLabelppBoldFakeWeight
			// 
			this.linkLabelppBoldFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeWeight.AutoSize = true;
			this.linkLabelppBoldFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeWeight.Location = new System.Drawing.Point(571, 42);
			this.linkLabelppBoldFakeWeight.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeWeight.Name = "linkLabelppBoldFakeWeight";
			this.linkLabelppBoldFakeWeight.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppBoldFakeWeight.TabIndex = 26;
			this.linkLabelppBoldFakeWeight.Text = "Weight";
			// 
			// linkLabelppBoldItalicFakeWeight
			// 
			this.linkLabelppBoldItalicFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldItalicFakeWeight.AutoSize = true;
			this.linkLabelppBoldItalicFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldItalicFakeWeight.Location = new System.Drawing.Point(571, 73);
			this.linkLabelppBoldItalicFakeWeight.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldItalicFakeWeight.Name = "linkLabelppBoldItalicFakeWeight";
			this.linkLabelppBoldItalicFakeWeight.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppBoldItalicFakeWeight.TabIndex = 27;
			this.linkLabelppBoldItalicFakeWeight.Text = "Weight";
			// 
			// linkLabelppItalicFakeWeightNotes
			// 
			this.linkLabelppItalicFakeWeightNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeWeightNotes.AutoSize = true;
			this.linkLabelppItalicFakeWeightNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeWeightNotes.Location = new System.Drawing.Point(571, 124);
			this.linkLabelppItalicFakeWeightNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeWeightNotes.Name = "linkLabelppItalicFakeWeightNotes";
			this.linkLabelppItalicFakeWeightNotes.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppItalicFakeWeightNotes.TabIndex = 28;
			this.linkLabelppItalicFakeWeightNotes.Text = "Weight";
			// 
			// linkLabelppBoldFakeWeightNotes
			// 
			this.linkLabelppBoldFakeWeightNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeWeightNotes.AutoSize = true;
			this.linkLabelppBoldFakeWeightNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeWeightNotes.Location = new System.Drawing.Point(571, 155);
			this.linkLabelppBoldFakeWeightNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeWeightNotes.Name = "linkLabelppBoldFakeWeightNotes";
			this.linkLabelppBoldFakeWeightNotes.Size = new System.Drawing.Size(45, 15);
			this.linkLabelppBoldFakeWeightNotes.TabIndex = 29;
			this.linkLabelppBoldFakeWeightNotes.Text = "Weight";
			// 
			// linkLabelppItalicFakeBase
			// 
			this.linkLabelppItalicFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeBase.AutoSize = true;
			this.linkLabelppItalicFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeBase.Location = new System.Drawing.Point(408, 11);
			this.linkLabelppItalicFakeBase.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeBase.Name = "linkLabelppItalicFakeBase";
			this.linkLabelppItalicFakeBase.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppItalicFakeBase.TabIndex = 25;
			this.linkLabelppItalicFakeBase.Text = "Base";
			// 
			// linkLabelppBoldFakeBase
			// 
			this.linkLabelppBoldFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeBase.AutoSize = true;
			this.linkLabelppBoldFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeBase.Location = new System.Drawing.Point(408, 42);
			this.linkLabelppBoldFakeBase.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeBase.Name = "linkLabelppBoldFakeBase";
			this.linkLabelppBoldFakeBase.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppBoldFakeBase.TabIndex = 26;
			this.linkLabelppBoldFakeBase.Text = "Base";
			// 
			// linkLabelppBoldItalicFakeBase
			// 
			this.linkLabelppBoldItalicFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldItalicFakeBase.AutoSize = true;
			this.linkLabelppBoldItalicFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldItalicFakeBase.Location = new System.Drawing.Point(408, 73);
			this.linkLabelppBoldItalicFakeBase.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldItalicFakeBase.Name = "linkLabelppBoldItalicFakeBase";
			this.linkLabelppBoldItalicFakeBase.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppBoldItalicFakeBase.TabIndex = 27;
			this.linkLabelppBoldItalicFakeBase.Text = "Base";
			// 
			// linkLabelppItalicFakeBaseNotes
			// 
			this.linkLabelppItalicFakeBaseNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeBaseNotes.AutoSize = true;
			this.linkLabelppItalicFakeBaseNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeBaseNotes.Location = new System.Drawing.Point(408, 124);
			this.linkLabelppItalicFakeBaseNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeBaseNotes.Name = "linkLabelppItalicFakeBaseNotes";
			this.linkLabelppItalicFakeBaseNotes.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppItalicFakeBaseNotes.TabIndex = 28;
			this.linkLabelppItalicFakeBaseNotes.Text = "Base";
			// 
			// linkLabelppBoldFakeBaseNotes
			// 
			this.linkLabelppBoldFakeBaseNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeBaseNotes.AutoSize = true;
			this.linkLabelppBoldFakeBaseNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeBaseNotes.Location = new System.Drawing.Point(408, 155);
			this.linkLabelppBoldFakeBaseNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeBaseNotes.Name = "linkLabelppBoldFakeBaseNotes";
			this.linkLabelppBoldFakeBaseNotes.Size = new System.Drawing.Size(31, 15);
			this.linkLabelppBoldFakeBaseNotes.TabIndex = 29;
			this.linkLabelppBoldFakeBaseNotes.Text = "Base";
			// 
			// linkLabelppItalicFakeSkew
			// 
			this.linkLabelppItalicFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeSkew.AutoSize = true;
			this.linkLabelppItalicFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeSkew.Location = new System.Drawing.Point(704, 11);
			this.linkLabelppItalicFakeSkew.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeSkew.Name = "linkLabelppItalicFakeSkew";
			this.linkLabelppItalicFakeSkew.Size = new System.Drawing.Size(34, 15);
			this.linkLabelppItalicFakeSkew.TabIndex = 30;
			this.linkLabelppItalicFakeSkew.Text = "Skew";
			// 
			// linkLabelppBoldFakeSkew
			// 
			this.linkLabelppBoldFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeSkew.AutoSize = true;
			this.linkLabelppBoldFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeSkew.Location = new System.Drawing.Point(704, 42);
			this.linkLabelppBoldFakeSkew.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeSkew.Name = "linkLabelppBoldFakeSkew";
			this.linkLabelppBoldFakeSkew.Size = new System.Drawing.Size(34, 15);
			this.linkLabelppBoldFakeSkew.TabIndex = 31;
			this.linkLabelppBoldFakeSkew.Text = "Skew";
			// 
			// linkLabelppBoldItalicFakeSkew
			// 
			this.linkLabelppBoldItalicFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldItalicFakeSkew.AutoSize = true;
			this.linkLabelppBoldItalicFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldItalicFakeSkew.Location = new System.Drawing.Point(704, 73);
			this.linkLabelppBoldItalicFakeSkew.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldItalicFakeSkew.Name = "linkLabelppBoldItalicFakeSkew";
			this.linkLabelppBoldItalicFakeSkew.Size = new System.Drawing.Size(34, 15);
			this.linkLabelppBoldItalicFakeSkew.TabIndex = 32;
			this.linkLabelppBoldItalicFakeSkew.Text = "Skew";
			// 
			// linkLabelppItalicFakeSkewNotes
			// 
			this.linkLabelppItalicFakeSkewNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppItalicFakeSkewNotes.AutoSize = true;
			this.linkLabelppItalicFakeSkewNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppItalicFakeSkewNotes.Location = new System.Drawing.Point(704, 124);
			this.linkLabelppItalicFakeSkewNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppItalicFakeSkewNotes.Name = "linkLabelppItalicFakeSkewNotes";
			this.linkLabelppItalicFakeSkewNotes.Size = new System.Drawing.Size(34, 15);
			this.linkLabelppItalicFakeSkewNotes.TabIndex = 33;
			this.linkLabelppItalicFakeSkewNotes.Text = "Skew";
			// 
			// linkLabelppBoldFakeSkewNotes
			// 
			this.linkLabelppBoldFakeSkewNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppBoldFakeSkewNotes.AutoSize = true;
			this.linkLabelppBoldFakeSkewNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppBoldFakeSkewNotes.Location = new System.Drawing.Point(704, 155);
			this.linkLabelppBoldFakeSkewNotes.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppBoldFakeSkewNotes.Name = "linkLabelppBoldFakeSkewNotes";
			this.linkLabelppBoldFakeSkewNotes.Size = new System.Drawing.Size(34, 15);
			this.linkLabelppBoldFakeSkewNotes.TabIndex = 34;
			this.linkLabelppBoldFakeSkewNotes.Text = "Skew";
			// 
			// ppBoldFakeWeight
			// 
			this.ppBoldFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldFakeWeight.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldFakeWeight.Location = new System.Drawing.Point(619, 38);
			this.ppBoldFakeWeight.Name = "ppBoldFakeWeight";
			this.ppBoldFakeWeight.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeWeight.Size = new System.Drawing.Size(57, 23);
			this.ppBoldFakeWeight.TabIndex = 36;
			this.ppBoldFakeWeight.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppBoldItalicFakeWeight
			// 
			this.ppBoldItalicFakeWeight.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldItalicFakeWeight.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldItalicFakeWeight.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldItalicFakeWeight.Location = new System.Drawing.Point(619, 69);
			this.ppBoldItalicFakeWeight.Name = "ppBoldItalicFakeWeight";
			this.ppBoldItalicFakeWeight.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldItalicFakeWeight.Size = new System.Drawing.Size(57, 23);
			this.ppBoldItalicFakeWeight.TabIndex = 37;
			this.ppBoldItalicFakeWeight.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppItalicFakeWeightNotes
			// 
			this.ppItalicFakeWeightNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeWeightNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppItalicFakeWeightNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppItalicFakeWeightNotes.Location = new System.Drawing.Point(619, 120);
			this.ppItalicFakeWeightNotes.Name = "ppItalicFakeWeightNotes";
			this.ppItalicFakeWeightNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeWeightNotes.Size = new System.Drawing.Size(57, 23);
			this.ppItalicFakeWeightNotes.TabIndex = 38;
			this.ppItalicFakeWeightNotes.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppBoldFakeWeightNotes
			// 
			this.ppBoldFakeWeightNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeWeightNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldFakeWeightNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldFakeWeightNotes.Location = new System.Drawing.Point(619, 151);
			this.ppBoldFakeWeightNotes.Name = "ppBoldFakeWeightNotes";
			this.ppBoldFakeWeightNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeWeightNotes.Size = new System.Drawing.Size(57, 23);
			this.ppBoldFakeWeightNotes.TabIndex = 39;
			this.ppBoldFakeWeightNotes.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppBoldFakeBase
			// 
			this.ppBoldFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFakeBase.FormattingEnabled = true;
			this.ppBoldFakeBase.Location = new System.Drawing.Point(442, 38);
			this.ppBoldFakeBase.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFakeBase.Name = "ppBoldFakeBase";
			this.ppBoldFakeBase.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeBase.Size = new System.Drawing.Size(85, 23);
			this.ppBoldFakeBase.TabIndex = 15;
			// 
			// ppBoldItalicFakeBase
			// 
			this.ppBoldItalicFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldItalicFakeBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldItalicFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldItalicFakeBase.FormattingEnabled = true;
			this.ppBoldItalicFakeBase.Location = new System.Drawing.Point(442, 69);
			this.ppBoldItalicFakeBase.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldItalicFakeBase.Name = "ppBoldItalicFakeBase";
			this.ppBoldItalicFakeBase.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldItalicFakeBase.Size = new System.Drawing.Size(85, 23);
			this.ppBoldItalicFakeBase.TabIndex = 16;
			// 
			// ppItalicFakeBaseNotes
			// 
			this.ppItalicFakeBaseNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeBaseNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFakeBaseNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFakeBaseNotes.FormattingEnabled = true;
			this.ppItalicFakeBaseNotes.Location = new System.Drawing.Point(442, 120);
			this.ppItalicFakeBaseNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFakeBaseNotes.Name = "ppItalicFakeBaseNotes";
			this.ppItalicFakeBaseNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeBaseNotes.Size = new System.Drawing.Size(85, 23);
			this.ppItalicFakeBaseNotes.TabIndex = 23;
			// 
			// ppBoldFakeBaseNotes
			// 
			this.ppBoldFakeBaseNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeBaseNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppBoldFakeBaseNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppBoldFakeBaseNotes.FormattingEnabled = true;
			this.ppBoldFakeBaseNotes.Location = new System.Drawing.Point(442, 151);
			this.ppBoldFakeBaseNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppBoldFakeBaseNotes.Name = "ppBoldFakeBaseNotes";
			this.ppBoldFakeBaseNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeBaseNotes.Size = new System.Drawing.Size(85, 23);
			this.ppBoldFakeBaseNotes.TabIndex = 24;
			// 
			// ppBoldFakeSkewNotes
			// 
			this.ppBoldFakeSkewNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeSkewNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldFakeSkewNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldFakeSkewNotes.Location = new System.Drawing.Point(741, 151);
			this.ppBoldFakeSkewNotes.Name = "ppBoldFakeSkewNotes";
			this.ppBoldFakeSkewNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeSkewNotes.Size = new System.Drawing.Size(57, 23);
			this.ppBoldFakeSkewNotes.TabIndex = 40;
			this.ppBoldFakeSkewNotes.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppItalicFakeSkewNotes
			// 
			this.ppItalicFakeSkewNotes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeSkewNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppItalicFakeSkewNotes.ForeColor = System.Drawing.Color.Gray;
			this.ppItalicFakeSkewNotes.Location = new System.Drawing.Point(741, 120);
			this.ppItalicFakeSkewNotes.Name = "ppItalicFakeSkewNotes";
			this.ppItalicFakeSkewNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeSkewNotes.Size = new System.Drawing.Size(57, 23);
			this.ppItalicFakeSkewNotes.TabIndex = 41;
			this.ppItalicFakeSkewNotes.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppBoldItalicFakeSkew
			// 
			this.ppBoldItalicFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldItalicFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldItalicFakeSkew.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldItalicFakeSkew.Location = new System.Drawing.Point(741, 69);
			this.ppBoldItalicFakeSkew.Name = "ppBoldItalicFakeSkew";
			this.ppBoldItalicFakeSkew.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldItalicFakeSkew.Size = new System.Drawing.Size(57, 23);
			this.ppBoldItalicFakeSkew.TabIndex = 42;
			this.ppBoldItalicFakeSkew.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppBoldFakeSkew
			// 
			this.ppBoldFakeSkew.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppBoldFakeSkew.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppBoldFakeSkew.ForeColor = System.Drawing.Color.Gray;
			this.ppBoldFakeSkew.Location = new System.Drawing.Point(741, 38);
			this.ppBoldFakeSkew.Name = "ppBoldFakeSkew";
			this.ppBoldFakeSkew.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppBoldFakeSkew.Size = new System.Drawing.Size(57, 23);
			this.ppBoldFakeSkew.TabIndex = 43;
			this.ppBoldFakeSkew.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppItalicFakeBase
			// 
			this.ppItalicFakeBase.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppItalicFakeBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppItalicFakeBase.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppItalicFakeBase.FormattingEnabled = true;
			this.ppItalicFakeBase.Location = new System.Drawing.Point(442, 7);
			this.ppItalicFakeBase.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppItalicFakeBase.Name = "ppItalicFakeBase";
			this.ppItalicFakeBase.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppItalicFakeBase.Size = new System.Drawing.Size(85, 23);
			this.ppItalicFakeBase.TabIndex = 14;
			// 
			// groupBoxIllustrations
			// 
			this.groupBoxIllustrations.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
			this.groupBoxIllustrations.Controls.Add(this.tableLayoutPanelIllustrations);
			this.groupBoxIllustrations.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxIllustrations.Location = new System.Drawing.Point(3, 219);
			this.groupBoxIllustrations.Name = "groupBoxIllustrations";
			this.groupBoxIllustrations.Size = new System.Drawing.Size(397, 127);
			this.groupBoxIllustrations.TabIndex = 1;
			this.groupBoxIllustrations.TabStop = false;
			this.groupBoxIllustrations.Text = "Illustrations";
			// 
			// tableLayoutPanelIllustrations
			// 
			this.tableLayoutPanelIllustrations.ColumnCount = 3;
			this.tableLayoutPanelIllustrations.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45F));
			this.tableLayoutPanelIllustrations.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.tableLayoutPanelIllustrations.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelIllustrations.Controls.Add(this.linkLabelppImageToCaptionSpace, 1, 1);
			this.tableLayoutPanelIllustrations.Controls.Add(this.ppImageToCaptionSpace, 2, 1);
			this.tableLayoutPanelIllustrations.Controls.Add(this.ppHideCaptions, 0, 0);
			this.tableLayoutPanelIllustrations.Controls.Add(this.ppShowFigReference, 1, 2);
			this.tableLayoutPanelIllustrations.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelIllustrations.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelIllustrations.Name = "tableLayoutPanelIllustrations";
			this.tableLayoutPanelIllustrations.RowCount = 4;
			this.tableLayoutPanelIllustrations.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			this.tableLayoutPanelIllustrations.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			this.tableLayoutPanelIllustrations.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.tableLayoutPanelIllustrations.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelIllustrations.Size = new System.Drawing.Size(391, 105);
			this.tableLayoutPanelIllustrations.TabIndex = 1;
			// 
			// linkLabelppImageToCaptionSpace
			// 
			this.linkLabelppImageToCaptionSpace.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.linkLabelppImageToCaptionSpace.AutoSize = true;
			this.linkLabelppImageToCaptionSpace.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppImageToCaptionSpace.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppImageToCaptionSpace.Location = new System.Drawing.Point(45, 42);
			this.linkLabelppImageToCaptionSpace.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
			this.linkLabelppImageToCaptionSpace.Name = "linkLabelppImageToCaptionSpace";
			this.linkLabelppImageToCaptionSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppImageToCaptionSpace.Size = new System.Drawing.Size(213, 15);
			this.linkLabelppImageToCaptionSpace.TabIndex = 9;
			this.linkLabelppImageToCaptionSpace.Text = "Space Between Illustration and Caption";
			// 
			// ppImageToCaptionSpace
			// 
			this.ppImageToCaptionSpace.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppImageToCaptionSpace.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppImageToCaptionSpace.ForeColor = System.Drawing.Color.Gray;
			this.ppImageToCaptionSpace.Location = new System.Drawing.Point(261, 38);
			this.ppImageToCaptionSpace.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppImageToCaptionSpace.Name = "ppImageToCaptionSpace";
			this.ppImageToCaptionSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppImageToCaptionSpace.Size = new System.Drawing.Size(90, 23);
			this.ppImageToCaptionSpace.TabIndex = 12;
			this.ppImageToCaptionSpace.Validating += new System.ComponentModel.CancelEventHandler(MeasurementTextBox_Validating);
			// 
			// ppHideCaptions
			// 
			this.ppHideCaptions.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppHideCaptions.AutoSize = true;
			this.ppHideCaptions.Checked = true;
			this.ppHideCaptions.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelIllustrations.SetColumnSpan(this.ppHideCaptions, 2);
			this.ppHideCaptions.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHideCaptions.Location = new System.Drawing.Point(3, 10);
			this.ppHideCaptions.Name = "ppHideCaptions";
			this.ppHideCaptions.Size = new System.Drawing.Size(101, 19);
			this.ppHideCaptions.TabIndex = 14;
			this.ppHideCaptions.Text = "Hide Captions";
			this.ppHideCaptions.UseVisualStyleBackColor = true;
			this.ppHideCaptions.CheckedChanged += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// ppShowFigReference
			// 
			this.ppShowFigReference.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.ppShowFigReference.AutoSize = true;
			this.ppShowFigReference.Checked = true;
			this.ppShowFigReference.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelIllustrations.SetColumnSpan(this.ppShowFigReference, 2);
			this.ppShowFigReference.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppShowFigReference.Location = new System.Drawing.Point(48, 72);
			this.ppShowFigReference.Name = "ppShowFigReference";
		}
	}
}
