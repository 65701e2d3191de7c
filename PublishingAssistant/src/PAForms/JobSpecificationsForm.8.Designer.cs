using System.Windows.Forms;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm
	{
		private void InitializeComponentPart3()
		{
			labelPageColumns.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
			labelPageColumns.Location = new System.Drawing.Point(3, 90);
			labelPageColumns.Name = "labelPageColumns";
			labelPageColumns.Size = new System.Drawing.Size(54, 15);
			labelPageColumns.TabIndex = 62;
			labelPageColumns.Text = "Columns";
			//
			// labelPageMargins
			//
			labelPageMargins.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			labelPageMargins.AutoSize = true;
			tableLayoutPanelPage.SetColumnSpan(labelPageMargins, 2);
			labelPageMargins.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
			labelPageMargins.Location = new System.Drawing.Point(3, 300);
			labelPageMargins.Name = "labelPageMargins";
			labelPageMargins.Size = new System.Drawing.Size(51, 15);
			labelPageMargins.TabIndex = 63;
			labelPageMargins.Text = "Margins";
			//
			// linkLabelppMarginOutside
			//
			linkLabelppMarginOutside.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppMarginOutside.AutoSize = true;
			linkLabelppMarginOutside.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppMarginOutside.ForeColor = System.Drawing.Color.Black;
			linkLabelppMarginOutside.Location = new System.Drawing.Point(66, 468);
			linkLabelppMarginOutside.Margin = new Padding(3, 0, 3, 7);
			linkLabelppMarginOutside.Name = "linkLabelppMarginOutside";
			linkLabelppMarginOutside.RightToLeft = RightToLeft.No;
			linkLabelppMarginOutside.Size = new System.Drawing.Size(48, 15);
			linkLabelppMarginOutside.TabIndex = 57;
			linkLabelppMarginOutside.Text = "Outside";
			//
			// ppMarginOutside
			//
			ppMarginOutside.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppMarginOutside.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppMarginOutside.ForeColor = System.Drawing.Color.Gray;
			ppMarginOutside.Location = new System.Drawing.Point(120, 464);
			ppMarginOutside.Margin = new Padding(3, 3, 20, 3);
			ppMarginOutside.Name = "ppMarginOutside";
			ppMarginOutside.RightToLeft = RightToLeft.No;
			ppMarginOutside.Size = new System.Drawing.Size(90, 23);
			ppMarginOutside.TabIndex = 56;
			ppMarginOutside.Leave += ppDiglotSecondaryProjectColWidth_Leave;
			ppMarginOutside.Validating += MeasurementTextBox_Validating;
			//
			// ppMarginInside
			//
			ppMarginInside.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppMarginInside.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppMarginInside.ForeColor = System.Drawing.Color.Gray;
			ppMarginInside.Location = new System.Drawing.Point(120, 429);
			ppMarginInside.Margin = new Padding(3, 3, 20, 3);
			ppMarginInside.Name = "ppMarginInside";
			ppMarginInside.RightToLeft = RightToLeft.No;
			ppMarginInside.Size = new System.Drawing.Size(90, 23);
			ppMarginInside.TabIndex = 55;
			ppMarginInside.Leave += ppDiglotSecondaryProjectColWidth_Leave;
			ppMarginInside.Validating += MeasurementTextBox_Validating;
			//
			// tableLayoutPanelMarginBottom
			//
			tableLayoutPanelMarginBottom.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
			tableLayoutPanelMarginBottom.ColumnCount = 2;
			tableLayoutPanelMarginBottom.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelMarginBottom.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			tableLayoutPanelMarginBottom.Controls.Add(checkBoxAdjustBottomMargin, 1, 0);
			tableLayoutPanelMarginBottom.Controls.Add(ppMarginBottom, 0, 0);
			tableLayoutPanelMarginBottom.Location = new System.Drawing.Point(117, 385);
			tableLayoutPanelMarginBottom.Margin = new Padding(0);
			tableLayoutPanelMarginBottom.Name = "tableLayoutPanelMarginBottom";
			tableLayoutPanelMarginBottom.RowCount = 1;
			tableLayoutPanelMarginBottom.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanelMarginBottom.RowStyles.Add(new RowStyle(SizeType.Absolute, 35F));
			tableLayoutPanelMarginBottom.Size = new System.Drawing.Size(113, 35);
			tableLayoutPanelMarginBottom.TabIndex = 62;
			//
			// checkBoxAdjustBottomMargin
			//
			checkBoxAdjustBottomMargin.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left));
			checkBoxAdjustBottomMargin.AutoSize = true;
			checkBoxAdjustBottomMargin.Location = new System.Drawing.Point(96, 18);
			checkBoxAdjustBottomMargin.Name = "checkBoxAdjustBottomMargin";
			checkBoxAdjustBottomMargin.RightToLeft = RightToLeft.No;
			checkBoxAdjustBottomMargin.Size = new System.Drawing.Size(14, 14);
			checkBoxAdjustBottomMargin.TabIndex = 55;
			checkBoxAdjustBottomMargin.UseVisualStyleBackColor = true;
			checkBoxAdjustBottomMargin.CheckedChanged += checkBoxAdjustBottomMargin_CheckedChanged;
			//
			// ppMarginBottom
			//
			ppMarginBottom.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppMarginBottom.ForeColor = System.Drawing.Color.Gray;
			ppMarginBottom.Location = new System.Drawing.Point(3, 9);
			ppMarginBottom.Margin = new Padding(3, 3, 0, 3);
			ppMarginBottom.Name = "ppMarginBottom";
			ppMarginBottom.RightToLeft = RightToLeft.No;
			ppMarginBottom.Size = new System.Drawing.Size(90, 23);
			ppMarginBottom.TabIndex = 54;
			ppMarginBottom.Validating += MeasurementTextBox_Validating;
			//
			// tableLayoutPanelMarginTop
			//
			tableLayoutPanelMarginTop.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
			tableLayoutPanelMarginTop.ColumnCount = 2;
			tableLayoutPanelMarginTop.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelMarginTop.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			tableLayoutPanelMarginTop.Controls.Add(checkBoxAdjustTopMargin, 1, 0);
			tableLayoutPanelMarginTop.Controls.Add(ppMarginTop, 0, 0);
			tableLayoutPanelMarginTop.Location = new System.Drawing.Point(117, 350);
			tableLayoutPanelMarginTop.Margin = new Padding(0);
			tableLayoutPanelMarginTop.Name = "tableLayoutPanelMarginTop";
			tableLayoutPanelMarginTop.RowCount = 1;
			tableLayoutPanelMarginTop.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanelMarginTop.RowStyles.Add(new RowStyle(SizeType.Absolute, 35F));
			tableLayoutPanelMarginTop.Size = new System.Drawing.Size(113, 35);
			tableLayoutPanelMarginTop.TabIndex = 64;
			//
			// checkBoxAdjustTopMargin
			//
			checkBoxAdjustTopMargin.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left));
			checkBoxAdjustTopMargin.AutoSize = true;
			checkBoxAdjustTopMargin.Location = new System.Drawing.Point(96, 18);
			checkBoxAdjustTopMargin.Name = "checkBoxAdjustTopMargin";
			checkBoxAdjustTopMargin.RightToLeft = RightToLeft.No;
			checkBoxAdjustTopMargin.Size = new System.Drawing.Size(14, 14);
			checkBoxAdjustTopMargin.TabIndex = 53;
			checkBoxAdjustTopMargin.UseVisualStyleBackColor = true;
			checkBoxAdjustTopMargin.CheckedChanged += checkBoxAdjustTopMargin_CheckedChanged;
			//
			// ppMarginTop
			//
			ppMarginTop.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppMarginTop.ForeColor = System.Drawing.Color.Gray;
			ppMarginTop.Location = new System.Drawing.Point(3, 9);
			ppMarginTop.Margin = new Padding(3, 3, 0, 3);
			ppMarginTop.Name = "ppMarginTop";
			ppMarginTop.RightToLeft = RightToLeft.No;
			ppMarginTop.Size = new System.Drawing.Size(90, 23);
			ppMarginTop.TabIndex = 52;
			ppMarginTop.Validating += MeasurementTextBox_Validating;
			//
			// linkLabelppMarginInside
			//
			linkLabelppMarginInside.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppMarginInside.AutoSize = true;
			linkLabelppMarginInside.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppMarginInside.ForeColor = System.Drawing.Color.Black;
			linkLabelppMarginInside.Location = new System.Drawing.Point(76, 433);
			linkLabelppMarginInside.Margin = new Padding(3, 0, 3, 7);
			linkLabelppMarginInside.Name = "linkLabelppMarginInside";
			linkLabelppMarginInside.RightToLeft = RightToLeft.No;
			linkLabelppMarginInside.Size = new System.Drawing.Size(38, 15);
			linkLabelppMarginInside.TabIndex = 53;
			linkLabelppMarginInside.Text = "Inside";
			//
			// linkLabelppMarginTop
			//
			linkLabelppMarginTop.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppMarginTop.AutoSize = true;
			linkLabelppMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppMarginTop.ForeColor = System.Drawing.Color.Black;
			linkLabelppMarginTop.Location = new System.Drawing.Point(88, 363);
			linkLabelppMarginTop.Margin = new Padding(3, 0, 3, 7);
			linkLabelppMarginTop.Name = "linkLabelppMarginTop";
			linkLabelppMarginTop.RightToLeft = RightToLeft.No;
			linkLabelppMarginTop.Size = new System.Drawing.Size(26, 15);
			linkLabelppMarginTop.TabIndex = 24;
			linkLabelppMarginTop.Text = "Top";
			//
			// linkLabelppMarginBottom
			//
			linkLabelppMarginBottom.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppMarginBottom.AutoSize = true;
			linkLabelppMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppMarginBottom.ForeColor = System.Drawing.Color.Black;
			linkLabelppMarginBottom.Location = new System.Drawing.Point(67, 398);
			linkLabelppMarginBottom.Margin = new Padding(3, 0, 3, 7);
			linkLabelppMarginBottom.Name = "linkLabelppMarginBottom";
			linkLabelppMarginBottom.RightToLeft = RightToLeft.No;
			linkLabelppMarginBottom.Size = new System.Drawing.Size(47, 15);
			linkLabelppMarginBottom.TabIndex = 25;
			linkLabelppMarginBottom.Text = "Bottom";
			//
			// buttonEditPageLayout
			//
			buttonEditPageLayout.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			tableLayoutPanelPage.SetColumnSpan(buttonEditPageLayout, 2);
			buttonEditPageLayout.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			buttonEditPageLayout.Location = new System.Drawing.Point(3, 499);
			buttonEditPageLayout.Margin = new Padding(3, 3, 20, 3);
			buttonEditPageLayout.Name = "buttonEditPageLayout";
			buttonEditPageLayout.Size = new System.Drawing.Size(207, 23);
			buttonEditPageLayout.TabIndex = 98;
			buttonEditPageLayout.Text = "Edit Page Layout...";
			buttonEditPageLayout.UseVisualStyleBackColor = true;
			buttonEditPageLayout.Click += ButtonEditSbLayout_Click;
			//
			// groupBoxTextBasics
			//
			groupBoxTextBasics.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)))));
			groupBoxTextBasics.Controls.Add(tableLayoutPanelText);
			groupBoxTextBasics.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
			groupBoxTextBasics.Location = new System.Drawing.Point(255, 3);
			groupBoxTextBasics.Name = "groupBoxTextBasics";
			groupBoxTextBasics.Size = new System.Drawing.Size(559, 391);
			groupBoxTextBasics.TabIndex = 81;
			groupBoxTextBasics.TabStop = false;
			groupBoxTextBasics.Text = "Text";
			//
			// tableLayoutPanelText
			//
			tableLayoutPanelText.ColumnCount = 5;
			tableLayoutPanelText.ColumnStyles.Add(new ColumnStyle());
			tableLayoutPanelText.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 42.85714F));
			tableLayoutPanelText.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 28.57142F));
			tableLayoutPanelText.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 14.28572F));
			tableLayoutPanelText.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 14.28572F));
			tableLayoutPanelText.Controls.Add(linkLabelppRunningHeaderSpaceBelow, 2, 3);
			tableLayoutPanelText.Controls.Add(ppFontName, 1, 4);
			tableLayoutPanelText.Controls.Add(ppFontRunningHeaderName, 1, 2);
			tableLayoutPanelText.Controls.Add(linkLabelHeader, 0, 2);
			tableLayoutPanelText.Controls.Add(linkLabelFont, 1, 1);
			tableLayoutPanelText.Controls.Add(linkLabelSize, 3, 1);
			tableLayoutPanelText.Controls.Add(linkLabelLeading, 4, 1);
			tableLayoutPanelText.Controls.Add(linkLabelBody, 0, 4);
			tableLayoutPanelText.Controls.Add(ppFontRunningHeaderSize, 3, 2);
			tableLayoutPanelText.Controls.Add(ppFontSize, 3, 4);
			tableLayoutPanelText.Controls.Add(ppSpacingInterlineHeader, 4, 2);
			tableLayoutPanelText.Controls.Add(ppMinSpaceBetweenBodyAndNotes, 4, 5);
			tableLayoutPanelText.Controls.Add(tableLayoutPanelSpaceBelow, 4, 3);
			tableLayoutPanelText.Controls.Add(tableLayoutPanelBodyLeading, 4, 4);
			tableLayoutPanelText.Controls.Add(linkLabelStyle, 2, 1);
			tableLayoutPanelText.Controls.Add(ppFontRunningHeaderStyle, 2, 2);
			tableLayoutPanelText.Controls.Add(ppFontStyle, 2, 4);
			tableLayoutPanelText.Controls.Add(linkLabelppChineseJapaneseLayout, 2, 0);
			tableLayoutPanelText.Controls.Add(ppChineseJapaneseLayout, 3, 0);
			tableLayoutPanelText.Controls.Add(linkLabelppHasFooter, 0, 14);
			tableLayoutPanelText.Controls.Add(ppHasFooter, 1, 14);
			tableLayoutPanelText.Controls.Add(linkLabelppLineAki, 2, 6);
			tableLayoutPanelText.Controls.Add(linkLabelppMinSpaceBetweenBodyAndNotes, 1, 5);
			tableLayoutPanelText.Controls.Add(ppLineAki, 4, 6);
			tableLayoutPanelText.Controls.Add(ppCharacterAki, 4, 7);
			tableLayoutPanelText.Controls.Add(linkLabelppGridLines, 3, 8);
			tableLayoutPanelText.Controls.Add(ppGridLines, 4, 8);
			tableLayoutPanelText.Controls.Add(linkLabelppGridCharacters, 1, 8);
			tableLayoutPanelText.Controls.Add(ppGridCharacters, 2, 8);
			tableLayoutPanelText.Controls.Add(linkLabelppCharacterAki, 1, 7);
			tableLayoutPanelText.Controls.Add(linkLabelNotes, 0, 9);
			tableLayoutPanelText.Controls.Add(ppFontNoteName, 1, 9);
			tableLayoutPanelText.Controls.Add(ppFontNoteStyle, 2, 9);
			tableLayoutPanelText.Controls.Add(ppFontSizeNotes, 3, 9);
			tableLayoutPanelText.Controls.Add(ppSpacingInterlineNotes, 4, 9);
			tableLayoutPanelText.Controls.Add(ppDescenderPadding, 4, 10);
			tableLayoutPanelText.Controls.Add(ppNoteFrameBottomOffset, 4, 11);
			tableLayoutPanelText.Controls.Add(linkLabelppDescenderPadding, 2, 10);
			tableLayoutPanelText.Controls.Add(linkLabelppNoteFrameBottomOffset, 2, 11);
			tableLayoutPanelText.Controls.Add(linkLabelppLineAkiNotes, 2, 12);
			tableLayoutPanelText.Controls.Add(ppLineAkiNotes, 4, 12);
			tableLayoutPanelText.Controls.Add(linkLabelppCharacterAkiNotes, 1, 13);
			tableLayoutPanelText.Controls.Add(ppCharacterAkiNotes, 4, 13);
			tableLayoutPanelText.Controls.Add(uiHeaderLocationFlowLayoutPanel, 1, 3);
			tableLayoutPanelText.Dock = DockStyle.Fill;
			tableLayoutPanelText.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelText.Name = "tableLayoutPanelText";
			tableLayoutPanelText.RowCount = 16;
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelText.RowStyles.Add(new RowStyle(SizeType.AutoSize));
			tableLayoutPanelText.Size = new System.Drawing.Size(553, 369);
			tableLayoutPanelText.TabIndex = 2;
			//
			// linkLabelppRunningHeaderSpaceBelow
			//
			linkLabelppRunningHeaderSpaceBelow.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppRunningHeaderSpaceBelow.AutoSize = true;
			tableLayoutPanelText.SetColumnSpan(linkLabelppRunningHeaderSpaceBelow, 2);
			linkLabelppRunningHeaderSpaceBelow.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppRunningHeaderSpaceBelow.ForeColor = System.Drawing.Color.Black;
			linkLabelppRunningHeaderSpaceBelow.Location = new System.Drawing.Point(297, 82);
			linkLabelppRunningHeaderSpaceBelow.Margin = new Padding(3, 0, 3, 7);
			linkLabelppRunningHeaderSpaceBelow.Name = "linkLabelppRunningHeaderSpaceBelow";
			linkLabelppRunningHeaderSpaceBelow.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderSpaceBelow.Size = new System.Drawing.Size(180, 15);
			linkLabelppRunningHeaderSpaceBelow.TabIndex = 80;
			linkLabelppRunningHeaderSpaceBelow.Text = "Space Between Header and Body";
			//
			// ppFontName
			//
			ppFontName.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontName.FlatStyle = FlatStyle.System;
			ppFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontName.FormattingEnabled = true;
			ppFontName.IntegralHeight = false;
			ppFontName.Location = new System.Drawing.Point(54, 107);
			ppFontName.MaxDropDownItems = 20;
			ppFontName.Name = "ppFontName";
			ppFontName.RightToLeft = RightToLeft.No;
			ppFontName.Size = new System.Drawing.Size(209, 23);
			ppFontName.TabIndex = 63;
			ppFontName.DropDown += ppFontName_DropDown;
			ppFontName.SelectedIndexChanged += ppFontName_SelectedIndexChanged;
			//
			// ppFontRunningHeaderName
			//
			ppFontRunningHeaderName.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontRunningHeaderName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontRunningHeaderName.FlatStyle = FlatStyle.System;
			ppFontRunningHeaderName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontRunningHeaderName.FormattingEnabled = true;
			ppFontRunningHeaderName.IntegralHeight = false;
			ppFontRunningHeaderName.Location = new System.Drawing.Point(54, 55);
			ppFontRunningHeaderName.MaxDropDownItems = 20;
			ppFontRunningHeaderName.Name = "ppFontRunningHeaderName";
			ppFontRunningHeaderName.RightToLeft = RightToLeft.No;
			ppFontRunningHeaderName.Size = new System.Drawing.Size(209, 23);
			ppFontRunningHeaderName.TabIndex = 62;
			ppFontRunningHeaderName.DropDown += ppFontName_DropDown;
			//
			// linkLabelHeader
			//
			linkLabelHeader.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelHeader.AutoSize = true;
			linkLabelHeader.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelHeader.ForeColor = System.Drawing.Color.Black;
			linkLabelHeader.Location = new System.Drawing.Point(3, 56);
			linkLabelHeader.Margin = new Padding(3, 0, 3, 7);
			linkLabelHeader.Name = "linkLabelHeader";
			linkLabelHeader.RightToLeft = RightToLeft.No;
			linkLabelHeader.Size = new System.Drawing.Size(45, 15);
			linkLabelHeader.TabIndex = 25;
			linkLabelHeader.Text = "Header";
			//
			// linkLabelFont
			//
			linkLabelFont.Anchor = ((AnchorStyles)(AnchorStyles.Bottom));
			linkLabelFont.AutoSize = true;
			linkLabelFont.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelFont.ForeColor = System.Drawing.Color.Black;
			linkLabelFont.Location = new System.Drawing.Point(124, 37);
			linkLabelFont.Name = "linkLabelFont";
			linkLabelFont.RightToLeft = RightToLeft.No;
			linkLabelFont.Size = new System.Drawing.Size(69, 15);
			linkLabelFont.TabIndex = 21;
			linkLabelFont.Text = "Font Family";
			//
			// linkLabelSize
			//
			linkLabelSize.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			linkLabelSize.AutoSize = true;
			linkLabelSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelSize.ForeColor = System.Drawing.Color.Black;
			linkLabelSize.Location = new System.Drawing.Point(421, 37);
			linkLabelSize.Margin = new Padding(12, 0, 3, 0);
			linkLabelSize.Name = "linkLabelSize";
			linkLabelSize.RightToLeft = RightToLeft.No;
			linkLabelSize.Size = new System.Drawing.Size(27, 15);
			linkLabelSize.TabIndex = 22;
			linkLabelSize.Text = "Size";
			//
			// linkLabelLeading
			//
			linkLabelLeading.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			linkLabelLeading.AutoSize = true;
			linkLabelLeading.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelLeading.ForeColor = System.Drawing.Color.Black;
			linkLabelLeading.Location = new System.Drawing.Point(483, 37);
			linkLabelLeading.Name = "linkLabelLeading";
			linkLabelLeading.RightToLeft = RightToLeft.No;
			linkLabelLeading.Size = new System.Drawing.Size(49, 15);
			linkLabelLeading.TabIndex = 23;
			linkLabelLeading.Text = "Spacing";
			//
			// linkLabelBody
			//
			linkLabelBody.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelBody.AutoSize = true;
			linkLabelBody.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelBody.ForeColor = System.Drawing.Color.Black;
			linkLabelBody.Location = new System.Drawing.Point(14, 108);
			linkLabelBody.Margin = new Padding(3, 0, 3, 7);
			linkLabelBody.Name = "linkLabelBody";
			linkLabelBody.RightToLeft = RightToLeft.No;
			linkLabelBody.Size = new System.Drawing.Size(34, 15);
			linkLabelBody.TabIndex = 24;
			linkLabelBody.Text = "Body";
			//
			// ppFontRunningHeaderSize
			//
			ppFontRunningHeaderSize.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontRunningHeaderSize.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontRunningHeaderSize.ForeColor = System.Drawing.Color.Gray;
			ppFontRunningHeaderSize.Location = new System.Drawing.Point(412, 55);
			ppFontRunningHeaderSize.Margin = new Padding(3, 3, 20, 3);
			ppFontRunningHeaderSize.Name = "ppFontRunningHeaderSize";
			ppFontRunningHeaderSize.RightToLeft = RightToLeft.No;
			ppFontRunningHeaderSize.Size = new System.Drawing.Size(48, 23);
			ppFontRunningHeaderSize.TabIndex = 65;
			ppFontRunningHeaderSize.Leave += ppControl_MarginUpdate;
			ppFontRunningHeaderSize.Validating += MeasurementTextBox_Validating;
			//
			// ppFontSize
			//
			ppFontSize.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontSize.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontSize.ForeColor = System.Drawing.Color.Gray;
			ppFontSize.Location = new System.Drawing.Point(412, 107);
			ppFontSize.Margin = new Padding(3, 3, 20, 3);
			ppFontSize.Name = "ppFontSize";
			ppFontSize.RightToLeft = RightToLeft.No;
			ppFontSize.Size = new System.Drawing.Size(48, 23);
			ppFontSize.TabIndex = 66;
			ppFontSize.Leave += ppControl_MarginUpdate;
			ppFontSize.Validating += MeasurementTextBox_Validating;
			//
			// ppSpacingInterlineHeader
			//
			ppSpacingInterlineHeader.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppSpacingInterlineHeader.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppSpacingInterlineHeader.ForeColor = System.Drawing.Color.Gray;
			ppSpacingInterlineHeader.Location = new System.Drawing.Point(483, 55);
			ppSpacingInterlineHeader.Margin = new Padding(3, 3, 20, 3);
			ppSpacingInterlineHeader.Name = "ppSpacingInterlineHeader";
			ppSpacingInterlineHeader.RightToLeft = RightToLeft.No;
			ppSpacingInterlineHeader.Size = new System.Drawing.Size(50, 23);
			ppSpacingInterlineHeader.TabIndex = 68;
			ppSpacingInterlineHeader.Leave += ppControl_MarginUpdate;
			ppSpacingInterlineHeader.Validating += MeasurementTextBox_Validating;
			//
			// ppMinSpaceBetweenBodyAndNotes
			//
			ppMinSpaceBetweenBodyAndNotes.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppMinSpaceBetweenBodyAndNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppMinSpaceBetweenBodyAndNotes.ForeColor = System.Drawing.Color.Gray;
			ppMinSpaceBetweenBodyAndNotes.Location = new System.Drawing.Point(483, 133);
			ppMinSpaceBetweenBodyAndNotes.Margin = new Padding(3, 3, 20, 3);
			ppMinSpaceBetweenBodyAndNotes.Name = "ppMinSpaceBetweenBodyAndNotes";
			ppMinSpaceBetweenBodyAndNotes.RightToLeft = RightToLeft.No;
			ppMinSpaceBetweenBodyAndNotes.Size = new System.Drawing.Size(50, 23);
			ppMinSpaceBetweenBodyAndNotes.TabIndex = 72;
			ppMinSpaceBetweenBodyAndNotes.Validating += MeasurementTextBox_Validating;
			//
			// tableLayoutPanelSpaceBelow
			//
			tableLayoutPanelSpaceBelow.ColumnCount = 2;
			tableLayoutPanelSpaceBelow.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelSpaceBelow.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			tableLayoutPanelSpaceBelow.Controls.Add(ppRunningHeaderSpaceBelow, 0, 0);
			tableLayoutPanelSpaceBelow.Controls.Add(checkBoxAdjustSpaceBetween, 1, 0);
			tableLayoutPanelSpaceBelow.Dock = DockStyle.Fill;
			tableLayoutPanelSpaceBelow.Location = new System.Drawing.Point(480, 78);
			tableLayoutPanelSpaceBelow.Margin = new Padding(0);
			tableLayoutPanelSpaceBelow.Name = "tableLayoutPanelSpaceBelow";
			tableLayoutPanelSpaceBelow.RowCount = 1;
			tableLayoutPanelSpaceBelow.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanelSpaceBelow.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelSpaceBelow.Size = new System.Drawing.Size(73, 26);
			tableLayoutPanelSpaceBelow.TabIndex = 95;
			//
			// ppRunningHeaderSpaceBelow
			//
			ppRunningHeaderSpaceBelow.Anchor = ((AnchorStyles)((((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)))));
			ppRunningHeaderSpaceBelow.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppRunningHeaderSpaceBelow.ForeColor = System.Drawing.Color.Gray;
			ppRunningHeaderSpaceBelow.Location = new System.Drawing.Point(3, 3);
			ppRunningHeaderSpaceBelow.Margin = new Padding(3, 3, 0, 3);
			ppRunningHeaderSpaceBelow.Name = "ppRunningHeaderSpaceBelow";
			ppRunningHeaderSpaceBelow.RightToLeft = RightToLeft.No;
			ppRunningHeaderSpaceBelow.Size = new System.Drawing.Size(50, 23);
			ppRunningHeaderSpaceBelow.TabIndex = 81;
			ppRunningHeaderSpaceBelow.Leave += ppControl_MarginUpdate;
			ppRunningHeaderSpaceBelow.Validating += MeasurementTextBox_Validating;
			//
			// checkBoxAdjustSpaceBetween
			//
			checkBoxAdjustSpaceBetween.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left));
			checkBoxAdjustSpaceBetween.AutoSize = true;
			checkBoxAdjustSpaceBetween.Location = new System.Drawing.Point(56, 9);
			checkBoxAdjustSpaceBetween.Name = "checkBoxAdjustSpaceBetween";
			checkBoxAdjustSpaceBetween.RightToLeft = RightToLeft.No;
			checkBoxAdjustSpaceBetween.Size = new System.Drawing.Size(14, 14);
			checkBoxAdjustSpaceBetween.TabIndex = 82;
			checkBoxAdjustSpaceBetween.UseVisualStyleBackColor = true;
			checkBoxAdjustSpaceBetween.CheckedChanged += checkBoxAdjustSpaceBetween_CheckedChanged;
			//
			// tableLayoutPanelBodyLeading
			//
			tableLayoutPanelBodyLeading.ColumnCount = 2;
			tableLayoutPanelBodyLeading.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			tableLayoutPanelBodyLeading.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			tableLayoutPanelBodyLeading.Controls.Add(ppSpacingInterline, 0, 0);
			tableLayoutPanelBodyLeading.Controls.Add(checkBoxAdjustBodyLeading, 1, 0);
			tableLayoutPanelBodyLeading.Dock = DockStyle.Fill;
			tableLayoutPanelBodyLeading.Location = new System.Drawing.Point(480, 104);
			tableLayoutPanelBodyLeading.Margin = new Padding(0);
			tableLayoutPanelBodyLeading.Name = "tableLayoutPanelBodyLeading";
			tableLayoutPanelBodyLeading.RowCount = 1;
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelBodyLeading.RowStyles.Add(new RowStyle(SizeType.Absolute, 26F));
			tableLayoutPanelBodyLeading.Size = new System.Drawing.Size(73, 26);
			tableLayoutPanelBodyLeading.TabIndex = 96;
			//
			// ppSpacingInterline
			//
			ppSpacingInterline.Anchor = ((AnchorStyles)((((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)))));
			ppSpacingInterline.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppSpacingInterline.ForeColor = System.Drawing.Color.Gray;
			ppSpacingInterline.Location = new System.Drawing.Point(3, 3);
			ppSpacingInterline.Margin = new Padding(3, 3, 0, 3);
			ppSpacingInterline.Name = "ppSpacingInterline";
			ppSpacingInterline.RightToLeft = RightToLeft.No;
			ppSpacingInterline.Size = new System.Drawing.Size(50, 23);
			ppSpacingInterline.TabIndex = 69;
			ppSpacingInterline.Leave += ppControl_MarginUpdate;
			ppSpacingInterline.Validating += MeasurementTextBox_Validating;
			//
			// checkBoxAdjustBodyLeading
			//
			checkBoxAdjustBodyLeading.Anchor = ((AnchorStyles)((((AnchorStyles.Bottom | AnchorStyles.Left)))));
			checkBoxAdjustBodyLeading.AutoSize = true;
			checkBoxAdjustBodyLeading.Location = new System.Drawing.Point(56, 9);
			checkBoxAdjustBodyLeading.Name = "checkBoxAdjustBodyLeading";
			checkBoxAdjustBodyLeading.RightToLeft = RightToLeft.No;
			checkBoxAdjustBodyLeading.Size = new System.Drawing.Size(14, 14);
			checkBoxAdjustBodyLeading.TabIndex = 70;
			checkBoxAdjustBodyLeading.UseVisualStyleBackColor = true;
			checkBoxAdjustBodyLeading.CheckedChanged += checkBoxAdjustBodyLeading_CheckedChanged;
			//
			// linkLabelStyle
			//
			linkLabelStyle.Anchor = ((AnchorStyles)(AnchorStyles.Bottom));
			linkLabelStyle.AutoSize = true;
			linkLabelStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelStyle.ForeColor = System.Drawing.Color.Black;
			linkLabelStyle.Location = new System.Drawing.Point(308, 37);
			linkLabelStyle.Name = "linkLabelStyle";
			linkLabelStyle.RightToLeft = RightToLeft.No;
			linkLabelStyle.Size = new System.Drawing.Size(59, 15);
			linkLabelStyle.TabIndex = 101;
			linkLabelStyle.Text = "Font Style";
			//
			// ppFontRunningHeaderStyle
			//
			ppFontRunningHeaderStyle.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontRunningHeaderStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontRunningHeaderStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontRunningHeaderStyle.FormattingEnabled = true;
			ppFontRunningHeaderStyle.Location = new System.Drawing.Point(269, 55);
			ppFontRunningHeaderStyle.Name = "ppFontRunningHeaderStyle";
			ppFontRunningHeaderStyle.RightToLeft = RightToLeft.No;
			ppFontRunningHeaderStyle.Size = new System.Drawing.Size(137, 23);
			ppFontRunningHeaderStyle.TabIndex = 102;
			//
			// ppFontStyle
			//
			ppFontStyle.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontStyle.FormattingEnabled = true;
			ppFontStyle.Location = new System.Drawing.Point(269, 107);
			ppFontStyle.Name = "ppFontStyle";
			ppFontStyle.RightToLeft = RightToLeft.No;
			ppFontStyle.Size = new System.Drawing.Size(137, 23);
			ppFontStyle.TabIndex = 103;
			//
			// linkLabelppChineseJapaneseLayout
			//
			linkLabelppChineseJapaneseLayout.Anchor = ((AnchorStyles)(AnchorStyles.Right));
			linkLabelppChineseJapaneseLayout.AutoSize = true;
			linkLabelppChineseJapaneseLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppChineseJapaneseLayout.ForeColor = System.Drawing.Color.Black;
			linkLabelppChineseJapaneseLayout.Location = new System.Drawing.Point(344, 5);
			linkLabelppChineseJapaneseLayout.Margin = new Padding(3, 0, 10, 0);
			linkLabelppChineseJapaneseLayout.Name = "linkLabelppChineseJapaneseLayout";
			linkLabelppChineseJapaneseLayout.RightToLeft = RightToLeft.No;
			linkLabelppChineseJapaneseLayout.Size = new System.Drawing.Size(55, 15);
			linkLabelppChineseJapaneseLayout.TabIndex = 94;
			linkLabelppChineseJapaneseLayout.Text = "Direction";
			//
			// ppChineseJapaneseLayout
			//
			ppChineseJapaneseLayout.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			tableLayoutPanelText.SetColumnSpan(ppChineseJapaneseLayout, 2);
			ppChineseJapaneseLayout.DropDownStyle = ComboBoxStyle.DropDownList;
			ppChineseJapaneseLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
			ppChineseJapaneseLayout.FormattingEnabled = true;
			ppChineseJapaneseLayout.Location = new System.Drawing.Point(412, 3);
			ppChineseJapaneseLayout.Margin = new Padding(3, 3, 20, 3);
			ppChineseJapaneseLayout.Name = "ppChineseJapaneseLayout";
			ppChineseJapaneseLayout.Size = new System.Drawing.Size(121, 23);
			ppChineseJapaneseLayout.TabIndex = 93;
			ppChineseJapaneseLayout.SelectedIndexChanged += ppChineseJapaneseLayout_SelectedIndexChanged;
			//
			// linkLabelppHasFooter
			//
			linkLabelppHasFooter.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppHasFooter.AutoSize = true;
			linkLabelppHasFooter.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppHasFooter.ForeColor = System.Drawing.Color.Black;
			linkLabelppHasFooter.Location = new System.Drawing.Point(7, 368);
			linkLabelppHasFooter.Margin = new Padding(3, 0, 3, 7);
			linkLabelppHasFooter.Name = "linkLabelppHasFooter";
			linkLabelppHasFooter.RightToLeft = RightToLeft.No;
			linkLabelppHasFooter.Size = new System.Drawing.Size(41, 15);
			linkLabelppHasFooter.TabIndex = 78;
			linkLabelppHasFooter.Text = "Footer";
			//
			// ppHasFooter
			//
			ppHasFooter.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppHasFooter.AutoSize = true;
			tableLayoutPanelText.SetColumnSpan(ppHasFooter, 3);
			ppHasFooter.Font = new System.Drawing.Font("Segoe UI", 9F);
			ppHasFooter.Location = new System.Drawing.Point(54, 368);
			ppHasFooter.Name = "ppHasFooter";
			ppHasFooter.Size = new System.Drawing.Size(144, 19);
			ppHasFooter.TabIndex = 79;
			ppHasFooter.Text = "Layout includes footer";
			ppHasFooter.UseVisualStyleBackColor = true;
			ppHasFooter.CheckedChanged += ppControl_MarginUpdate;
			//
			// linkLabelppLineAki
			//
			linkLabelppLineAki.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppLineAki.AutoSize = true;
			tableLayoutPanelText.SetColumnSpan(linkLabelppLineAki, 2);
			linkLabelppLineAki.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppLineAki.ForeColor = System.Drawing.Color.Black;
			linkLabelppLineAki.Location = new System.Drawing.Point(308, 160);
			linkLabelppLineAki.Margin = new Padding(3, 0, 3, 7);
			linkLabelppLineAki.Name = "linkLabelppLineAki";
			linkLabelppLineAki.RightToLeft = RightToLeft.No;
			linkLabelppLineAki.Size = new System.Drawing.Size(169, 15);
			linkLabelppLineAki.TabIndex = 83;
			linkLabelppLineAki.Text = "Space Between Lines (Line Aki)";
			//
			// linkLabelppMinSpaceBetweenBodyAndNotes
			//
			linkLabelppMinSpaceBetweenBodyAndNotes.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppMinSpaceBetweenBodyAndNotes.AutoSize = true;
			tableLayoutPanelText.SetColumnSpan(linkLabelppMinSpaceBetweenBodyAndNotes, 3);
			linkLabelppMinSpaceBetweenBodyAndNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppMinSpaceBetweenBodyAndNotes.ForeColor = System.Drawing.Color.Black;
			linkLabelppMinSpaceBetweenBodyAndNotes.Location = new System.Drawing.Point(280, 134);
			linkLabelppMinSpaceBetweenBodyAndNotes.Margin = new Padding(3, 0, 3, 7);
			linkLabelppMinSpaceBetweenBodyAndNotes.Name = "linkLabelppMinSpaceBetweenBodyAndNotes";
			linkLabelppMinSpaceBetweenBodyAndNotes.RightToLeft = RightToLeft.No;
			linkLabelppMinSpaceBetweenBodyAndNotes.Size = new System.Drawing.Size(197, 15);
			linkLabelppMinSpaceBetweenBodyAndNotes.TabIndex = 19;
			linkLabelppMinSpaceBetweenBodyAndNotes.Text = "Min Space Between Body and Notes";
			//
			// ppLineAki
			//
			ppLineAki.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppLineAki.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppLineAki.ForeColor = System.Drawing.Color.Gray;
			ppLineAki.Location = new System.Drawing.Point(483, 159);
			ppLineAki.Margin = new Padding(3, 3, 20, 3);
			ppLineAki.Name = "ppLineAki";
			ppLineAki.RightToLeft = RightToLeft.No;
			ppLineAki.Size = new System.Drawing.Size(50, 23);
			ppLineAki.TabIndex = 84;
			ppLineAki.Leave += ppControl_MarginUpdate;
			ppLineAki.Validating += MeasurementTextBox_Validating;
			//
			// ppCharacterAki
			//
			ppCharacterAki.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppCharacterAki.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppCharacterAki.ForeColor = System.Drawing.Color.Gray;
			ppCharacterAki.Location = new System.Drawing.Point(483, 185);
			ppCharacterAki.Margin = new Padding(3, 3, 20, 3);
			ppCharacterAki.Name = "ppCharacterAki";
			ppCharacterAki.RightToLeft = RightToLeft.No;
			ppCharacterAki.Size = new System.Drawing.Size(50, 23);
			ppCharacterAki.TabIndex = 107;
			ppCharacterAki.Leave += ppControl_MarginUpdate;
			ppCharacterAki.Validating += MeasurementTextBox_Validating;
			//
			// linkLabelppGridLines
			//
			linkLabelppGridLines.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppGridLines.AutoSize = true;
			linkLabelppGridLines.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppGridLines.ForeColor = System.Drawing.Color.Black;
			linkLabelppGridLines.Location = new System.Drawing.Point(443, 212);
			linkLabelppGridLines.Margin = new Padding(3, 0, 3, 7);
			linkLabelppGridLines.Name = "linkLabelppGridLines";
			linkLabelppGridLines.RightToLeft = RightToLeft.No;
			linkLabelppGridLines.Size = new System.Drawing.Size(34, 15);
			linkLabelppGridLines.TabIndex = 90;
			linkLabelppGridLines.Text = "Lines";
			//
			// ppGridLines
			//
			ppGridLines.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppGridLines.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppGridLines.Location = new System.Drawing.Point(483, 211);
			ppGridLines.Margin = new Padding(3, 3, 20, 3);
			ppGridLines.Name = "ppGridLines";
			ppGridLines.Size = new System.Drawing.Size(39, 23);
			ppGridLines.TabIndex = 88;
			ppGridLines.ValueChanged += ppControl_MarginUpdate;
			//
			// linkLabelppGridCharacters
			//
			linkLabelppGridCharacters.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppGridCharacters.AutoSize = true;
			linkLabelppGridCharacters.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppGridCharacters.ForeColor = System.Drawing.Color.Black;
			linkLabelppGridCharacters.Location = new System.Drawing.Point(200, 212);
			linkLabelppGridCharacters.Margin = new Padding(3, 0, 3, 7);
			linkLabelppGridCharacters.Name = "linkLabelppGridCharacters";
			linkLabelppGridCharacters.RightToLeft = RightToLeft.No;
			linkLabelppGridCharacters.Size = new System.Drawing.Size(63, 15);
			linkLabelppGridCharacters.TabIndex = 89;
			linkLabelppGridCharacters.Text = "Characters";
			//
			// ppGridCharacters
			//
			ppGridCharacters.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppGridCharacters.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppGridCharacters.Location = new System.Drawing.Point(269, 211);
			ppGridCharacters.Margin = new Padding(3, 3, 20, 3);
			ppGridCharacters.Name = "ppGridCharacters";
			ppGridCharacters.Size = new System.Drawing.Size(39, 23);
			ppGridCharacters.TabIndex = 87;
			ppGridCharacters.ValueChanged += ppControl_MarginUpdate;
			//
			// linkLabelppCharacterAki
			//
			linkLabelppCharacterAki.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelppCharacterAki.AutoSize = true;
			tableLayoutPanelText.SetColumnSpan(linkLabelppCharacterAki, 3);
			linkLabelppCharacterAki.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelppCharacterAki.ForeColor = System.Drawing.Color.Black;
			linkLabelppCharacterAki.Location = new System.Drawing.Point(250, 186);
			linkLabelppCharacterAki.Margin = new Padding(3, 0, 3, 7);
			linkLabelppCharacterAki.Name = "linkLabelppCharacterAki";
			linkLabelppCharacterAki.RightToLeft = RightToLeft.No;
			linkLabelppCharacterAki.Size = new System.Drawing.Size(227, 15);
			linkLabelppCharacterAki.TabIndex = 105;
			linkLabelppCharacterAki.Text = "Space Between Characters (Character Aki)";
			//
			// linkLabelNotes
			//
			linkLabelNotes.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			linkLabelNotes.AutoSize = true;
			linkLabelNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
			linkLabelNotes.ForeColor = System.Drawing.Color.Black;
			linkLabelNotes.Location = new System.Drawing.Point(10, 238);
			linkLabelNotes.Margin = new Padding(3, 0, 3, 7);
			linkLabelNotes.Name = "linkLabelNotes";
			linkLabelNotes.RightToLeft = RightToLeft.No;
			linkLabelNotes.Size = new System.Drawing.Size(38, 15);
			linkLabelNotes.TabIndex = 26;
			linkLabelNotes.Text = "Notes";
			//
			// ppFontNoteName
			//
			ppFontNoteName.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontNoteName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontNoteName.FlatStyle = FlatStyle.System;
			ppFontNoteName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontNoteName.FormattingEnabled = true;
			ppFontNoteName.IntegralHeight = false;
			ppFontNoteName.Location = new System.Drawing.Point(54, 237);
			ppFontNoteName.MaxDropDownItems = 20;
			ppFontNoteName.Name = "ppFontNoteName";
			ppFontNoteName.RightToLeft = RightToLeft.No;
			ppFontNoteName.Size = new System.Drawing.Size(209, 23);
			ppFontNoteName.TabIndex = 64;
			ppFontNoteName.DropDown += ppFontName_DropDown;
			ppFontNoteName.SelectedIndexChanged += ppFontNoteName_SelectedIndexChanged;
			//
			// ppFontNoteStyle
			//
			ppFontNoteStyle.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontNoteStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFontNoteStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontNoteStyle.FormattingEnabled = true;
			ppFontNoteStyle.Location = new System.Drawing.Point(269, 237);
			ppFontNoteStyle.Name = "ppFontNoteStyle";
			ppFontNoteStyle.RightToLeft = RightToLeft.No;
			ppFontNoteStyle.Size = new System.Drawing.Size(137, 23);
			ppFontNoteStyle.TabIndex = 104;
			//
			// ppFontSizeNotes
			//
			ppFontSizeNotes.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppFontSizeNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppFontSizeNotes.ForeColor = System.Drawing.Color.Gray;
			ppFontSizeNotes.Location = new System.Drawing.Point(412, 237);
			ppFontSizeNotes.Margin = new Padding(3, 3, 20, 3);
			ppFontSizeNotes.Name = "ppFontSizeNotes";
			ppFontSizeNotes.RightToLeft = RightToLeft.No;
			ppFontSizeNotes.Size = new System.Drawing.Size(48, 23);
			ppFontSizeNotes.TabIndex = 67;
			ppFontSizeNotes.Validating += MeasurementTextBox_Validating;
			//
			// ppSpacingInterlineNotes
			//
			ppSpacingInterlineNotes.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppSpacingInterlineNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppSpacingInterlineNotes.ForeColor = System.Drawing.Color.Gray;
			ppSpacingInterlineNotes.Location = new System.Drawing.Point(483, 237);
			ppSpacingInterlineNotes.Margin = new Padding(3, 3, 20, 3);
			ppSpacingInterlineNotes.Name = "ppSpacingInterlineNotes";
			ppSpacingInterlineNotes.RightToLeft = RightToLeft.No;
			ppSpacingInterlineNotes.Size = new System.Drawing.Size(50, 23);
			ppSpacingInterlineNotes.TabIndex = 70;
			ppSpacingInterlineNotes.Validating += MeasurementTextBox_Validating;
			//
			// ppDescenderPadding
			//
			ppDescenderPadding.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			ppDescenderPadding.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			ppDescenderPadding.ForeColor = System.Drawing.Color.Gray;
			ppDescenderPadding.Location = new System.Drawing.Point(483, 263);
			ppDescenderPadding.Margin = new Padding(3, 3, 20, 3);
		}
	}
}
