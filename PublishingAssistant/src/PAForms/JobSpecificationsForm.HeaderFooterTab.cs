using PtxUtils;
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.XPath;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		/// <summary>
		/// Initial component part 9
		/// </summary>
		private void InitializeComponentPart9()
		{
			ppHyphenationZone.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right)));
			this.tableLayoutPanelHyphenation.SetColumnSpan(ppHyphenationZone, 2);
			ppHyphenationZone.Font = new Font("Segoe UI", 9F);
			ppHyphenationZone.ForeColor = Color.Gray;
			ppHyphenationZone.Location = new Point(104, 104);
			ppHyphenationZone.Margin = new Padding(3, 3, 20, 3);
			ppHyphenationZone.Name = "ppHyphenationZone";
			ppHyphenationZone.RightToLeft = RightToLeft.No;
			ppHyphenationZone.Size = new Size(94, 23);
			ppHyphenationZone.TabIndex = 23;
			ppHyphenationZone.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			ppHyphenateCapitalizedWords.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppHyphenateCapitalizedWords.AutoSize = true;
			this.tableLayoutPanelHyphenation.SetColumnSpan(ppHyphenateCapitalizedWords, 5);
			ppHyphenateCapitalizedWords.Font = new Font("Segoe UI", 9F);
			ppHyphenateCapitalizedWords.Location = new Point(6, 145);
			ppHyphenateCapitalizedWords.Margin = new Padding(6, 0, 3, 0);
			ppHyphenateCapitalizedWords.Name = "ppHyphenateCapitalizedWords";
			ppHyphenateCapitalizedWords.Size = new Size(182, 19);
			ppHyphenateCapitalizedWords.TabIndex = 24;
			ppHyphenateCapitalizedWords.Text = "Hyphenate Capitalized Words";
			ppHyphenateCapitalizedWords.UseVisualStyleBackColor = true;
			ppHyphenateLastWord.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppHyphenateLastWord.AutoSize = true;
			this.tableLayoutPanelHyphenation.SetColumnSpan(ppHyphenateLastWord, 5);
			ppHyphenateLastWord.Font = new Font("Segoe UI", 9F);
			ppHyphenateLastWord.Location = new Point(6, 166);
			ppHyphenateLastWord.Margin = new Padding(6, 0, 3, 0);
			ppHyphenateLastWord.Name = "ppHyphenateLastWord";
			ppHyphenateLastWord.Size = new Size(210, 19);
			ppHyphenateLastWord.TabIndex = 25;
			ppHyphenateLastWord.Text = "Hyphenate Last Word in Paragraph";
			ppHyphenateLastWord.UseVisualStyleBackColor = true;
			ppHyphenateAcrossColumns.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppHyphenateAcrossColumns.AutoSize = true;
			this.tableLayoutPanelHyphenation.SetColumnSpan(ppHyphenateAcrossColumns, 5);
			ppHyphenateAcrossColumns.Font = new Font("Segoe UI", 9F);
			ppHyphenateAcrossColumns.Location = new Point(6, 187);
			ppHyphenateAcrossColumns.Margin = new Padding(6, 0, 3, 0);
			ppHyphenateAcrossColumns.Name = "ppHyphenateAcrossColumns";
			ppHyphenateAcrossColumns.Size = new Size(173, 19);
			ppHyphenateAcrossColumns.TabIndex = 26;
			ppHyphenateAcrossColumns.Text = "Hyphenate Across Columns";
			ppHyphenateAcrossColumns.UseVisualStyleBackColor = true;
			// 
			// ppIgnoreUnapprovedHyphenation
			// 
			ppIgnoreUnapprovedHyphenation.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppIgnoreUnapprovedHyphenation.AutoSize = true;
			this.tableLayoutPanelHyphenation.SetColumnSpan(ppIgnoreUnapprovedHyphenation, 6);
			ppIgnoreUnapprovedHyphenation.Font = new Font("Segoe UI", 9F);
			ppIgnoreUnapprovedHyphenation.Location = new Point(6, 208);
			ppIgnoreUnapprovedHyphenation.Margin = new Padding(6, 0, 3, 0);
			ppIgnoreUnapprovedHyphenation.Name = "ppIgnoreUnapprovedHyphenation";
			ppIgnoreUnapprovedHyphenation.Size = new Size(370, 19);
			ppIgnoreUnapprovedHyphenation.TabIndex = 27;
			ppIgnoreUnapprovedHyphenation.Text = "Ignore Unapproved Hyphenation Guesses (hyphenatedWords.txt)";
			ppIgnoreUnapprovedHyphenation.UseVisualStyleBackColor = true;
			// 
			// tabPageHeadersFooters
			// 
			tabPageHeadersFooters.BackColor = Color.Transparent;
			tabPageHeadersFooters.Controls.Add(tableLayoutPanelHeaderFooter);
			tabPageHeadersFooters.Location = new System.Drawing.Point(124, 4);
			tabPageHeadersFooters.Name = "tabPageHeadersFooters";
			tabPageHeadersFooters.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
			tabPageHeadersFooters.Size = new System.Drawing.Size(857, 582);
			tabPageHeadersFooters.TabIndex = 5;
			tabPageHeadersFooters.Text = "Headers/Footers";
			tabPageHeadersFooters.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelHeaderFooter
			// 
			tableLayoutPanelHeaderFooter.ColumnCount = 2;
			tableLayoutPanelHeaderFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			tableLayoutPanelHeaderFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			tableLayoutPanelHeaderFooter.Controls.Add(tableLayoutPanelPageNumber, 1, 2);
			tableLayoutPanelHeaderFooter.Controls.Add(groupBoxHeader, 0, 0);
			tableLayoutPanelHeaderFooter.Controls.Add(groupBoxFooters, 0, 1);
			tableLayoutPanelHeaderFooter.Controls.Add(groupBoxReferenceSettings, 0, 2);
			tableLayoutPanelHeaderFooter.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelHeaderFooter.Location = new System.Drawing.Point(21, 11);
			tableLayoutPanelHeaderFooter.Name = "tableLayoutPanelHeaderFooter";
			tableLayoutPanelHeaderFooter.RowCount = 4;
			tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 148F));
			tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 88F));
			tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 257F));
			tableLayoutPanelHeaderFooter.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelHeaderFooter.Size = new System.Drawing.Size(817, 568);
			tableLayoutPanelHeaderFooter.TabIndex = 0;
			// 
			// tableLayoutPanelPageNumber
			// 
			tableLayoutPanelPageNumber.ColumnCount = 2;
			tableLayoutPanelPageNumber.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
			tableLayoutPanelPageNumber.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66667F));
			tableLayoutPanelPageNumber.Controls.Add(linkLabelppPageNumberScriptName, 0, 0);
			tableLayoutPanelPageNumber.Controls.Add(ppPageNumberScriptName, 1, 0);
			tableLayoutPanelPageNumber.Controls.Add(linkLabelppFirstPageHeaders, 0, 1);
			tableLayoutPanelPageNumber.Controls.Add(ppFirstPageHeaders, 1, 1);
			tableLayoutPanelPageNumber.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelPageNumber.Location = new System.Drawing.Point(411, 239);
			tableLayoutPanelPageNumber.Name = "tableLayoutPanelPageNumber";
			tableLayoutPanelPageNumber.RowCount = 3;
			tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52F));
			tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			tableLayoutPanelPageNumber.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelPageNumber.Size = new System.Drawing.Size(403, 251);
			tableLayoutPanelPageNumber.TabIndex = 5;
			// 
			// linkLabelppPageNumberScriptName
			// 
			linkLabelppPageNumberScriptName.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppPageNumberScriptName.AutoSize = true;
			linkLabelppPageNumberScriptName.Font = new Font("Segoe UI", 9F);
			linkLabelppPageNumberScriptName.ForeColor = Color.Black;
			linkLabelppPageNumberScriptName.Location = new Point(18, 30);
			linkLabelppPageNumberScriptName.Margin = new Padding(3, 0, 3, 7);
			linkLabelppPageNumberScriptName.Name = "linkLabelppPageNumberScriptName";
			linkLabelppPageNumberScriptName.RightToLeft = RightToLeft.No;
			linkLabelppPageNumberScriptName.Size = new Size(113, 15);
			linkLabelppPageNumberScriptName.TabIndex = 12;
			linkLabelppPageNumberScriptName.Text = "Page Number Script";
			// 
			// ppPageNumberScriptName
			// 
			ppPageNumberScriptName.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppPageNumberScriptName.DropDownStyle = ComboBoxStyle.DropDownList;
			ppPageNumberScriptName.DropDownWidth = 300;
			ppPageNumberScriptName.Font = new Font("Segoe UI", 9F);
			ppPageNumberScriptName.FormattingEnabled = true;
			ppPageNumberScriptName.Location = new Point(137, 26);
			ppPageNumberScriptName.Margin = new Padding(3, 3, 20, 3);
			ppPageNumberScriptName.Name = "ppPageNumberScriptName";
			ppPageNumberScriptName.Size = new Size(246, 23);
			ppPageNumberScriptName.TabIndex = 20;
			// 
			// linkLabelppFirstPageHeaders
			// 
			linkLabelppFirstPageHeaders.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppFirstPageHeaders.AutoSize = true;
			linkLabelppFirstPageHeaders.Font = new Font("Segoe UI", 9F);
			linkLabelppFirstPageHeaders.ForeColor = Color.Black;
			linkLabelppFirstPageHeaders.Location = new Point(27, 60);
			linkLabelppFirstPageHeaders.Margin = new Padding(3, 0, 3, 7);
			linkLabelppFirstPageHeaders.Name = "linkLabelppFirstPageHeaders";
			linkLabelppFirstPageHeaders.RightToLeft = RightToLeft.No;
			linkLabelppFirstPageHeaders.Size = new Size(104, 15);
			linkLabelppFirstPageHeaders.TabIndex = 21;
			linkLabelppFirstPageHeaders.Text = "First Page Headers";
			// 
			// ppFirstPageHeaders
			// 
			ppFirstPageHeaders.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppFirstPageHeaders.DropDownStyle = ComboBoxStyle.DropDownList;
			ppFirstPageHeaders.DropDownWidth = 300;
			ppFirstPageHeaders.Font = new Font("Segoe UI", 9F);
			ppFirstPageHeaders.FormattingEnabled = true;
			ppFirstPageHeaders.Location = new Point(137, 55);
			ppFirstPageHeaders.Margin = new Padding(3, 3, 20, 3);
			ppFirstPageHeaders.Name = "ppFirstPageHeaders";
			ppFirstPageHeaders.Size = new Size(246, 23);
			ppFirstPageHeaders.TabIndex = 22;
			// 
			// groupBoxHeader
			// 
			groupBoxHeader.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right))));
			this.tableLayoutPanelHeaderFooter.SetColumnSpan(groupBoxHeader, 2);
			groupBoxHeader.Controls.Add(tableLayoutPanel3);
			groupBoxHeader.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			groupBoxHeader.Location = new System.Drawing.Point(3, 3);
			groupBoxHeader.Name = "groupBoxHeader";
			groupBoxHeader.Size = new System.Drawing.Size(811, 142);
			groupBoxHeader.TabIndex = 2;
			groupBoxHeader.TabStop = false;
			groupBoxHeader.Text = "Header";
			// 
			// tableLayoutPanel3
			// 
			tableLayoutPanel3.ColumnCount = 4;
			tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
			tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderInsideLP, 3, 0);
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderCenterLP, 2, 0);
			tableLayoutPanel3.Controls.Add(ppHeaderOutsideRP, 3, 3);
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderCenterRP, 2, 2);
			tableLayoutPanel3.Controls.Add(ppHeaderCenterRP, 2, 3);
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderInsideRP, 1, 2);
			tableLayoutPanel3.Controls.Add(ppHeaderInsideRP, 1, 3);
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderOutsideRP, 3, 2);
			tableLayoutPanel3.Controls.Add(linkLabelppHeaderOutsideLP, 1, 0);
			tableLayoutPanel3.Controls.Add(ppHeaderOutsideLP, 1, 1);
			tableLayoutPanel3.Controls.Add(ppHeaderCenterLP, 2, 1);
			tableLayoutPanel3.Controls.Add(linkLabelHeaderRP, 0, 3);
			tableLayoutPanel3.Controls.Add(linkLabelHeaderLP, 0, 1);
			tableLayoutPanel3.Controls.Add(ppHeaderInsideLP, 3, 1);
			tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanel3.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanel3.Name = "tableLayoutPanel3";
			tableLayoutPanel3.RowCount = 5;
			tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19F));
			tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
			tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanel3.Size = new System.Drawing.Size(805, 120);
			tableLayoutPanel3.TabIndex = 0;
			// 
			// linkLabelppHeaderInsideLP
			// 
			linkLabelppHeaderInsideLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderInsideLP.AutoSize = true;
			linkLabelppHeaderInsideLP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderInsideLP.Location = new System.Drawing.Point(664, 4);
			linkLabelppHeaderInsideLP.Name = "linkLabelppHeaderInsideLP";
			linkLabelppHeaderInsideLP.Size = new System.Drawing.Size(38, 15);
			linkLabelppHeaderInsideLP.TabIndex = 0;
			linkLabelppHeaderInsideLP.Text = "Inside";
			// 
			// linkLabelppHeaderCenterLP
			// 
			linkLabelppHeaderCenterLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderCenterLP.AutoSize = true;
			linkLabelppHeaderCenterLP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderCenterLP.Location = new System.Drawing.Point(420, 4);
			linkLabelppHeaderCenterLP.Name = "linkLabelppHeaderCenterLP";
			linkLabelppHeaderCenterLP.Size = new System.Drawing.Size(42, 15);
			linkLabelppHeaderCenterLP.TabIndex = 1;
			linkLabelppHeaderCenterLP.Text = "Center";
			// 
			// ppHeaderOutsideRP
			// 
			ppHeaderOutsideRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderOutsideRP.Font = new Font("Segoe UI", 9F);
			ppHeaderOutsideRP.FormattingEnabled = true;
			ppHeaderOutsideRP.Location = new System.Drawing.Point(572, 84);
			ppHeaderOutsideRP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderOutsideRP.Name = "ppHeaderOutsideRP";
			ppHeaderOutsideRP.Size = new System.Drawing.Size(223, 23);
			ppHeaderOutsideRP.TabIndex = 16;
			ppHeaderOutsideRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppHeaderCenterRP
			// 
			linkLabelppHeaderCenterRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderCenterRP.AutoSize = true;
			linkLabelppHeaderCenterRP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderCenterRP.Location = new System.Drawing.Point(420, 64);
			linkLabelppHeaderCenterRP.Name = "linkLabelppHeaderCenterRP";
			linkLabelppHeaderCenterRP.Size = new System.Drawing.Size(42, 15);
			linkLabelppHeaderCenterRP.TabIndex = 2;
			linkLabelppHeaderCenterRP.Text = "Center";
			// 
			// ppHeaderCenterRP
			// 
			ppHeaderCenterRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderCenterRP.Font = new Font("Segoe UI", 9F);
			ppHeaderCenterRP.FormattingEnabled = true;
			ppHeaderCenterRP.Location = new System.Drawing.Point(331, 84);
			ppHeaderCenterRP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderCenterRP.Name = "ppHeaderCenterRP";
			ppHeaderCenterRP.Size = new System.Drawing.Size(221, 23);
			ppHeaderCenterRP.TabIndex = 15;
			ppHeaderCenterRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppHeaderInsideRP
			// 
			linkLabelppHeaderInsideRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderInsideRP.AutoSize = true;
			linkLabelppHeaderInsideRP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderInsideRP.Location = new System.Drawing.Point(181, 64);
			linkLabelppHeaderInsideRP.Name = "linkLabelppHeaderInsideRP";
			linkLabelppHeaderInsideRP.Size = new System.Drawing.Size(38, 15);
			linkLabelppHeaderInsideRP.TabIndex = 1;
			linkLabelppHeaderInsideRP.Text = "Inside";
			// 
			// ppHeaderInsideRP
			// 
			ppHeaderInsideRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderInsideRP.Font = new Font("Segoe UI", 9F);
			ppHeaderInsideRP.FormattingEnabled = true;
			ppHeaderInsideRP.Location = new System.Drawing.Point(90, 84);
			ppHeaderInsideRP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderInsideRP.Name = "ppHeaderInsideRP";
			ppHeaderInsideRP.Size = new System.Drawing.Size(221, 23);
			ppHeaderInsideRP.TabIndex = 14;
			ppHeaderInsideRP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppHeaderOutsideRP
			// 
			linkLabelppHeaderOutsideRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderOutsideRP.AutoSize = true;
			linkLabelppHeaderOutsideRP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderOutsideRP.Location = new System.Drawing.Point(659, 64);
			linkLabelppHeaderOutsideRP.Name = "linkLabelppHeaderOutsideRP";
			linkLabelppHeaderOutsideRP.Size = new System.Drawing.Size(48, 15);
			linkLabelppHeaderOutsideRP.TabIndex = 2;
			linkLabelppHeaderOutsideRP.Text = "Outside";
			// 
			// linkLabelppHeaderOutsideLP
			// 
			linkLabelppHeaderOutsideLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppHeaderOutsideLP.AutoSize = true;
			linkLabelppHeaderOutsideLP.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderOutsideLP.Location = new System.Drawing.Point(176, 4);
			linkLabelppHeaderOutsideLP.Name = "linkLabelppHeaderOutsideLP";
			linkLabelppHeaderOutsideLP.Size = new System.Drawing.Size(48, 15);
			linkLabelppHeaderOutsideLP.TabIndex = 3;
			linkLabelppHeaderOutsideLP.Text = "Outside";
			// 
			// ppHeaderOutsideLP
			// 
			ppHeaderOutsideLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderOutsideLP.Font = new Font("Segoe UI", 9F);
			ppHeaderOutsideLP.FormattingEnabled = true;
			ppHeaderOutsideLP.Location = new System.Drawing.Point(90, 24);
			ppHeaderOutsideLP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderOutsideLP.Name = "ppHeaderOutsideLP";
			ppHeaderOutsideLP.Size = new System.Drawing.Size(221, 23);
			ppHeaderOutsideLP.TabIndex = 13;
			ppHeaderOutsideLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// ppHeaderCenterLP
			// 
			ppHeaderCenterLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderCenterLP.Font = new Font("Segoe UI", 9F);
			ppHeaderCenterLP.FormattingEnabled = true;
			ppHeaderCenterLP.Location = new System.Drawing.Point(331, 24);
			ppHeaderCenterLP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderCenterLP.Name = "ppHeaderCenterLP";
			ppHeaderCenterLP.Size = new System.Drawing.Size(221, 23);
			ppHeaderCenterLP.TabIndex = 11;
			ppHeaderCenterLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelHeaderRP
			// 
			linkLabelHeaderRP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelHeaderRP.AutoSize = true;
			linkLabelHeaderRP.Font = new Font("Segoe UI", 9F);
			linkLabelHeaderRP.ForeColor = Color.Black;
			linkLabelHeaderRP.Location = new System.Drawing.Point(6, 88);
			linkLabelHeaderRP.Margin = new Padding(3, 0, 10, 7);
			linkLabelHeaderRP.Name = "linkLabelHeaderRP";
			linkLabelHeaderRP.RightToLeft = RightToLeft.No;
			linkLabelHeaderRP.Size = new Size(64, 15);
			linkLabelHeaderRP.TabIndex = 8;
			linkLabelHeaderRP.Text = "Right Page";
			// 
			// linkLabelHeaderLP
			// 
			linkLabelHeaderLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelHeaderLP.AutoSize = true;
			linkLabelHeaderLP.Font = new Font("Segoe UI", 9F);
			linkLabelHeaderLP.ForeColor = Color.Black;
			linkLabelHeaderLP.Location = new System.Drawing.Point(14, 28);
			linkLabelHeaderLP.Margin = new Padding(3, 0, 10, 7);
			linkLabelHeaderLP.Name = "linkLabelHeaderLP";
			linkLabelHeaderLP.RightToLeft = RightToLeft.No;
			linkLabelHeaderLP.Size = new Size(56, 15);
			linkLabelHeaderLP.TabIndex = 7;
			linkLabelHeaderLP.Text = "Left Page";
			// 
			// ppHeaderInsideLP
			// 
			ppHeaderInsideLP.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppHeaderInsideLP.Font = new Font("Segoe UI", 9F);
			ppHeaderInsideLP.FormattingEnabled = true;
			ppHeaderInsideLP.Location = new System.Drawing.Point(572, 24);
			ppHeaderInsideLP.Margin = new Padding(10, 3, 10, 3);
			ppHeaderInsideLP.Name = "ppHeaderInsideLP";
			ppHeaderInsideLP.Size = new System.Drawing.Size(223, 23);
			ppHeaderInsideLP.TabIndex = 10;
			ppHeaderInsideLP.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// groupBoxFooters
			// 
			groupBoxFooters.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right))));
			this.tableLayoutPanelHeaderFooter.SetColumnSpan(groupBoxFooters, 2);
			groupBoxFooters.Controls.Add(tableLayoutPanelFooter);
			groupBoxFooters.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			groupBoxFooters.Location = new System.Drawing.Point(3, 151);
			groupBoxFooters.Name = "groupBoxFooters";
			groupBoxFooters.Size = new System.Drawing.Size(811, 82);
			groupBoxFooters.TabIndex = 3;
			groupBoxFooters.TabStop = false;
			groupBoxFooters.Text = "Footer";
			// 
			// tableLayoutPanelFooter
			// 
			tableLayoutPanelFooter.ColumnCount = 4;
			tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
			tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanelFooter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanelFooter.Controls.Add(ppFooterOutside, 3, 1);
			tableLayoutPanelFooter.Controls.Add(ppFooterCenter, 2, 1);
			tableLayoutPanelFooter.Controls.Add(linkLabelppFooterInside, 1, 0);
			tableLayoutPanelFooter.Controls.Add(ppFooterInside, 1, 1);
			tableLayoutPanelFooter.Controls.Add(linkLabelppFooterCenter, 2, 0);
			tableLayoutPanelFooter.Controls.Add(linkLabelppFooterOutside, 3, 0);
			tableLayoutPanelFooter.Controls.Add(linkLabelFooter, 0, 1);
			tableLayoutPanelFooter.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelFooter.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelFooter.Name = "tableLayoutPanelFooter";
			tableLayoutPanelFooter.RowCount = 3;
			tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19F));
			tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelFooter.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelFooter.Size = new System.Drawing.Size(805, 60);
			tableLayoutPanelFooter.TabIndex = 0;
			// 
			// ppFooterOutside
			// 
			ppFooterOutside.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppFooterOutside.Font = new Font("Segoe UI", 9F);
			ppFooterOutside.FormattingEnabled = true;
			ppFooterOutside.Location = new System.Drawing.Point(572, 24);
			ppFooterOutside.Margin = new Padding(10, 3, 10, 3);
			ppFooterOutside.Name = "ppFooterOutside";
			ppFooterOutside.Size = new System.Drawing.Size(223, 23);
			ppFooterOutside.TabIndex = 12;
			ppFooterOutside.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// ppFooterCenter
			// 
			ppFooterCenter.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppFooterCenter.Font = new Font("Segoe UI", 9F);
			ppFooterCenter.FormattingEnabled = true;
			ppFooterCenter.Location = new System.Drawing.Point(331, 24);
			ppFooterCenter.Margin = new Padding(10, 3, 10, 3);
			ppFooterCenter.Name = "ppFooterCenter";
			ppFooterCenter.Size = new System.Drawing.Size(221, 23);
			ppFooterCenter.TabIndex = 18;
			ppFooterCenter.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppFooterInside
			// 
			linkLabelppFooterInside.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppFooterInside.AutoSize = true;
			linkLabelppFooterInside.Font = new Font("Segoe UI", 9F);
			linkLabelppFooterInside.Location = new System.Drawing.Point(181, 4);
			linkLabelppFooterInside.Name = "linkLabelppFooterInside";
			linkLabelppFooterInside.Size = new System.Drawing.Size(38, 15);
			linkLabelppFooterInside.TabIndex = 4;
			linkLabelppFooterInside.Text = "Inside";
			// 
			// ppFooterInside
			// 
			ppFooterInside.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppFooterInside.Font = new Font("Segoe UI", 9F);
			ppFooterInside.FormattingEnabled = true;
			ppFooterInside.Location = new System.Drawing.Point(90, 24);
			ppFooterInside.Margin = new Padding(10, 3, 10, 3);
			ppFooterInside.Name = "ppFooterInside";
			ppFooterInside.Size = new System.Drawing.Size(221, 23);
			ppFooterInside.TabIndex = 17;
			ppFooterInside.Leave += new System.EventHandler(this.ppControlEnableDisable);
			// 
			// linkLabelppFooterCenter
			// 
			linkLabelppFooterCenter.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppFooterCenter.AutoSize = true;
			linkLabelppFooterCenter.Font = new Font("Segoe UI", 9F);
			linkLabelppFooterCenter.Location = new System.Drawing.Point(420, 4);
			linkLabelppFooterCenter.Name = "linkLabelppFooterCenter";
			linkLabelppFooterCenter.Size = new System.Drawing.Size(42, 15);
			linkLabelppFooterCenter.TabIndex = 4;
			linkLabelppFooterCenter.Text = "Center";
			// 
			// linkLabelppFooterOutside
			// 
			linkLabelppFooterOutside.Anchor = ((AnchorStyles)((AnchorStyles.Bottom)));
			linkLabelppFooterOutside.AutoSize = true;
			linkLabelppFooterOutside.Font = new Font("Segoe UI", 9F);
			linkLabelppFooterOutside.Location = new System.Drawing.Point(659, 4);
			linkLabelppFooterOutside.Name = "linkLabelppFooterOutside";
			linkLabelppFooterOutside.Size = new System.Drawing.Size(48, 15);
			linkLabelppFooterOutside.TabIndex = 4;
			linkLabelppFooterOutside.Text = "Outside";
			// 
			// linkLabelFooter
			// 
			linkLabelFooter.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelFooter.AutoSize = true;
			linkLabelFooter.Font = new Font("Segoe UI", 9F);
			linkLabelFooter.ForeColor = Color.Black;
			linkLabelFooter.Location = new System.Drawing.Point(29, 28);
			linkLabelFooter.Margin = new Padding(3, 0, 10, 7);
			linkLabelFooter.Name = "linkLabelFooter";
			linkLabelFooter.RightToLeft = RightToLeft.No;
			linkLabelFooter.Size = new Size(41, 15);
			linkLabelFooter.TabIndex = 9;
			linkLabelFooter.Text = "Footer";
			// 
			// groupBoxReferenceSettings
			// 
			groupBoxReferenceSettings.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right))));
			groupBoxReferenceSettings.Controls.Add(tableLayoutPanelReferenceSettings);
			groupBoxReferenceSettings.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			groupBoxReferenceSettings.Location = new System.Drawing.Point(3, 239);
			groupBoxReferenceSettings.Name = "groupBoxReferenceSettings";
			groupBoxReferenceSettings.Size = new System.Drawing.Size(402, 251);
			groupBoxReferenceSettings.TabIndex = 4;
			groupBoxReferenceSettings.TabStop = false;
			groupBoxReferenceSettings.Text = "Reference Settings";
			// 
			// tableLayoutPanelReferenceSettings
			// 
			tableLayoutPanelReferenceSettings.ColumnCount = 2;
			tableLayoutPanelReferenceSettings.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.66666F));
			tableLayoutPanelReferenceSettings.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
			tableLayoutPanelReferenceSettings.Controls.Add(ppHeaderReferenceHandling, 0, 6);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppHeaderReferenceHandling, 0, 5);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppRunningHeaderChapterVerseSeparator, 0, 1);
			tableLayoutPanelReferenceSettings.Controls.Add(ppRunningHeaderChapterVerseSeparator, 1, 1);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppRunningHeaderConsecutiveSeparator, 0, 2);
			tableLayoutPanelReferenceSettings.Controls.Add(ppRunningHeaderConsecutiveSeparator, 1, 2);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly, 0, 4);
			tableLayoutPanelReferenceSettings.Controls.Add(ppRunningHeaderNonConsecutiveSeparatorVerseOnly, 1, 4);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppRunningHeaderNonConsecutiveSeparator, 0, 3);
			tableLayoutPanelReferenceSettings.Controls.Add(ppRunningHeaderNonConsecutiveSeparator, 1, 3);
			tableLayoutPanelReferenceSettings.Controls.Add(linkLabelppRunningHeaderBookNameChapterSeparator, 0, 0);
			tableLayoutPanelReferenceSettings.Controls.Add(ppRunningHeaderBookNameChapterSeparator, 1, 0);
			tableLayoutPanelReferenceSettings.Dock = DockStyle.Fill;
			tableLayoutPanelReferenceSettings.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelReferenceSettings.Name = "tableLayoutPanelReferenceSettings";
			tableLayoutPanelReferenceSettings.RowCount = 8;
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			tableLayoutPanelReferenceSettings.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelReferenceSettings.Size = new System.Drawing.Size(396, 229);
			tableLayoutPanelReferenceSettings.TabIndex = 1;
			// 
			// ppHeaderReferenceHandling
			// 
			ppHeaderReferenceHandling.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			tableLayoutPanelReferenceSettings.SetColumnSpan(ppHeaderReferenceHandling, 2);
			ppHeaderReferenceHandling.DropDownStyle = ComboBoxStyle.DropDownList;
			ppHeaderReferenceHandling.Font = new Font("Segoe UI", 9F);
			ppHeaderReferenceHandling.FormattingEnabled = true;
			ppHeaderReferenceHandling.Location = new System.Drawing.Point(3, 193);
			ppHeaderReferenceHandling.Margin = new Padding(3, 3, 20, 3);
			ppHeaderReferenceHandling.Name = "ppHeaderReferenceHandling";
			ppHeaderReferenceHandling.Size = new System.Drawing.Size(373, 23);
			ppHeaderReferenceHandling.TabIndex = 19;
			// 
			// linkLabelppHeaderReferenceHandling
			// 
			linkLabelppHeaderReferenceHandling.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			linkLabelppHeaderReferenceHandling.AutoSize = true;
			tableLayoutPanelReferenceSettings.SetColumnSpan(linkLabelppHeaderReferenceHandling, 2);
			linkLabelppHeaderReferenceHandling.Font = new Font("Segoe UI", 9F);
			linkLabelppHeaderReferenceHandling.ForeColor = Color.Black;
			linkLabelppHeaderReferenceHandling.Location = new System.Drawing.Point(3, 173);
			linkLabelppHeaderReferenceHandling.Name = "linkLabelppHeaderReferenceHandling";
			linkLabelppHeaderReferenceHandling.RightToLeft = RightToLeft.No;
			linkLabelppHeaderReferenceHandling.Size = new Size(218, 15);
			linkLabelppHeaderReferenceHandling.TabIndex = 10;
			linkLabelppHeaderReferenceHandling.Text = "When a Page Begins with a Partial Verse:";
			// 
			// linkLabelppRunningHeaderChapterVerseSeparator
			// 
			linkLabelppRunningHeaderChapterVerseSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppRunningHeaderChapterVerseSeparator.AutoSize = true;
			linkLabelppRunningHeaderChapterVerseSeparator.Font = new Font("Segoe UI", 9F);
			linkLabelppRunningHeaderChapterVerseSeparator.ForeColor = Color.Black;
			linkLabelppRunningHeaderChapterVerseSeparator.Location = new System.Drawing.Point(126, 42);
			linkLabelppRunningHeaderChapterVerseSeparator.Margin = new Padding(3, 0, 3, 7);
			linkLabelppRunningHeaderChapterVerseSeparator.Name = "linkLabelppRunningHeaderChapterVerseSeparator";
			linkLabelppRunningHeaderChapterVerseSeparator.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderChapterVerseSeparator.Size = new System.Drawing.Size(134, 15);
			linkLabelppRunningHeaderChapterVerseSeparator.TabIndex = 17;
			linkLabelppRunningHeaderChapterVerseSeparator.Text = "Chapter/Verse Separator";
			linkLabelppRunningHeaderChapterVerseSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppRunningHeaderChapterVerseSeparator
			// 
			ppRunningHeaderChapterVerseSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppRunningHeaderChapterVerseSeparator.Font = new Font("Segoe UI", 9F);
			ppRunningHeaderChapterVerseSeparator.Location = new System.Drawing.Point(266, 38);
			ppRunningHeaderChapterVerseSeparator.Margin = new Padding(3, 3, 20, 3);
			ppRunningHeaderChapterVerseSeparator.Name = "ppRunningHeaderChapterVerseSeparator";
			ppRunningHeaderChapterVerseSeparator.RightToLeft = RightToLeft.No;
			ppRunningHeaderChapterVerseSeparator.Size = new System.Drawing.Size(110, 23);
			ppRunningHeaderChapterVerseSeparator.TabIndex = 26;
			ppRunningHeaderChapterVerseSeparator.Leave += new System.EventHandler(this.ppRunningHeaderChapterVerseSeparator_Leave);
			// 
			// linkLabelppRunningHeaderConsecutiveSeparator
			// 
			linkLabelppRunningHeaderConsecutiveSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppRunningHeaderConsecutiveSeparator.AutoSize = true;
			linkLabelppRunningHeaderConsecutiveSeparator.Font = new Font("Segoe UI", 9F);
			linkLabelppRunningHeaderConsecutiveSeparator.ForeColor = Color.Black;
			linkLabelppRunningHeaderConsecutiveSeparator.Location = new System.Drawing.Point(80, 73);
			linkLabelppRunningHeaderConsecutiveSeparator.Margin = new Padding(3, 0, 3, 7);
			linkLabelppRunningHeaderConsecutiveSeparator.Name = "linkLabelppRunningHeaderConsecutiveSeparator";
			linkLabelppRunningHeaderConsecutiveSeparator.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderConsecutiveSeparator.Size = new System.Drawing.Size(180, 15);
			linkLabelppRunningHeaderConsecutiveSeparator.TabIndex = 13;
			linkLabelppRunningHeaderConsecutiveSeparator.Text = "Consecutive Reference Separator";
			linkLabelppRunningHeaderConsecutiveSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppRunningHeaderConsecutiveSeparator
			// 
			ppRunningHeaderConsecutiveSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppRunningHeaderConsecutiveSeparator.Font = new Font("Segoe UI", 9F);
			ppRunningHeaderConsecutiveSeparator.Location = new System.Drawing.Point(266, 69);
			ppRunningHeaderConsecutiveSeparator.Margin = new Padding(3, 3, 20, 3);
			ppRunningHeaderConsecutiveSeparator.Name = "ppRunningHeaderConsecutiveSeparator";
			ppRunningHeaderConsecutiveSeparator.RightToLeft = RightToLeft.No;
			ppRunningHeaderConsecutiveSeparator.Size = new System.Drawing.Size(110, 23);
			ppRunningHeaderConsecutiveSeparator.TabIndex = 24;
			ppRunningHeaderConsecutiveSeparator.Leave += new System.EventHandler(this.ppRunningHeaderConsecutiveSeparator_Leave);
			// 
			// linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly
			// 
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.AutoSize = true;
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = new Font("Segoe UI", 9F);
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.ForeColor = Color.Black;
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = new System.Drawing.Point(4, 129);
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly";
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = new System.Drawing.Size(256, 30);
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 14;
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = "Non-Consecutive Reference Separator for Verse Ranges";
			linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppRunningHeaderNonConsecutiveSeparatorVerseOnly
			// 
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = new Font("Segoe UI", 9F);
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = new System.Drawing.Point(266, 133);
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Margin = new Padding(3, 3, 20, 3);
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "ppRunningHeaderNonConsecutiveSeparatorVerseOnly";
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.RightToLeft = RightToLeft.No;
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = new System.Drawing.Size(110, 23);
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 22;
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Leave += new System.EventHandler(this.ppRunningHeaderNonConsecutiveSeparatorVerseOnly_Leave);
			// 
			// linkLabelppRunningHeaderNonConsecutiveSeparator
			// 
			linkLabelppRunningHeaderNonConsecutiveSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppRunningHeaderNonConsecutiveSeparator.AutoSize = true;
			linkLabelppRunningHeaderNonConsecutiveSeparator.Font = new Font("Segoe UI", 9F);
			linkLabelppRunningHeaderNonConsecutiveSeparator.ForeColor = Color.Black;
			linkLabelppRunningHeaderNonConsecutiveSeparator.Location = new System.Drawing.Point(34, 97);
			linkLabelppRunningHeaderNonConsecutiveSeparator.Name = "linkLabelppRunningHeaderNonConsecutiveSeparator";
			linkLabelppRunningHeaderNonConsecutiveSeparator.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderNonConsecutiveSeparator.Size = new System.Drawing.Size(226, 30);
			linkLabelppRunningHeaderNonConsecutiveSeparator.TabIndex = 18;
			linkLabelppRunningHeaderNonConsecutiveSeparator.Text = "Non-Consecutive Reference Separator for Chapter Ranges";
			linkLabelppRunningHeaderNonConsecutiveSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppRunningHeaderNonConsecutiveSeparator
			// 
			ppRunningHeaderNonConsecutiveSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppRunningHeaderNonConsecutiveSeparator.Font = new Font("Segoe UI", 9F);
			ppRunningHeaderNonConsecutiveSeparator.Location = new System.Drawing.Point(266, 101);
			ppRunningHeaderNonConsecutiveSeparator.Margin = new Padding(3, 3, 20, 3);
			ppRunningHeaderNonConsecutiveSeparator.Name = "ppRunningHeaderNonConsecutiveSeparator";
			ppRunningHeaderNonConsecutiveSeparator.RightToLeft = RightToLeft.No;
			ppRunningHeaderNonConsecutiveSeparator.Size = new System.Drawing.Size(110, 23);
			ppRunningHeaderNonConsecutiveSeparator.TabIndex = 25;
			ppRunningHeaderNonConsecutiveSeparator.Leave += new System.EventHandler(this.ppRunningHeaderNonConsecutiveSeparator_Leave);
			// 
			// linkLabelppRunningHeaderBookNameChapterSeparator
			// 
			linkLabelppRunningHeaderBookNameChapterSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppRunningHeaderBookNameChapterSeparator.AutoSize = true;
			linkLabelppRunningHeaderBookNameChapterSeparator.Font = new Font("Segoe UI", 9F);
			linkLabelppRunningHeaderBookNameChapterSeparator.ForeColor = Color.Black;
			linkLabelppRunningHeaderBookNameChapterSeparator.Location = new System.Drawing.Point(93, 11);
			linkLabelppRunningHeaderBookNameChapterSeparator.Margin = new Padding(3, 0, 3, 7);
			linkLabelppRunningHeaderBookNameChapterSeparator.Name = "linkLabelppRunningHeaderBookNameChapterSeparator";
			linkLabelppRunningHeaderBookNameChapterSeparator.RightToLeft = RightToLeft.No;
			linkLabelppRunningHeaderBookNameChapterSeparator.Size = new System.Drawing.Size(167, 15);
			linkLabelppRunningHeaderBookNameChapterSeparator.TabIndex = 27;
			linkLabelppRunningHeaderBookNameChapterSeparator.Text = "Book name/Chapter Separator";
			linkLabelppRunningHeaderBookNameChapterSeparator.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppRunningHeaderBookNameChapterSeparator
			// 
			ppRunningHeaderBookNameChapterSeparator.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right)));
			ppRunningHeaderBookNameChapterSeparator.Font = new Font("Segoe UI", 9F);
			ppRunningHeaderBookNameChapterSeparator.Location = new System.Drawing.Point(266, 7);
			ppRunningHeaderBookNameChapterSeparator.Margin = new Padding(3, 3, 20, 3);
			ppRunningHeaderBookNameChapterSeparator.Name = "ppRunningHeaderBookNameChapterSeparator";
			ppRunningHeaderBookNameChapterSeparator.RightToLeft = RightToLeft.No;
			ppRunningHeaderBookNameChapterSeparator.Size = new System.Drawing.Size(110, 23);
			ppRunningHeaderBookNameChapterSeparator.TabIndex = 28;
			// 
			// tabPageOther
			// 
			tabPageOther.BackColor = Color.Transparent;
			tabPageOther.Controls.Add(tableLayoutPanelOther);
			tabPageOther.Location = new System.Drawing.Point(124, 4);
			tabPageOther.Name = "tabPageOther";
			tabPageOther.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
			tabPageOther.Size = new System.Drawing.Size(857, 582);
			tabPageOther.TabIndex = 6;
			tabPageOther.Text = "Other";
			tabPageOther.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelOther
			// 
			tableLayoutPanelOther.ColumnCount = 3;
			tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			tableLayoutPanelOther.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			tableLayoutPanelOther.Controls.Add(ppConcordance, 0, 4);
			tableLayoutPanelOther.Controls.Add(groupBoxTypefaceNames, 0, 0);
			tableLayoutPanelOther.Controls.Add(groupBoxIllustrations, 0, 2);
			tableLayoutPanelOther.Controls.Add(groupBoxTables, 2, 2);
			tableLayoutPanelOther.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelOther.Location = new System.Drawing.Point(21, 11);
			tableLayoutPanelOther.Name = "tableLayoutPanelOther";
			tableLayoutPanelOther.RowCount = 6;
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 215F));
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 133F));
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 155F));
			tableLayoutPanelOther.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelOther.Size = new System.Drawing.Size(817, 568);
			tableLayoutPanelOther.TabIndex = 0;
			// 
			// ppConcordance
			// 
			ppConcordance.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left)
						| AnchorStyles.Right))));
			ppConcordance.Checked = false;
			ppConcordance.Controls.Add(tableLayoutPanelConcordance);
			ppConcordance.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			ppConcordance.Location = new System.Drawing.Point(3, 353);
			ppConcordance.Name = "ppConcordance";
			ppConcordance.RightToLeft = RightToLeft.No;
			ppConcordance.Size = new System.Drawing.Size(397, 149);
			ppConcordance.TabIndex = 5;
			ppConcordance.TabStop = false;
			ppConcordance.Text = "Concordance Builder / Name Index Builder";
			ppConcordance.CheckedChanged += new System.EventHandler<System.EventArgs>(this.ppControlEnableDisable);
			// 
			// tableLayoutPanelConcordance
			// 
			tableLayoutPanelConcordance.ColumnCount = 4;
			tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
			tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
			tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
			tableLayoutPanelConcordance.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
			tableLayoutPanelConcordance.Controls.Add(linkLabelppConcNumberOfColumns, 0, 0);
			tableLayoutPanelConcordance.Controls.Add(ppConcNumberOfColumns, 1, 0);
			tableLayoutPanelConcordance.Controls.Add(labelConcColWidth, 0, 1);
			tableLayoutPanelConcordance.Controls.Add(linkLabelppConcContinuationChar, 0, 3);
			tableLayoutPanelConcordance.Controls.Add(ppConcContinuationChar, 1, 3);
			tableLayoutPanelConcordance.Controls.Add(ppConcContinueKeyword, 1, 2);
			tableLayoutPanelConcordance.Controls.Add(linkLabelppConcContinuationCharLoc, 2, 3);
			tableLayoutPanelConcordance.Controls.Add(ppConcContinuationCharLoc, 3, 3);
			tableLayoutPanelConcordance.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanelConcordance.Location = new System.Drawing.Point(3, 19);
			tableLayoutPanelConcordance.Name = "tableLayoutPanelConcordance";
			tableLayoutPanelConcordance.RowCount = 5;
			tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			tableLayoutPanelConcordance.RowStyles.Add(new System.Windows.Forms.RowStyle());
			tableLayoutPanelConcordance.Size = new System.Drawing.Size(391, 127);
			tableLayoutPanelConcordance.TabIndex = 7;
			// 
			// linkLabelppConcNumberOfColumns
			// 
			linkLabelppConcNumberOfColumns.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppConcNumberOfColumns.AutoSize = true;
			linkLabelppConcNumberOfColumns.Font = new Font("Segoe UI", 9F);
			linkLabelppConcNumberOfColumns.ForeColor = Color.Black;
			linkLabelppConcNumberOfColumns.Location = new System.Drawing.Point(42, 11);
			linkLabelppConcNumberOfColumns.Margin = new Padding(0, 3, 0, 7);
			linkLabelppConcNumberOfColumns.Name = "linkLabelppConcNumberOfColumns";
			linkLabelppConcNumberOfColumns.RightToLeft = RightToLeft.No;
			linkLabelppConcNumberOfColumns.Size = new System.Drawing.Size(55, 15);
			linkLabelppConcNumberOfColumns.TabIndex = 13;
			linkLabelppConcNumberOfColumns.Text = "Columns";
			// 
			// ppConcNumberOfColumns
			// 
			ppConcNumberOfColumns.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			ppConcNumberOfColumns.DropDownStyle = ComboBoxStyle.DropDownList;
			ppConcNumberOfColumns.Font = new Font("Segoe UI", 9F);
			ppConcNumberOfColumns.FormattingEnabled = true;
			ppConcNumberOfColumns.Location = new System.Drawing.Point(100, 7);
			ppConcNumberOfColumns.Name = "ppConcNumberOfColumns";
			ppConcNumberOfColumns.Size = new System.Drawing.Size(63, 23);
			ppConcNumberOfColumns.TabIndex = 17;
			ppConcNumberOfColumns.SelectedIndexChanged += new System.EventHandler(this.UpdateConcColWidthLabel);
			// 
			// labelConcColWidth
			// 
			labelConcColWidth.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			labelConcColWidth.AutoSize = true;
			tableLayoutPanelConcordance.SetColumnSpan(labelConcColWidth, 2);
			labelConcColWidth.Font = new Font("Segoe UI", 9F);
			labelConcColWidth.Location = new System.Drawing.Point(103, 35);
			labelConcColWidth.Margin = new Padding(0, 2, 0, 7);
			labelConcColWidth.Name = "labelConcColWidth";
			labelConcColWidth.Size = new System.Drawing.Size(91, 15);
			labelConcColWidth.TabIndex = 21;
			labelConcColWidth.Text = "Column Width: ";
			// 
			// linkLabelppConcContinuationChar
			// 
			linkLabelppConcContinuationChar.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			linkLabelppConcContinuationChar.AutoSize = true;
			linkLabelppConcContinuationChar.Font = new Font("Segoe UI", 9F);
			linkLabelppConcContinuationChar.ForeColor = Color.Black;
		}
	}
}
