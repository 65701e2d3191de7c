namespace PublishingAssistant.PAForms
{
    public partial class JobSpecificationsForm
    {
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponentPart9()
        {
            this.ppHyphenationZone.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppHyphenationZone, 2);
            this.ppHyphenationZone.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHyphenationZone.ForeColor = System.Drawing.Color.Gray;
            this.ppHyphenationZone.Location = new System.Drawing.Point(104, 104);
            this.ppHyphenationZone.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppHyphenationZone.Name = "ppHyphenationZone";
            this.ppHyphenationZone.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppHyphenationZone.Size = new System.Drawing.Size(94, 23);
            this.ppHyphenationZone.TabIndex = 23;
            this.ppHyphenationZone.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppHyphenateCapitalizedWords
            // 
            this.ppHyphenateCapitalizedWords.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHyphenateCapitalizedWords.AutoSize = true;
            this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppHyphenateCapitalizedWords, 5);
            this.ppHyphenateCapitalizedWords.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHyphenateCapitalizedWords.Location = new System.Drawing.Point(6, 145);
            this.ppHyphenateCapitalizedWords.Margin = new System.Windows.Forms.Padding(6, 0, 3, 0);
            this.ppHyphenateCapitalizedWords.Name = "ppHyphenateCapitalizedWords";
            this.ppHyphenateCapitalizedWords.Size = new System.Drawing.Size(182, 19);
            this.ppHyphenateCapitalizedWords.TabIndex = 24;
            this.ppHyphenateCapitalizedWords.Text = "Hyphenate Capitalized Words";
            this.ppHyphenateCapitalizedWords.UseVisualStyleBackColor = true;
            // 
            // ppHyphenateLastWord
            // 
            this.ppHyphenateLastWord.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHyphenateLastWord.AutoSize = true;
            this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppHyphenateLastWord, 5);
            this.ppHyphenateLastWord.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHyphenateLastWord.Location = new System.Drawing.Point(6, 166);
            this.ppHyphenateLastWord.Margin = new System.Windows.Forms.Padding(6, 0, 3, 0);
            this.ppHyphenateLastWord.Name = "ppHyphenateLastWord";
            this.ppHyphenateLastWord.Size = new System.Drawing.Size(210, 19);
            this.ppHyphenateLastWord.TabIndex = 25;
            this.ppHyphenateLastWord.Text = "Hyphenate Last Word in Paragraph";
            this.ppHyphenateLastWord.UseVisualStyleBackColor = true;
            // 
            // ppHyphenateAcrossColumns
            // 
            this.ppHyphenateAcrossColumns.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHyphenateAcrossColumns.AutoSize = true;
            this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppHyphenateAcrossColumns, 5);
            this.ppHyphenateAcrossColumns.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHyphenateAcrossColumns.Location = new System.Drawing.Point(6, 187);
            this.ppHyphenateAcrossColumns.Margin = new System.Windows.Forms.Padding(6, 0, 3, 0);
            this.ppHyphenateAcrossColumns.Name = "ppHyphenateAcrossColumns";
            this.ppHyphenateAcrossColumns.Size = new System.Drawing.Size(173, 19);
            this.ppHyphenateAcrossColumns.TabIndex = 26;
            this.ppHyphenateAcrossColumns.Text = "Hyphenate Across Columns";
            this.ppHyphenateAcrossColumns.UseVisualStyleBackColor = true;
            // 
            // ppIgnoreUnapprovedHyphenation
            // 
            this.ppIgnoreUnapprovedHyphenation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppIgnoreUnapprovedHyphenation.AutoSize = true;
            this.tableLayoutPanelHyphenation.SetColumnSpan(this.ppIgnoreUnapprovedHyphenation, 6);
            this.ppIgnoreUnapprovedHyphenation.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppIgnoreUnapprovedHyphenation.Location = new System.Drawing.Point(6, 208);
            this.ppIgnoreUnapprovedHyphenation.Margin = new System.Windows.Forms.Padding(6, 0, 3, 0);
            this.ppIgnoreUnapprovedHyphenation.Name = "ppIgnoreUnapprovedHyphenation";
            this.ppIgnoreUnapprovedHyphenation.Size = new System.Drawing.Size(370, 19);
            this.ppIgnoreUnapprovedHyphenation.TabIndex = 27;
            this.ppIgnoreUnapprovedHyphenation.Text = "Ignore Unapproved Hyphenation Guesses (hyphenatedWords.txt)";
            this.ppIgnoreUnapprovedHyphenation.UseVisualStyleBackColor = true;
            // 
            // tabPageHeadersFooters
            // 
            this.tabPageHeadersFooters.BackColor = System.Drawing.Color.Transparent;
            this.tabPageHeadersFooters.Controls.Add(this.tableLayoutPanelHeaderFooter);
            this.tabPageHeadersFooters.Location = new System.Drawing.Point(124, 4);
            this.tabPageHeadersFooters.Name = "tabPageHeadersFooters";
            this.tabPageHeadersFooters.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
            this.tabPageHeadersFooters.Size = new System.Drawing.Size(857, 582);
            this.tabPageHeadersFooters.TabIndex = 5;
            this.tabPageHeadersFooters.Text = "Headers/Footers";
            this.tabPageHeadersFooters.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanelHeaderFooter
            // 
            this.tableLayoutPanelHeaderFooter.ColumnCount = 2;
            this.tableLayoutPanelHeaderFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelHeaderFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelHeaderFooter.Controls.Add(this.tableLayoutPanelPageNumber, 1, 2);
            this.tableLayoutPanelHeaderFooter.Controls.Add(this.groupBoxHeader, 0, 0);
            this.tableLayoutPanelHeaderFooter.Controls.Add(this.groupBoxFooters, 0, 1);
            this.tableLayoutPanelHeaderFooter.Controls.Add(this.groupBoxReferenceSettings, 0, 2);
            this.tableLayoutPanelHeaderFooter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelHeaderFooter.Location = new System.Drawing.Point(21, 11);
            this.tableLayoutPanelHeaderFooter.Name = "tableLayoutPanelHeaderFooter";
            this.tableLayoutPanelHeaderFooter.RowCount = 4;
            this.tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 148F));
            this.tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 88F));
            this.tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 257F));
            this.tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelHeaderFooter.Size = new System.Drawing.Size(817, 568);
            this.tableLayoutPanelHeaderFooter.TabIndex = 0;
            // 
            // tableLayoutPanelPageNumber
            // 
            this.tableLayoutPanelPageNumber.ColumnCount = 2;
            this.tableLayoutPanelPageNumber.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelPageNumber.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66667F));
            this.tableLayoutPanelPageNumber.Controls.Add(this.linkLabelppPageNumberScriptName, 0, 0);
            this.tableLayoutPanelPageNumber.Controls.Add(this.ppPageNumberScriptName, 1, 0);
            this.tableLayoutPanelPageNumber.Controls.Add(this.linkLabelppFirstPageHeaders, 0, 1);
            this.tableLayoutPanelPageNumber.Controls.Add(this.ppFirstPageHeaders, 1, 1);
            this.tableLayoutPanelPageNumber.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelPageNumber.Location = new System.Drawing.Point(411, 239);
            this.tableLayoutPanelPageNumber.Name = "tableLayoutPanelPageNumber";
            this.tableLayoutPanelPageNumber.RowCount = 3;
            this.tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52F));
            this.tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelPageNumber.Size = new System.Drawing.Size(403, 251);
            this.tableLayoutPanelPageNumber.TabIndex = 5;
            // 
            // linkLabelppPageNumberScriptName
            // 
            this.linkLabelppPageNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppPageNumberScriptName.AutoSize = true;
            this.linkLabelppPageNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppPageNumberScriptName.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppPageNumberScriptName.Location = new System.Drawing.Point(18, 30);
            this.linkLabelppPageNumberScriptName.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppPageNumberScriptName.Name = "linkLabelppPageNumberScriptName";
            this.linkLabelppPageNumberScriptName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppPageNumberScriptName.Size = new System.Drawing.Size(113, 15);
            this.linkLabelppPageNumberScriptName.TabIndex = 12;
            this.linkLabelppPageNumberScriptName.Text = "Page Number Script";
            // 
            // ppPageNumberScriptName
            // 
            this.ppPageNumberScriptName.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.ppPageNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppPageNumberScriptName.DropDownWidth = 300;
            this.ppPageNumberScriptName.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppPageNumberScriptName.FormattingEnabled = true;
            this.ppPageNumberScriptName.Location = new System.Drawing.Point(137, 26);
            this.ppPageNumberScriptName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppPageNumberScriptName.Name = "ppPageNumberScriptName";
            this.ppPageNumberScriptName.Size = new System.Drawing.Size(246, 23);
            this.ppPageNumberScriptName.TabIndex = 20;
            // 
            // linkLabelppFirstPageHeaders
            // 
            this.linkLabelppFirstPageHeaders.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppFirstPageHeaders.AutoSize = true;
            this.linkLabelppFirstPageHeaders.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppFirstPageHeaders.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppFirstPageHeaders.Location = new System.Drawing.Point(27, 60);
            this.linkLabelppFirstPageHeaders.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppFirstPageHeaders.Name = "linkLabelppFirstPageHeaders";
            this.linkLabelppFirstPageHeaders.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppFirstPageHeaders.Size = new System.Drawing.Size(104, 15);
            this.linkLabelppFirstPageHeaders.TabIndex = 21;
            this.linkLabelppFirstPageHeaders.Text = "First Page Headers";
            // 
            // ppFirstPageHeaders
            // 
            this.ppFirstPageHeaders.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.ppFirstPageHeaders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFirstPageHeaders.DropDownWidth = 300;
            this.ppFirstPageHeaders.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppFirstPageHeaders.FormattingEnabled = true;
            this.ppFirstPageHeaders.Location = new System.Drawing.Point(137, 55);
            this.ppFirstPageHeaders.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppFirstPageHeaders.Name = "ppFirstPageHeaders";
            this.ppFirstPageHeaders.Size = new System.Drawing.Size(246, 23);
            this.ppFirstPageHeaders.TabIndex = 22;
            // 
            // groupBoxHeader
            // 
            this.groupBoxHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelHeaderFooter.SetColumnSpan(this.groupBoxHeader, 2);
            this.groupBoxHeader.Controls.Add(this.tableLayoutPanel3);
            this.groupBoxHeader.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxHeader.Location = new System.Drawing.Point(3, 3);
            this.groupBoxHeader.Name = "groupBoxHeader";
            this.groupBoxHeader.Size = new System.Drawing.Size(811, 142);
            this.groupBoxHeader.TabIndex = 2;
            this.groupBoxHeader.TabStop = false;
            this.groupBoxHeader.Text = "Header";
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 4;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderInsideLP, 3, 0);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderCenterLP, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderOutsideRP, 3, 3);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderCenterRP, 2, 2);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderCenterRP, 2, 3);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderInsideRP, 1, 2);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderInsideRP, 1, 3);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderOutsideRP, 3, 2);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelppHeaderOutsideLP, 1, 0);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderOutsideLP, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderCenterLP, 2, 1);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelHeaderRP, 0, 3);
            this.tableLayoutPanel3.Controls.Add(this.linkLabelHeaderLP, 0, 1);
            this.tableLayoutPanel3.Controls.Add(this.ppHeaderInsideLP, 3, 1);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 5;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel3.Size = new System.Drawing.Size(805, 120);
            this.tableLayoutPanel3.TabIndex = 0;
            // 
            // linkLabelppHeaderInsideLP
            // 
            this.linkLabelppHeaderInsideLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderInsideLP.AutoSize = true;
            this.linkLabelppHeaderInsideLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderInsideLP.Location = new System.Drawing.Point(664, 4);
            this.linkLabelppHeaderInsideLP.Name = "linkLabelppHeaderInsideLP";
            this.linkLabelppHeaderInsideLP.Size = new System.Drawing.Size(38, 15);
            this.linkLabelppHeaderInsideLP.TabIndex = 0;
            this.linkLabelppHeaderInsideLP.Text = "Inside";
            // 
            // linkLabelppHeaderCenterLP
            // 
            this.linkLabelppHeaderCenterLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderCenterLP.AutoSize = true;
            this.linkLabelppHeaderCenterLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderCenterLP.Location = new System.Drawing.Point(420, 4);
            this.linkLabelppHeaderCenterLP.Name = "linkLabelppHeaderCenterLP";
            this.linkLabelppHeaderCenterLP.Size = new System.Drawing.Size(42, 15);
            this.linkLabelppHeaderCenterLP.TabIndex = 1;
            this.linkLabelppHeaderCenterLP.Text = "Center";
            // 
            // ppHeaderOutsideRP
            // 
            this.ppHeaderOutsideRP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderOutsideRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderOutsideRP.FormattingEnabled = true;
            this.ppHeaderOutsideRP.Location = new System.Drawing.Point(572, 84);
            this.ppHeaderOutsideRP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderOutsideRP.Name = "ppHeaderOutsideRP";
            this.ppHeaderOutsideRP.Size = new System.Drawing.Size(223, 23);
            this.ppHeaderOutsideRP.TabIndex = 16;
            this.ppHeaderOutsideRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppHeaderCenterRP
            // 
            this.linkLabelppHeaderCenterRP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderCenterRP.AutoSize = true;
            this.linkLabelppHeaderCenterRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderCenterRP.Location = new System.Drawing.Point(420, 64);
            this.linkLabelppHeaderCenterRP.Name = "linkLabelppHeaderCenterRP";
            this.linkLabelppHeaderCenterRP.Size = new System.Drawing.Size(42, 15);
            this.linkLabelppHeaderCenterRP.TabIndex = 2;
            this.linkLabelppHeaderCenterRP.Text = "Center";
            // 
            // ppHeaderCenterRP
            // 
            this.ppHeaderCenterRP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderCenterRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderCenterRP.FormattingEnabled = true;
            this.ppHeaderCenterRP.Location = new System.Drawing.Point(331, 84);
            this.ppHeaderCenterRP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderCenterRP.Name = "ppHeaderCenterRP";
            this.ppHeaderCenterRP.Size = new System.Drawing.Size(221, 23);
            this.ppHeaderCenterRP.TabIndex = 15;
            this.ppHeaderCenterRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppHeaderInsideRP
            // 
            this.linkLabelppHeaderInsideRP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderInsideRP.AutoSize = true;
            this.linkLabelppHeaderInsideRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderInsideRP.Location = new System.Drawing.Point(181, 64);
            this.linkLabelppHeaderInsideRP.Name = "linkLabelppHeaderInsideRP";
            this.linkLabelppHeaderInsideRP.Size = new System.Drawing.Size(38, 15);
            this.linkLabelppHeaderInsideRP.TabIndex = 1;
            this.linkLabelppHeaderInsideRP.Text = "Inside";
            // 
            // ppHeaderInsideRP
            // 
            this.ppHeaderInsideRP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderInsideRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderInsideRP.FormattingEnabled = true;
            this.ppHeaderInsideRP.Location = new System.Drawing.Point(90, 84);
            this.ppHeaderInsideRP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderInsideRP.Name = "ppHeaderInsideRP";
            this.ppHeaderInsideRP.Size = new System.Drawing.Size(221, 23);
            this.ppHeaderInsideRP.TabIndex = 14;
            this.ppHeaderInsideRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppHeaderOutsideRP
            // 
            this.linkLabelppHeaderOutsideRP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderOutsideRP.AutoSize = true;
            this.linkLabelppHeaderOutsideRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderOutsideRP.Location = new System.Drawing.Point(659, 64);
            this.linkLabelppHeaderOutsideRP.Name = "linkLabelppHeaderOutsideRP";
            this.linkLabelppHeaderOutsideRP.Size = new System.Drawing.Size(48, 15);
            this.linkLabelppHeaderOutsideRP.TabIndex = 2;
            this.linkLabelppHeaderOutsideRP.Text = "Outside";
            // 
            // linkLabelppHeaderOutsideLP
            // 
            this.linkLabelppHeaderOutsideLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppHeaderOutsideLP.AutoSize = true;
            this.linkLabelppHeaderOutsideLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderOutsideLP.Location = new System.Drawing.Point(176, 4);
            this.linkLabelppHeaderOutsideLP.Name = "linkLabelppHeaderOutsideLP";
            this.linkLabelppHeaderOutsideLP.Size = new System.Drawing.Size(48, 15);
            this.linkLabelppHeaderOutsideLP.TabIndex = 3;
            this.linkLabelppHeaderOutsideLP.Text = "Outside";
            // 
            // ppHeaderOutsideLP
            // 
            this.ppHeaderOutsideLP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderOutsideLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderOutsideLP.FormattingEnabled = true;
            this.ppHeaderOutsideLP.Location = new System.Drawing.Point(90, 24);
            this.ppHeaderOutsideLP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderOutsideLP.Name = "ppHeaderOutsideLP";
            this.ppHeaderOutsideLP.Size = new System.Drawing.Size(221, 23);
            this.ppHeaderOutsideLP.TabIndex = 13;
            this.ppHeaderOutsideLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // ppHeaderCenterLP
            // 
            this.ppHeaderCenterLP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderCenterLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderCenterLP.FormattingEnabled = true;
            this.ppHeaderCenterLP.Location = new System.Drawing.Point(331, 24);
            this.ppHeaderCenterLP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderCenterLP.Name = "ppHeaderCenterLP";
            this.ppHeaderCenterLP.Size = new System.Drawing.Size(221, 23);
            this.ppHeaderCenterLP.TabIndex = 11;
            this.ppHeaderCenterLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelHeaderRP
            // 
            this.linkLabelHeaderRP.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelHeaderRP.AutoSize = true;
            this.linkLabelHeaderRP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelHeaderRP.ForeColor = System.Drawing.Color.Black;
            this.linkLabelHeaderRP.Location = new System.Drawing.Point(6, 88);
            this.linkLabelHeaderRP.Margin = new System.Windows.Forms.Padding(3, 0, 10, 7);
            this.linkLabelHeaderRP.Name = "linkLabelHeaderRP";
            this.linkLabelHeaderRP.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelHeaderRP.Size = new System.Drawing.Size(64, 15);
            this.linkLabelHeaderRP.TabIndex = 8;
            this.linkLabelHeaderRP.Text = "Right Page";
            // 
            // linkLabelHeaderLP
            // 
            this.linkLabelHeaderLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelHeaderLP.AutoSize = true;
            this.linkLabelHeaderLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelHeaderLP.ForeColor = System.Drawing.Color.Black;
            this.linkLabelHeaderLP.Location = new System.Drawing.Point(14, 28);
            this.linkLabelHeaderLP.Margin = new System.Windows.Forms.Padding(3, 0, 10, 7);
            this.linkLabelHeaderLP.Name = "linkLabelHeaderLP";
            this.linkLabelHeaderLP.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelHeaderLP.Size = new System.Drawing.Size(56, 15);
            this.linkLabelHeaderLP.TabIndex = 7;
            this.linkLabelHeaderLP.Text = "Left Page";
            // 
            // ppHeaderInsideLP
            // 
            this.ppHeaderInsideLP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppHeaderInsideLP.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderInsideLP.FormattingEnabled = true;
            this.ppHeaderInsideLP.Location = new System.Drawing.Point(572, 24);
            this.ppHeaderInsideLP.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppHeaderInsideLP.Name = "ppHeaderInsideLP";
            this.ppHeaderInsideLP.Size = new System.Drawing.Size(223, 23);
            this.ppHeaderInsideLP.TabIndex = 10;
            this.ppHeaderInsideLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // groupBoxFooters
            // 
            this.groupBoxFooters.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelHeaderFooter.SetColumnSpan(this.groupBoxFooters, 2);
            this.groupBoxFooters.Controls.Add(this.tableLayoutPanelFooter);
            this.groupBoxFooters.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxFooters.Location = new System.Drawing.Point(3, 151);
            this.groupBoxFooters.Name = "groupBoxFooters";
            this.groupBoxFooters.Size = new System.Drawing.Size(811, 82);
            this.groupBoxFooters.TabIndex = 3;
            this.groupBoxFooters.TabStop = false;
            this.groupBoxFooters.Text = "Footer";
            // 
            // tableLayoutPanelFooter
            // 
            this.tableLayoutPanelFooter.ColumnCount = 4;
            this.tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
            this.tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelFooter.Controls.Add(this.ppFooterOutside, 3, 1);
            this.tableLayoutPanelFooter.Controls.Add(this.ppFooterCenter, 2, 1);
            this.tableLayoutPanelFooter.Controls.Add(this.linkLabelppFooterInside, 1, 0);
            this.tableLayoutPanelFooter.Controls.Add(this.ppFooterInside, 1, 1);
            this.tableLayoutPanelFooter.Controls.Add(this.linkLabelppFooterCenter, 2, 0);
            this.tableLayoutPanelFooter.Controls.Add(this.linkLabelppFooterOutside, 3, 0);
            this.tableLayoutPanelFooter.Controls.Add(this.linkLabelFooter, 0, 1);
            this.tableLayoutPanelFooter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelFooter.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelFooter.Name = "tableLayoutPanelFooter";
            this.tableLayoutPanelFooter.RowCount = 3;
            this.tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19F));
            this.tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelFooter.Size = new System.Drawing.Size(805, 60);
            this.tableLayoutPanelFooter.TabIndex = 0;
            // 
            // ppFooterOutside
            // 
            this.ppFooterOutside.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFooterOutside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppFooterOutside.FormattingEnabled = true;
            this.ppFooterOutside.Location = new System.Drawing.Point(572, 24);
            this.ppFooterOutside.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppFooterOutside.Name = "ppFooterOutside";
            this.ppFooterOutside.Size = new System.Drawing.Size(223, 23);
            this.ppFooterOutside.TabIndex = 12;
            this.ppFooterOutside.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // ppFooterCenter
            // 
            this.ppFooterCenter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFooterCenter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppFooterCenter.FormattingEnabled = true;
            this.ppFooterCenter.Location = new System.Drawing.Point(331, 24);
            this.ppFooterCenter.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppFooterCenter.Name = "ppFooterCenter";
            this.ppFooterCenter.Size = new System.Drawing.Size(221, 23);
            this.ppFooterCenter.TabIndex = 18;
            this.ppFooterCenter.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppFooterInside
            // 
            this.linkLabelppFooterInside.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppFooterInside.AutoSize = true;
            this.linkLabelppFooterInside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppFooterInside.Location = new System.Drawing.Point(181, 4);
            this.linkLabelppFooterInside.Name = "linkLabelppFooterInside";
            this.linkLabelppFooterInside.Size = new System.Drawing.Size(38, 15);
            this.linkLabelppFooterInside.TabIndex = 4;
            this.linkLabelppFooterInside.Text = "Inside";
            // 
            // ppFooterInside
            // 
            this.ppFooterInside.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFooterInside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppFooterInside.FormattingEnabled = true;
            this.ppFooterInside.Location = new System.Drawing.Point(90, 24);
            this.ppFooterInside.Margin = new System.Windows.Forms.Padding(10, 3, 10, 3);
            this.ppFooterInside.Name = "ppFooterInside";
            this.ppFooterInside.Size = new System.Drawing.Size(221, 23);
            this.ppFooterInside.TabIndex = 17;
            this.ppFooterInside.Leave += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppFooterCenter
            // 
            this.linkLabelppFooterCenter.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppFooterCenter.AutoSize = true;
            this.linkLabelppFooterCenter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppFooterCenter.Location = new System.Drawing.Point(420, 4);
            this.linkLabelppFooterCenter.Name = "linkLabelppFooterCenter";
            this.linkLabelppFooterCenter.Size = new System.Drawing.Size(42, 15);
            this.linkLabelppFooterCenter.TabIndex = 4;
            this.linkLabelppFooterCenter.Text = "Center";
            // 
            // linkLabelppFooterOutside
            // 
            this.linkLabelppFooterOutside.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.linkLabelppFooterOutside.AutoSize = true;
            this.linkLabelppFooterOutside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppFooterOutside.Location = new System.Drawing.Point(659, 4);
            this.linkLabelppFooterOutside.Name = "linkLabelppFooterOutside";
            this.linkLabelppFooterOutside.Size = new System.Drawing.Size(48, 15);
            this.linkLabelppFooterOutside.TabIndex = 4;
            this.linkLabelppFooterOutside.Text = "Outside";
            // 
            // linkLabelFooter
            // 
            this.linkLabelFooter.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelFooter.AutoSize = true;
            this.linkLabelFooter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelFooter.ForeColor = System.Drawing.Color.Black;
            this.linkLabelFooter.Location = new System.Drawing.Point(29, 28);
            this.linkLabelFooter.Margin = new System.Windows.Forms.Padding(3, 0, 10, 7);
            this.linkLabelFooter.Name = "linkLabelFooter";
            this.linkLabelFooter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelFooter.Size = new System.Drawing.Size(41, 15);
            this.linkLabelFooter.TabIndex = 9;
            this.linkLabelFooter.Text = "Footer";
            // 
            // groupBoxReferenceSettings
            // 
            this.groupBoxReferenceSettings.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxReferenceSettings.Controls.Add(this.tableLayoutPanelReferenceSettings);
            this.groupBoxReferenceSettings.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxReferenceSettings.Location = new System.Drawing.Point(3, 239);
            this.groupBoxReferenceSettings.Name = "groupBoxReferenceSettings";
            this.groupBoxReferenceSettings.Size = new System.Drawing.Size(402, 251);
            this.groupBoxReferenceSettings.TabIndex = 4;
            this.groupBoxReferenceSettings.TabStop = false;
            this.groupBoxReferenceSettings.Text = "Reference Settings";
            // 
            // tableLayoutPanelReferenceSettings
            // 
            this.tableLayoutPanelReferenceSettings.ColumnCount = 2;
            this.tableLayoutPanelReferenceSettings.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66666F));
            this.tableLayoutPanelReferenceSettings.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppHeaderReferenceHandling, 0, 6);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppHeaderReferenceHandling, 0, 5);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppRunningHeaderChapterVerseSeparator, 0, 1);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppRunningHeaderChapterVerseSeparator, 1, 1);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppRunningHeaderConsecutiveSeparator, 0, 2);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppRunningHeaderConsecutiveSeparator, 1, 2);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly, 0, 4);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly, 1, 4);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppRunningHeaderNonConsecutiveSeparator, 0, 3);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppRunningHeaderNonConsecutiveSeparator, 1, 3);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.linkLabelppRunningHeaderBookNameChapterSeparator, 0, 0);
            this.tableLayoutPanelReferenceSettings.Controls.Add(this.ppRunningHeaderBookNameChapterSeparator, 1, 0);
            this.tableLayoutPanelReferenceSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelReferenceSettings.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelReferenceSettings.Name = "tableLayoutPanelReferenceSettings";
            this.tableLayoutPanelReferenceSettings.RowCount = 8;
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
            this.tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelReferenceSettings.Size = new System.Drawing.Size(396, 229);
            this.tableLayoutPanelReferenceSettings.TabIndex = 1;
            // 
            // ppHeaderReferenceHandling
            // 
            this.ppHeaderReferenceHandling.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelReferenceSettings.SetColumnSpan(this.ppHeaderReferenceHandling, 2);
            this.ppHeaderReferenceHandling.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppHeaderReferenceHandling.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHeaderReferenceHandling.FormattingEnabled = true;
            this.ppHeaderReferenceHandling.Location = new System.Drawing.Point(3, 193);
            this.ppHeaderReferenceHandling.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppHeaderReferenceHandling.Name = "ppHeaderReferenceHandling";
            this.ppHeaderReferenceHandling.Size = new System.Drawing.Size(373, 23);
            this.ppHeaderReferenceHandling.TabIndex = 19;
            // 
            // linkLabelppHeaderReferenceHandling
            // 
            this.linkLabelppHeaderReferenceHandling.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.linkLabelppHeaderReferenceHandling.AutoSize = true;
            this.tableLayoutPanelReferenceSettings.SetColumnSpan(this.linkLabelppHeaderReferenceHandling, 2);
            this.linkLabelppHeaderReferenceHandling.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderReferenceHandling.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppHeaderReferenceHandling.Location = new System.Drawing.Point(3, 173);
            this.linkLabelppHeaderReferenceHandling.Name = "linkLabelppHeaderReferenceHandling";
            this.linkLabelppHeaderReferenceHandling.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppHeaderReferenceHandling.Size = new System.Drawing.Size(218, 15);
            this.linkLabelppHeaderReferenceHandling.TabIndex = 10;
            this.linkLabelppHeaderReferenceHandling.Text = "When a Page Begins with a Partial Verse:";
            // 
            // linkLabelppRunningHeaderChapterVerseSeparator
            // 
            this.linkLabelppRunningHeaderChapterVerseSeparator.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppRunningHeaderChapterVerseSeparator.AutoSize = true;
            this.linkLabelppRunningHeaderChapterVerseSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderChapterVerseSeparator.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderChapterVerseSeparator.Location = new System.Drawing.Point(126, 42);
            this.linkLabelppRunningHeaderChapterVerseSeparator.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppRunningHeaderChapterVerseSeparator.Name = "linkLabelppRunningHeaderChapterVerseSeparator";
            this.linkLabelppRunningHeaderChapterVerseSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderChapterVerseSeparator.Size = new System.Drawing.Size(134, 15);
            this.linkLabelppRunningHeaderChapterVerseSeparator.TabIndex = 17;
            this.linkLabelppRunningHeaderChapterVerseSeparator.Text = "Chapter/Verse Separator";
            this.linkLabelppRunningHeaderChapterVerseSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppRunningHeaderChapterVerseSeparator
            // 
            this.ppRunningHeaderChapterVerseSeparator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderChapterVerseSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppRunningHeaderChapterVerseSeparator.Location = new System.Drawing.Point(266, 38);
            this.ppRunningHeaderChapterVerseSeparator.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppRunningHeaderChapterVerseSeparator.Name = "ppRunningHeaderChapterVerseSeparator";
            this.ppRunningHeaderChapterVerseSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderChapterVerseSeparator.Size = new System.Drawing.Size(110, 23);
            this.ppRunningHeaderChapterVerseSeparator.TabIndex = 26;
            this.ppRunningHeaderChapterVerseSeparator.Leave += new System.EventHandler(this.ppRunningHeaderChapterVerseSeparator_Leave);
            // 
            // linkLabelppRunningHeaderConsecutiveSeparator
            // 
            this.linkLabelppRunningHeaderConsecutiveSeparator.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppRunningHeaderConsecutiveSeparator.AutoSize = true;
            this.linkLabelppRunningHeaderConsecutiveSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderConsecutiveSeparator.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderConsecutiveSeparator.Location = new System.Drawing.Point(80, 73);
            this.linkLabelppRunningHeaderConsecutiveSeparator.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppRunningHeaderConsecutiveSeparator.Name = "linkLabelppRunningHeaderConsecutiveSeparator";
            this.linkLabelppRunningHeaderConsecutiveSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderConsecutiveSeparator.Size = new System.Drawing.Size(180, 15);
            this.linkLabelppRunningHeaderConsecutiveSeparator.TabIndex = 13;
            this.linkLabelppRunningHeaderConsecutiveSeparator.Text = "Consecutive Reference Separator";
            this.linkLabelppRunningHeaderConsecutiveSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppRunningHeaderConsecutiveSeparator
            // 
            this.ppRunningHeaderConsecutiveSeparator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderConsecutiveSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppRunningHeaderConsecutiveSeparator.Location = new System.Drawing.Point(266, 69);
            this.ppRunningHeaderConsecutiveSeparator.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppRunningHeaderConsecutiveSeparator.Name = "ppRunningHeaderConsecutiveSeparator";
            this.ppRunningHeaderConsecutiveSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderConsecutiveSeparator.Size = new System.Drawing.Size(110, 23);
            this.ppRunningHeaderConsecutiveSeparator.TabIndex = 24;
            this.ppRunningHeaderConsecutiveSeparator.Leave += new System.EventHandler(this.ppRunningHeaderConsecutiveSeparator_Leave);
            // 
            // linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly
            // 
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.AutoSize = true;
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = new System.Drawing.Point(4, 129);
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly";
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = new System.Drawing.Size(256, 30);
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 14;
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = "Non-Consecutive Reference Separator for Verse Ranges";
            this.linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppRunningHeaderNonConsecutiveSeparatorVerseOnly
            // 
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = new System.Drawing.Point(266, 133);
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "ppRunningHeaderNonConsecutiveSeparatorVerseOnly";
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = new System.Drawing.Size(110, 23);
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 22;
            this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Leave += new System.EventHandler(this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly_Leave);
            // 
            // linkLabelppRunningHeaderNonConsecutiveSeparator
            // 
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.AutoSize = true;
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Location = new System.Drawing.Point(34, 97);
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Name = "linkLabelppRunningHeaderNonConsecutiveSeparator";
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Size = new System.Drawing.Size(226, 30);
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.TabIndex = 18;
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.Text = "Non-Consecutive Reference Separator for Chapter Ranges";
            this.linkLabelppRunningHeaderNonConsecutiveSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppRunningHeaderNonConsecutiveSeparator
            // 
            this.ppRunningHeaderNonConsecutiveSeparator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderNonConsecutiveSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppRunningHeaderNonConsecutiveSeparator.Location = new System.Drawing.Point(266, 101);
            this.ppRunningHeaderNonConsecutiveSeparator.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppRunningHeaderNonConsecutiveSeparator.Name = "ppRunningHeaderNonConsecutiveSeparator";
            this.ppRunningHeaderNonConsecutiveSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderNonConsecutiveSeparator.Size = new System.Drawing.Size(110, 23);
            this.ppRunningHeaderNonConsecutiveSeparator.TabIndex = 25;
            this.ppRunningHeaderNonConsecutiveSeparator.Leave += new System.EventHandler(this.ppRunningHeaderNonConsecutiveSeparator_Leave);
            // 
            // linkLabelppRunningHeaderBookNameChapterSeparator
            // 
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppRunningHeaderBookNameChapterSeparator.AutoSize = true;
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderBookNameChapterSeparator.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Location = new System.Drawing.Point(93, 11);
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Name = "linkLabelppRunningHeaderBookNameChapterSeparator";
            this.linkLabelppRunningHeaderBookNameChapterSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Size = new System.Drawing.Size(167, 15);
            this.linkLabelppRunningHeaderBookNameChapterSeparator.TabIndex = 27;
            this.linkLabelppRunningHeaderBookNameChapterSeparator.Text = "Book name/Chapter Separator";
            this.linkLabelppRunningHeaderBookNameChapterSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppRunningHeaderBookNameChapterSeparator
            // 
            this.ppRunningHeaderBookNameChapterSeparator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderBookNameChapterSeparator.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppRunningHeaderBookNameChapterSeparator.Location = new System.Drawing.Point(266, 7);
            this.ppRunningHeaderBookNameChapterSeparator.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppRunningHeaderBookNameChapterSeparator.Name = "ppRunningHeaderBookNameChapterSeparator";
            this.ppRunningHeaderBookNameChapterSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderBookNameChapterSeparator.Size = new System.Drawing.Size(110, 23);
            this.ppRunningHeaderBookNameChapterSeparator.TabIndex = 28;
            // 
            // tabPageOther
            // 
            this.tabPageOther.BackColor = System.Drawing.Color.Transparent;
            this.tabPageOther.Controls.Add(this.tableLayoutPanelOther);
            this.tabPageOther.Location = new System.Drawing.Point(124, 4);
            this.tabPageOther.Name = "tabPageOther";
            this.tabPageOther.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
            this.tabPageOther.Size = new System.Drawing.Size(857, 582);
            this.tabPageOther.TabIndex = 6;
            this.tabPageOther.Text = "Other";
            this.tabPageOther.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanelOther
            // 
            this.tableLayoutPanelOther.ColumnCount = 3;
            this.tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
            this.tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelOther.Controls.Add(this.ppConcordance, 0, 4);
            this.tableLayoutPanelOther.Controls.Add(this.groupBoxTypefaceNames, 0, 0);
            this.tableLayoutPanelOther.Controls.Add(this.groupBoxIllustrations, 0, 2);
            this.tableLayoutPanelOther.Controls.Add(this.groupBoxTables, 2, 2);
            this.tableLayoutPanelOther.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelOther.Location = new System.Drawing.Point(21, 11);
            this.tableLayoutPanelOther.Name = "tableLayoutPanelOther";
            this.tableLayoutPanelOther.RowCount = 6;
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 215F));
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 133F));
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 155F));
            this.tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelOther.Size = new System.Drawing.Size(817, 568);
            this.tableLayoutPanelOther.TabIndex = 0;
            // 
            // ppConcordance
            // 
            this.ppConcordance.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ppConcordance.Checked = false;
            this.ppConcordance.Controls.Add(this.tableLayoutPanelConcordance);
            this.ppConcordance.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.ppConcordance.Location = new System.Drawing.Point(3, 353);
            this.ppConcordance.Name = "ppConcordance";
            this.ppConcordance.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppConcordance.Size = new System.Drawing.Size(397, 149);
            this.ppConcordance.TabIndex = 5;
            this.ppConcordance.TabStop = false;
            this.ppConcordance.Text = "Concordance Builder / Name Index Builder";
            this.ppConcordance.CheckedChanged += new System.EventHandler<System.EventArgs>(this.ppControlEnableDisable);
            // 
            // tableLayoutPanelConcordance
            // 
            this.tableLayoutPanelConcordance.ColumnCount = 4;
            this.tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelConcordance.Controls.Add(this.linkLabelppConcNumberOfColumns, 0, 0);
            this.tableLayoutPanelConcordance.Controls.Add(this.ppConcNumberOfColumns, 1, 0);
            this.tableLayoutPanelConcordance.Controls.Add(this.labelConcColWidth, 0, 1);
            this.tableLayoutPanelConcordance.Controls.Add(this.linkLabelppConcContinuationChar, 0, 3);
            this.tableLayoutPanelConcordance.Controls.Add(this.ppConcContinuationChar, 1, 3);
            this.tableLayoutPanelConcordance.Controls.Add(this.ppConcContinueKeyword, 1, 2);
            this.tableLayoutPanelConcordance.Controls.Add(this.linkLabelppConcContinuationCharLoc, 2, 3);
            this.tableLayoutPanelConcordance.Controls.Add(this.ppConcContinuationCharLoc, 3, 3);
            this.tableLayoutPanelConcordance.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelConcordance.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelConcordance.Name = "tableLayoutPanelConcordance";
            this.tableLayoutPanelConcordance.RowCount = 5;
            this.tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
            this.tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelConcordance.Size = new System.Drawing.Size(391, 127);
            this.tableLayoutPanelConcordance.TabIndex = 7;
            // 
            // linkLabelppConcNumberOfColumns
            // 
            this.linkLabelppConcNumberOfColumns.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppConcNumberOfColumns.AutoSize = true;
            this.linkLabelppConcNumberOfColumns.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppConcNumberOfColumns.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppConcNumberOfColumns.Location = new System.Drawing.Point(42, 11);
            this.linkLabelppConcNumberOfColumns.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
            this.linkLabelppConcNumberOfColumns.Name = "linkLabelppConcNumberOfColumns";
            this.linkLabelppConcNumberOfColumns.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppConcNumberOfColumns.Size = new System.Drawing.Size(55, 15);
            this.linkLabelppConcNumberOfColumns.TabIndex = 13;
            this.linkLabelppConcNumberOfColumns.Text = "Columns";
            // 
            // ppConcNumberOfColumns
            // 
            this.ppConcNumberOfColumns.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppConcNumberOfColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppConcNumberOfColumns.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppConcNumberOfColumns.FormattingEnabled = true;
            this.ppConcNumberOfColumns.Location = new System.Drawing.Point(100, 7);
            this.ppConcNumberOfColumns.Name = "ppConcNumberOfColumns";
            this.ppConcNumberOfColumns.Size = new System.Drawing.Size(63, 23);
            this.ppConcNumberOfColumns.TabIndex = 17;
            this.ppConcNumberOfColumns.SelectedIndexChanged += new System.EventHandler(this.UpdateConcColWidthLabel);
            // 
            // labelConcColWidth
            // 
            this.labelConcColWidth.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.labelConcColWidth.AutoSize = true;
            this.tableLayoutPanelConcordance.SetColumnSpan(this.labelConcColWidth, 2);
            this.labelConcColWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelConcColWidth.Location = new System.Drawing.Point(103, 35);
            this.labelConcColWidth.Margin = new System.Windows.Forms.Padding(0, 2, 0, 7);
            this.labelConcColWidth.Name = "labelConcColWidth";
            this.labelConcColWidth.Size = new System.Drawing.Size(91, 15);
            this.labelConcColWidth.TabIndex = 21;
            this.labelConcColWidth.Text = "Column Width: ";
            // 
            // linkLabelppConcContinuationChar
            // 
            this.linkLabelppConcContinuationChar.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.linkLabelppConcContinuationChar.AutoSize = true;
            this.linkLabelppConcContinuationChar.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppConcContinuationChar.ForeColor = System.Drawing.Color.Black;
        }
    }
}
