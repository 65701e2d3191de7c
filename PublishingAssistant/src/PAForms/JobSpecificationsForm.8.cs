/*
 * Configures section-heading, main-title and footnote controls with their grid placement, fonts,
 * validation and event handlers.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Ionic.Zip;
using PtxUtils;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		private void InitializeComponentPart6()
		{
			this.linkLabelppSpacingTitleSubSectionMarginBottom.Name = "linkLabelppSpacingTitleSubSectionMarginBottom";
			this.linkLabelppSpacingTitleSubSectionMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppSpacingTitleSubSectionMarginBottom.Size = new System.Drawing.Size(67, 15);
			this.linkLabelppSpacingTitleSubSectionMarginBottom.TabIndex = 25;
			this.linkLabelppSpacingTitleSubSectionMarginBottom.Text = "Space After";
			// 
			// linkLabelppSpacingTitleSubSectionMarginTop
			// 
			this.linkLabelppSpacingTitleSubSectionMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Right));
			this.linkLabelppSpacingTitleSubSectionMarginTop.AutoSize = true;
			this.linkLabelppSpacingTitleSubSectionMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSubSectionMarginTop.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppSpacingTitleSubSectionMarginTop.Location = new System.Drawing.Point(348, 59);
			this.linkLabelppSpacingTitleSubSectionMarginTop.Name = "linkLabelppSpacingTitleSubSectionMarginTop";
			this.linkLabelppSpacingTitleSubSectionMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppSpacingTitleSubSectionMarginTop.Size = new System.Drawing.Size(75, 15);
			this.linkLabelppSpacingTitleSubSectionMarginTop.TabIndex = 24;
			this.linkLabelppSpacingTitleSubSectionMarginTop.Text = "Space Before";
			// 
			// linkLabelppFontTitleSubSectionFontName
			// 
			this.linkLabelppFontTitleSubSectionFontName.AutoSize = true;
			this.linkLabelppFontTitleSubSectionFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSubSectionFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleSubSectionFontName.Location = new System.Drawing.Point(13, 4);
			this.linkLabelppFontTitleSubSectionFontName.Name = "linkLabelppFontTitleSubSectionFontName";
			this.linkLabelppFontTitleSubSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleSubSectionFontName.Size = new System.Drawing.Size(69, 15);
			this.linkLabelppFontTitleSubSectionFontName.TabIndex = 20;
			this.linkLabelppFontTitleSubSectionFontName.Text = "Font Family";
			// 
			// ppAlignTitleSubSection
			// 
			this.ppAlignTitleSubSection.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.ppAlignTitleSubSection.AutoSize = true;
			this.ppAlignTitleSubSection.Checked = true;
			this.ppAlignTitleSubSection.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ppAlignTitleSubSection.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppAlignTitleSubSection.Location = new System.Drawing.Point(229, 57);
			this.ppAlignTitleSubSection.Name = "ppAlignTitleSubSection";
			this.ppAlignTitleSubSection.Size = new System.Drawing.Size(74, 19);
			this.ppAlignTitleSubSection.TabIndex = 26;
			this.ppAlignTitleSubSection.Text = "Centered";
			this.ppAlignTitleSubSection.UseVisualStyleBackColor = true;
			// 
			// labelMinorSectionRule
			// 
			this.labelMinorSectionRule.AutoSize = true;
			this.labelMinorSectionRule.BackColor = System.Drawing.Color.LightGray;
			this.labelMinorSectionRule.Dock = System.Windows.Forms.DockStyle.Fill;
			this.labelMinorSectionRule.Location = new System.Drawing.Point(521, 4);
			this.labelMinorSectionRule.Margin = new System.Windows.Forms.Padding(10, 0, 10, 0);
			this.labelMinorSectionRule.Name = "labelMinorSectionRule";
			this.tableLayoutPanelMinorSection.SetRowSpan(this.labelMinorSectionRule, 4);
			this.labelMinorSectionRule.Size = new System.Drawing.Size(1, 107);
			this.labelMinorSectionRule.TabIndex = 79;
			// 
			// ppFontTitleSubSectionFontName
			// 
			this.ppFontTitleSubSectionFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleSubSectionFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFontTitleSubSectionFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppFontTitleSubSectionFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleSubSectionFontName.FormattingEnabled = true;
			this.ppFontTitleSubSectionFontName.IntegralHeight = false;
			this.ppFontTitleSubSectionFontName.Location = new System.Drawing.Point(13, 24);
			this.ppFontTitleSubSectionFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleSubSectionFontName.MaxDropDownItems = 20;
			this.ppFontTitleSubSectionFontName.Name = "ppFontTitleSubSectionFontName";
			this.ppFontTitleSubSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleSubSectionFontName.Size = new System.Drawing.Size(193, 23);
			this.ppFontTitleSubSectionFontName.TabIndex = 26;
			this.ppFontTitleSubSectionFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppFontTitleSubSectionFontName.SelectedIndexChanged += new System.EventHandler(this.ppFontTitleSubSectionFontName_SelectedIndexChanged);
			// 
			// ppFontTitleSubSectionStyle
			// 
			this.ppFontTitleSubSectionStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleSubSectionStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFontTitleSubSectionStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleSubSectionStyle.FormattingEnabled = true;
			this.ppFontTitleSubSectionStyle.Location = new System.Drawing.Point(229, 24);
			this.ppFontTitleSubSectionStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleSubSectionStyle.Name = "ppFontTitleSubSectionStyle";
			this.ppFontTitleSubSectionStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleSubSectionStyle.Size = new System.Drawing.Size(92, 23);
			this.ppFontTitleSubSectionStyle.TabIndex = 27;
			// 
			// linkLabelppFontTitleSubSectionStyle
			// 
			this.linkLabelppFontTitleSubSectionStyle.AutoSize = true;
			this.linkLabelppFontTitleSubSectionStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSubSectionStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleSubSectionStyle.Location = new System.Drawing.Point(229, 4);
			this.linkLabelppFontTitleSubSectionStyle.Name = "linkLabelppFontTitleSubSectionStyle";
			this.linkLabelppFontTitleSubSectionStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleSubSectionStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppFontTitleSubSectionStyle.TabIndex = 80;
			this.linkLabelppFontTitleSubSectionStyle.Text = "Font Style";
			// 
			// labelMinorSectionReference
			// 
			this.labelMinorSectionReference.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.labelMinorSectionReference.AutoSize = true;
			this.labelMinorSectionReference.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelMinorSectionReference.Location = new System.Drawing.Point(541, 28);
			this.labelMinorSectionReference.Name = "labelMinorSectionReference";
			this.labelMinorSectionReference.Size = new System.Drawing.Size(64, 15);
			this.labelMinorSectionReference.TabIndex = 31;
			this.labelMinorSectionReference.Text = "Ref (\\sr, \\r)";
			// 
			// groupBoxMajorSection
			// 
			this.groupBoxMajorSection.Controls.Add(this.tableLayoutPanelMajorSection);
			this.groupBoxMajorSection.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxMajorSection.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.groupBoxMajorSection.Location = new System.Drawing.Point(3, 43);
			this.groupBoxMajorSection.Name = "groupBoxMajorSection";
			this.groupBoxMajorSection.Size = new System.Drawing.Size(809, 144);
			this.groupBoxMajorSection.TabIndex = 26;
			this.groupBoxMajorSection.TabStop = false;
			this.groupBoxMajorSection.Text = "Major Section Headings (\\ms, \\ms1)";
			// 
			// tableLayoutPanelMajorSection
			// 
			this.tableLayoutPanelMajorSection.ColumnCount = 8;
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.tableLayoutPanelMajorSection.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10F));
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppFontTitleMajorSectionReferenceStyle, 6, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppFontTitleMajorSectionReferenceSize, 7, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppFontTitleMajorSectionStyle, 1, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppFontTitleMajorSectionReferenceStyle, 6, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppFontTitleMajorSectionFontName, 0, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppFontTitleMajorSectionStyle, 1, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppSpacingTitleMajorSectionInterline, 3, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppFontTitleMajorSectionFontName, 0, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppFontTitleMajorSectionSize, 2, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppFontTitleMajorSectionSize, 2, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppSpacingTitleMajorSectionInterline, 3, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppFontTitleMajorSectionReferenceSize, 7, 2);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppAlignTitleMajorSection, 1, 3);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppSpacingTitleMajorSectionMarginTop, 2, 3);
			this.tableLayoutPanelMajorSection.Controls.Add(this.linkLabelppSpacingTitleMajorSectionMarginBottom, 2, 4);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppSpacingTitleMajorSectionMarginTop, 3, 3);
			this.tableLayoutPanelMajorSection.Controls.Add(this.ppSpacingTitleMajorSectionMarginBottom, 3, 4);
			this.tableLayoutPanelMajorSection.Controls.Add(this.labelMajorSectionRule, 4, 1);
			this.tableLayoutPanelMajorSection.Controls.Add(this.labelMajorSectionReference, 5, 2);
			this.tableLayoutPanelMajorSection.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelMajorSection.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelMajorSection.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelMajorSection.Name = "tableLayoutPanelMajorSection";
			this.tableLayoutPanelMajorSection.Padding = new System.Windows.Forms.Padding(10, 0, 0, 0);
			this.tableLayoutPanelMajorSection.RowCount = 6;
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4F));
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16F));
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32F));
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
			this.tableLayoutPanelMajorSection.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelMajorSection.Size = new System.Drawing.Size(803, 122);
			this.tableLayoutPanelMajorSection.TabIndex = 0;
			// 
			// ppFontTitleMajorSectionReferenceStyle
			// 
			this.ppFontTitleMajorSectionReferenceStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleMajorSectionReferenceStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFontTitleMajorSectionReferenceStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleMajorSectionReferenceStyle.FormattingEnabled = true;
			this.ppFontTitleMajorSectionReferenceStyle.Location = new System.Drawing.Point(611, 24);
			this.ppFontTitleMajorSectionReferenceStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleMajorSectionReferenceStyle.Name = "ppFontTitleMajorSectionReferenceStyle";
			this.ppFontTitleMajorSectionReferenceStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleMajorSectionReferenceStyle.Size = new System.Drawing.Size(92, 23);
			this.ppFontTitleMajorSectionReferenceStyle.TabIndex = 29;
			// 
			// linkLabelppFontTitleMajorSectionReferenceSize
			// 
			this.linkLabelppFontTitleMajorSectionReferenceSize.AutoSize = true;
			this.linkLabelppFontTitleMajorSectionReferenceSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleMajorSectionReferenceSize.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleMajorSectionReferenceSize.Location = new System.Drawing.Point(726, 4);
			this.linkLabelppFontTitleMajorSectionReferenceSize.Name = "linkLabelppFontTitleMajorSectionReferenceSize";
			this.linkLabelppFontTitleMajorSectionReferenceSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleMajorSectionReferenceSize.Size = new System.Drawing.Size(27, 15);
			this.linkLabelppFontTitleMajorSectionReferenceSize.TabIndex = 22;
			this.linkLabelppFontTitleMajorSectionReferenceSize.Text = "Size";
			// 
			// linkLabelppFontTitleMajorSectionStyle
			// 
			this.linkLabelppFontTitleMajorSectionStyle.AutoSize = true;
			this.linkLabelppFontTitleMajorSectionStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleMajorSectionStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleMajorSectionStyle.Location = new System.Drawing.Point(229, 4);
			this.linkLabelppFontTitleMajorSectionStyle.Name = "linkLabelppFontTitleMajorSectionStyle";
			this.linkLabelppFontTitleMajorSectionStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleMajorSectionStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppFontTitleMajorSectionStyle.TabIndex = 27;
			this.linkLabelppFontTitleMajorSectionStyle.Text = "Font Style";
			// 
			// linkLabelppFontTitleMajorSectionReferenceStyle
			// 
			this.linkLabelppFontTitleMajorSectionReferenceStyle.AutoSize = true;
			this.linkLabelppFontTitleMajorSectionReferenceStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleMajorSectionReferenceStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleMajorSectionReferenceStyle.Location = new System.Drawing.Point(611, 4);
			this.linkLabelppFontTitleMajorSectionReferenceStyle.Name = "linkLabelppFontTitleMajorSectionReferenceStyle";
			this.linkLabelppFontTitleMajorSectionReferenceStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleMajorSectionReferenceStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppFontTitleMajorSectionReferenceStyle.TabIndex = 21;
			this.linkLabelppFontTitleMajorSectionReferenceStyle.Text = "Font Style";
			// 
			// ppFontTitleMajorSectionFontName
			// 
			this.ppFontTitleMajorSectionFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleMajorSectionFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFontTitleMajorSectionFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppFontTitleMajorSectionFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleMajorSectionFontName.FormattingEnabled = true;
			this.ppFontTitleMajorSectionFontName.IntegralHeight = false;
			this.ppFontTitleMajorSectionFontName.Location = new System.Drawing.Point(13, 24);
			this.ppFontTitleMajorSectionFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleMajorSectionFontName.MaxDropDownItems = 20;
			this.ppFontTitleMajorSectionFontName.Name = "ppFontTitleMajorSectionFontName";
			this.ppFontTitleMajorSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleMajorSectionFontName.Size = new System.Drawing.Size(193, 23);
			this.ppFontTitleMajorSectionFontName.TabIndex = 20;
			this.ppFontTitleMajorSectionFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppFontTitleMajorSectionFontName.SelectedIndexChanged += new System.EventHandler(this.ppFontTitleMajorSectionFontName_SelectedIndexChanged);
			// 
			// ppFontTitleMajorSectionStyle
			// 
			this.ppFontTitleMajorSectionStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleMajorSectionStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFontTitleMajorSectionStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleMajorSectionStyle.FormattingEnabled = true;
			this.ppFontTitleMajorSectionStyle.Location = new System.Drawing.Point(229, 24);
			this.ppFontTitleMajorSectionStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleMajorSectionStyle.Name = "ppFontTitleMajorSectionStyle";
			this.ppFontTitleMajorSectionStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleMajorSectionStyle.Size = new System.Drawing.Size(92, 23);
			this.ppFontTitleMajorSectionStyle.TabIndex = 21;
			// 
			// ppSpacingTitleMajorSectionInterline
			// 
			this.ppSpacingTitleMajorSectionInterline.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingTitleMajorSectionInterline.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingTitleMajorSectionInterline.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingTitleMajorSectionInterline.Location = new System.Drawing.Point(429, 24);
			this.ppSpacingTitleMajorSectionInterline.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingTitleMajorSectionInterline.Name = "ppSpacingTitleMajorSectionInterline";
			this.ppSpacingTitleMajorSectionInterline.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingTitleMajorSectionInterline.Size = new System.Drawing.Size(62, 23);
			this.ppSpacingTitleMajorSectionInterline.TabIndex = 22;
			this.ppSpacingTitleMajorSectionInterline.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// linkLabelppFontTitleMajorSectionFontName
			// 
			this.linkLabelppFontTitleMajorSectionFontName.AutoSize = true;
			this.linkLabelppFontTitleMajorSectionFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleMajorSectionFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleMajorSectionFontName.Location = new System.Drawing.Point(13, 4);
			this.linkLabelppFontTitleMajorSectionFontName.Name = "linkLabelppFontTitleMajorSectionFontName";
			this.linkLabelppFontTitleMajorSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleMajorSectionFontName.Size = new System.Drawing.Size(69, 15);
			this.linkLabelppFontTitleMajorSectionFontName.TabIndex = 14;
			this.linkLabelppFontTitleMajorSectionFontName.Text = "Font Family";
			// 
			// linkLabelppFontTitleMajorSectionSize
			// 
			this.linkLabelppFontTitleMajorSectionSize.AutoSize = true;
			this.linkLabelppFontTitleMajorSectionSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFontTitleMajorSectionSize.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFontTitleMajorSectionSize.Location = new System.Drawing.Point(344, 4);
			this.linkLabelppFontTitleMajorSectionSize.Name = "linkLabelppFontTitleMajorSectionSize";
			this.linkLabelppFontTitleMajorSectionSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFontTitleMajorSectionSize.Size = new System.Drawing.Size(27, 15);
			this.linkLabelppFontTitleMajorSectionSize.TabIndex = 15;
			this.linkLabelppFontTitleMajorSectionSize.Text = "Size";
			// 
			// ppFontTitleMajorSectionSize
			// 
			this.ppFontTitleMajorSectionSize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleMajorSectionSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleMajorSectionSize.ForeColor = System.Drawing.Color.Gray;
			this.ppFontTitleMajorSectionSize.Location = new System.Drawing.Point(344, 24);
			this.ppFontTitleMajorSectionSize.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleMajorSectionSize.Name = "ppFontTitleMajorSectionSize";
			this.ppFontTitleMajorSectionSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleMajorSectionSize.Size = new System.Drawing.Size(62, 23);
			this.ppFontTitleMajorSectionSize.TabIndex = 16;
			this.ppFontTitleMajorSectionSize.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// linkLabelppSpacingTitleMajorSectionInterline
			// 
			this.linkLabelppSpacingTitleMajorSectionInterline.AutoSize = true;
			this.linkLabelppSpacingTitleMajorSectionInterline.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleMajorSectionInterline.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppSpacingTitleMajorSectionInterline.Location = new System.Drawing.Point(429, 4);
			this.linkLabelppSpacingTitleMajorSectionInterline.Name = "linkLabelppSpacingTitleMajorSectionInterline";
			this.linkLabelppSpacingTitleMajorSectionInterline.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppSpacingTitleMajorSectionInterline.Size = new System.Drawing.Size(49, 15);
			this.linkLabelppSpacingTitleMajorSectionInterline.TabIndex = 17;
			this.linkLabelppSpacingTitleMajorSectionInterline.Text = "Spacing";
			// 
			// ppFontTitleMajorSectionReferenceSize
			// 
			this.ppFontTitleMajorSectionReferenceSize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFontTitleMajorSectionReferenceSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFontTitleMajorSectionReferenceSize.ForeColor = System.Drawing.Color.Gray;
			this.ppFontTitleMajorSectionReferenceSize.Location = new System.Drawing.Point(726, 24);
			this.ppFontTitleMajorSectionReferenceSize.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFontTitleMajorSectionReferenceSize.Name = "ppFontTitleMajorSectionReferenceSize";
			this.ppFontTitleMajorSectionReferenceSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFontTitleMajorSectionReferenceSize.Size = new System.Drawing.Size(57, 23);
			this.ppFontTitleMajorSectionReferenceSize.TabIndex = 30;
			this.ppFontTitleMajorSectionReferenceSize.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppAlignTitleMajorSection
			// 
			this.ppAlignTitleMajorSection.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.ppAlignTitleMajorSection.AutoSize = true;
			this.ppAlignTitleMajorSection.Checked = true;
			this.ppAlignTitleMajorSection.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ppAlignTitleMajorSection.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppAlignTitleMajorSection.Location = new System.Drawing.Point(229, 57);
			this.ppAlignTitleMajorSection.Name = "ppAlignTitleMajorSection";
			this.ppAlignTitleMajorSection.Size = new System.Drawing.Size(74, 19);
			this.ppAlignTitleMajorSection.TabIndex = 26;
			this.ppAlignTitleMajorSection.Text = "Centered";
			this.ppAlignTitleMajorSection.UseVisualStyleBackColor = true;
			// 
			// linkLabelppSpacingTitleMajorSectionMarginTop
			// 
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppSpacingTitleMajorSectionMarginTop.AutoSize = true;
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleMajorSectionMarginTop.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Location = new System.Drawing.Point(348, 59);
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Name = "linkLabelppSpacingTitleMajorSectionMarginTop";
			this.linkLabelppSpacingTitleMajorSectionMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Size = new System.Drawing.Size(75, 15);
			this.linkLabelppSpacingTitleMajorSectionMarginTop.TabIndex = 18;
			this.linkLabelppSpacingTitleMajorSectionMarginTop.Text = "Space Before";
			// 
			// linkLabelppSpacingTitleMajorSectionMarginBottom
			// 
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.AutoSize = true;
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Location = new System.Drawing.Point(356, 89);
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Name = "linkLabelppSpacingTitleMajorSectionMarginBottom";
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Size = new System.Drawing.Size(67, 15);
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.TabIndex = 19;
			this.linkLabelppSpacingTitleMajorSectionMarginBottom.Text = "Space After";
			// 
			// ppSpacingTitleMajorSectionMarginTop
			// 
			this.ppSpacingTitleMajorSectionMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingTitleMajorSectionMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingTitleMajorSectionMarginTop.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingTitleMajorSectionMarginTop.Location = new System.Drawing.Point(429, 55);
			this.ppSpacingTitleMajorSectionMarginTop.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingTitleMajorSectionMarginTop.Name = "ppSpacingTitleMajorSectionMarginTop";
			this.ppSpacingTitleMajorSectionMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingTitleMajorSectionMarginTop.Size = new System.Drawing.Size(62, 23);
			this.ppSpacingTitleMajorSectionMarginTop.TabIndex = 23;
			this.ppSpacingTitleMajorSectionMarginTop.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppSpacingTitleMajorSectionMarginBottom
			// 
			this.ppSpacingTitleMajorSectionMarginBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppSpacingTitleMajorSectionMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppSpacingTitleMajorSectionMarginBottom.ForeColor = System.Drawing.Color.Gray;
			this.ppSpacingTitleMajorSectionMarginBottom.Location = new System.Drawing.Point(429, 86);
			this.ppSpacingTitleMajorSectionMarginBottom.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppSpacingTitleMajorSectionMarginBottom.Name = "ppSpacingTitleMajorSectionMarginBottom";
			this.ppSpacingTitleMajorSectionMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppSpacingTitleMajorSectionMarginBottom.Size = new System.Drawing.Size(62, 23);
			this.ppSpacingTitleMajorSectionMarginBottom.TabIndex = 24;
			this.ppSpacingTitleMajorSectionMarginBottom.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// labelMajorSectionRule
			// 
			this.labelMajorSectionRule.AutoSize = true;
			this.labelMajorSectionRule.BackColor = System.Drawing.Color.LightGray;
			this.labelMajorSectionRule.Dock = System.Windows.Forms.DockStyle.Fill;
			this.labelMajorSectionRule.Location = new System.Drawing.Point(521, 4);
			this.labelMajorSectionRule.Margin = new System.Windows.Forms.Padding(10, 0, 10, 0);
			this.labelMajorSectionRule.Name = "labelMajorSectionRule";
			this.tableLayoutPanelMajorSection.SetRowSpan(this.labelMajorSectionRule, 4);
			this.labelMajorSectionRule.Size = new System.Drawing.Size(1, 107);
			this.labelMajorSectionRule.TabIndex = 79;
			// 
			// labelMajorSectionReference
			// 
			this.labelMajorSectionReference.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.labelMajorSectionReference.AutoSize = true;
			this.labelMajorSectionReference.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.labelMajorSectionReference.Location = new System.Drawing.Point(550, 28);
			this.labelMajorSectionReference.Name = "labelMajorSectionReference";
			this.labelMajorSectionReference.Size = new System.Drawing.Size(55, 15);
			this.labelMajorSectionReference.TabIndex = 31;
			this.labelMajorSectionReference.Text = "Ref (\\mr)";
			// 
			// tableLayoutPanelMainFonts
			// 
			this.tableLayoutPanelMainFonts.ColumnCount = 5;
			this.tableLayoutPanelMainFonts.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
			this.tableLayoutPanelMainFonts.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
			this.tableLayoutPanelMainFonts.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11F));
			this.tableLayoutPanelMainFonts.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11F));
			this.tableLayoutPanelMainFonts.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35F));
			this.tableLayoutPanelMainFonts.Controls.Add(this.ppTitleMainFontName, 0, 0);
			this.tableLayoutPanelMainFonts.Controls.Add(this.ppTitleMainStyle, 1, 0);
			this.tableLayoutPanelMainFonts.Controls.Add(this.ppTitleMainSize, 2, 0);
			this.tableLayoutPanelMainFonts.Controls.Add(this.ppTitleMainLeading, 3, 0);
			this.tableLayoutPanelMainFonts.Controls.Add(this.linkLabelppTitleMainFontName, 4, 0);
			this.tableLayoutPanelMainFonts.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelMainFonts.Location = new System.Drawing.Point(16, 0);
			this.tableLayoutPanelMainFonts.Margin = new System.Windows.Forms.Padding(16, 0, 26, 0);
			this.tableLayoutPanelMainFonts.Name = "tableLayoutPanelMainFonts";
			this.tableLayoutPanelMainFonts.RowCount = 1;
			this.tableLayoutPanelMainFonts.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelMainFonts.Size = new System.Drawing.Size(773, 30);
			this.tableLayoutPanelMainFonts.TabIndex = 3;
			// 
			// ppTitleMainFontName
			// 
			this.ppTitleMainFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppTitleMainFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppTitleMainFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppTitleMainFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppTitleMainFontName.FormattingEnabled = true;
			this.ppTitleMainFontName.IntegralHeight = false;
			this.ppTitleMainFontName.Location = new System.Drawing.Point(3, 3);
			this.ppTitleMainFontName.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppTitleMainFontName.MaxDropDownItems = 20;
			this.ppTitleMainFontName.Name = "ppTitleMainFontName";
			this.ppTitleMainFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppTitleMainFontName.Size = new System.Drawing.Size(193, 23);
			this.ppTitleMainFontName.TabIndex = 0;
			this.ppTitleMainFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			this.ppTitleMainFontName.SelectedIndexChanged += new System.EventHandler(this.ppTitleMainFontName_SelectedIndexChanged);
			// 
			// ppTitleMainStyle
			// 
			this.ppTitleMainStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppTitleMainStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppTitleMainStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppTitleMainStyle.FormattingEnabled = true;
			this.ppTitleMainStyle.Location = new System.Drawing.Point(219, 3);
			this.ppTitleMainStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppTitleMainStyle.Name = "ppTitleMainStyle";
			this.ppTitleMainStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppTitleMainStyle.Size = new System.Drawing.Size(92, 23);
			this.ppTitleMainStyle.TabIndex = 1;
			// 
			// ppTitleMainSize
			// 
			this.ppTitleMainSize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppTitleMainSize.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppTitleMainSize.ForeColor = System.Drawing.Color.Gray;
			this.ppTitleMainSize.Location = new System.Drawing.Point(334, 3);
			this.ppTitleMainSize.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppTitleMainSize.Name = "ppTitleMainSize";
			this.ppTitleMainSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppTitleMainSize.Size = new System.Drawing.Size(62, 23);
			this.ppTitleMainSize.TabIndex = 2;
			this.ppTitleMainSize.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// ppTitleMainLeading
			// 
			this.ppTitleMainLeading.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppTitleMainLeading.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppTitleMainLeading.ForeColor = System.Drawing.Color.Gray;
			this.ppTitleMainLeading.Location = new System.Drawing.Point(419, 3);
			this.ppTitleMainLeading.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppTitleMainLeading.Name = "ppTitleMainLeading";
			this.ppTitleMainLeading.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppTitleMainLeading.Size = new System.Drawing.Size(62, 23);
			this.ppTitleMainLeading.TabIndex = 23;
			this.ppTitleMainLeading.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
			// 
			// linkLabelppTitleMainFontName
			// 
			this.linkLabelppTitleMainFontName.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.linkLabelppTitleMainFontName.AutoSize = true;
			this.linkLabelppTitleMainFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppTitleMainFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppTitleMainFontName.Location = new System.Drawing.Point(504, 7);
			this.linkLabelppTitleMainFontName.Name = "linkLabelppTitleMainFontName";
			this.linkLabelppTitleMainFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppTitleMainFontName.Size = new System.Drawing.Size(96, 15);
			this.linkLabelppTitleMainFontName.TabIndex = 19;
			this.linkLabelppTitleMainFontName.Text = "Main Title (\\mt1)";
			// 
			// ppPreserveSpaceBefore
			// 
			this.ppPreserveSpaceBefore.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppPreserveSpaceBefore.AutoSize = true;
			this.ppPreserveSpaceBefore.Location = new System.Drawing.Point(3, 524);
			this.ppPreserveSpaceBefore.Name = "ppPreserveSpaceBefore";
			this.ppPreserveSpaceBefore.Size = new System.Drawing.Size(294, 19);
			this.ppPreserveSpaceBefore.TabIndex = 30;
			this.ppPreserveSpaceBefore.Text = "Preserve Space before Headings at Top of Columns";
			this.ppPreserveSpaceBefore.UseVisualStyleBackColor = true;
			// 
			// tabPageFootnotes
			// 
			this.tabPageFootnotes.BackColor = System.Drawing.Color.Transparent;
			this.tabPageFootnotes.Controls.Add(this.tableLayoutPanelFootnotesXRefs);
			this.tabPageFootnotes.Location = new System.Drawing.Point(124, 4);
			this.tabPageFootnotes.Name = "tabPageFootnotes";
			this.tabPageFootnotes.Padding = new System.Windows.Forms.Padding(21, 13, 19, 3);
			this.tabPageFootnotes.Size = new System.Drawing.Size(857, 582);
			this.tabPageFootnotes.TabIndex = 3;
			this.tabPageFootnotes.Text = "Notes/XRefs";
			this.tabPageFootnotes.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelFootnotesXRefs
			// 
			this.tableLayoutPanelFootnotesXRefs.ColumnCount = 3;
			this.tableLayoutPanelFootnotesXRefs.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelFootnotesXRefs.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
			this.tableLayoutPanelFootnotesXRefs.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelFootnotesXRefs.Controls.Add(this.ppTypesetFNotes, 0, 0);
			this.tableLayoutPanelFootnotesXRefs.Controls.Add(this.ppTypesetXRefs, 2, 0);
			this.tableLayoutPanelFootnotesXRefs.Controls.Add(this.groupBoxGlossaryWords, 2, 2);
			this.tableLayoutPanelFootnotesXRefs.Controls.Add(this.groupBoxNoteFrame, 0, 4);
			this.tableLayoutPanelFootnotesXRefs.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFootnotesXRefs.Location = new System.Drawing.Point(21, 13);
			this.tableLayoutPanelFootnotesXRefs.Name = "tableLayoutPanelFootnotesXRefs";
			this.tableLayoutPanelFootnotesXRefs.RowCount = 6;
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 263F));
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5F));
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 124F));
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5F));
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 123F));
			this.tableLayoutPanelFootnotesXRefs.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFootnotesXRefs.Size = new System.Drawing.Size(817, 566);
			this.tableLayoutPanelFootnotesXRefs.TabIndex = 0;
			// 
			// ppTypesetFNotes
			// 
			this.ppTypesetFNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.ppTypesetFNotes.Checked = true;
			this.ppTypesetFNotes.Controls.Add(this.tableLayoutPanelFootnotes);
			this.ppTypesetFNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.ppTypesetFNotes.Location = new System.Drawing.Point(3, 3);
			this.ppTypesetFNotes.Name = "ppTypesetFNotes";
			this.ppTypesetFNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.tableLayoutPanelFootnotesXRefs.SetRowSpan(this.ppTypesetFNotes, 3);
			this.ppTypesetFNotes.Size = new System.Drawing.Size(397, 386);
			this.ppTypesetFNotes.TabIndex = 11;
			this.ppTypesetFNotes.TabStop = false;
			this.ppTypesetFNotes.Text = "Footnotes";
			this.ppTypesetFNotes.CheckedChanged += new System.EventHandler<System.EventArgs>(this.ppControlEnableDisable);
			// 
			// tableLayoutPanelFootnotes
			// 
			this.tableLayoutPanelFootnotes.ColumnCount = 4;
			this.tableLayoutPanelFootnotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17F));
			this.tableLayoutPanelFootnotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9F));
			this.tableLayoutPanelFootnotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
			this.tableLayoutPanelFootnotes.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37F));
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppHideFNoteCallee, 2, 5);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppFNoteCallerFontStyle, 3, 4);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppFNoteNumbering, 2, 2);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppFNoteIncludeReference, 0, 7);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppNoteOnNewline, 0, 6);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelppFNoteNumbering, 0, 2);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppCJKNoteStyle, 1, 8);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelppCJKNoteStyle, 0, 8);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppFNoteCallerSequence, 2, 0);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelppFNoteCallerSequence, 0, 0);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelFNoteCallerStyle, 0, 4);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelppFNoteCallerFontStyle, 3, 3);
			this.tableLayoutPanelFootnotes.Controls.Add(this.linkLabelppFNoteCallerFontName, 2, 3);
			this.tableLayoutPanelFootnotes.Controls.Add(this.ppFNoteCallerFontName, 2, 4);
			this.tableLayoutPanelFootnotes.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFootnotes.Location = new System.Drawing.Point(3, 19);
			this.tableLayoutPanelFootnotes.Name = "tableLayoutPanelFootnotes";
			this.tableLayoutPanelFootnotes.RowCount = 10;
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFootnotes.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelFootnotes.Size = new System.Drawing.Size(391, 364);
			this.tableLayoutPanelFootnotes.TabIndex = 13;
			// 
			// ppHideFNoteCallee
			// 
			this.ppHideFNoteCallee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppHideFNoteCallee.AutoSize = true;
			this.ppHideFNoteCallee.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppHideFNoteCallee.Location = new System.Drawing.Point(104, 143);
			this.ppHideFNoteCallee.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
			this.ppHideFNoteCallee.Name = "ppHideFNoteCallee";
			this.ppHideFNoteCallee.Size = new System.Drawing.Size(91, 19);
			this.ppHideFNoteCallee.TabIndex = 0;
			this.ppHideFNoteCallee.Text = "Hide Callees";
			this.ppHideFNoteCallee.UseVisualStyleBackColor = true;
			// 
			// ppFNoteCallerFontStyle
			// 
			this.ppFNoteCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppFNoteCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFNoteCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFNoteCallerFontStyle.FormattingEnabled = true;
			this.ppFNoteCallerFontStyle.Location = new System.Drawing.Point(248, 114);
			this.ppFNoteCallerFontStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFNoteCallerFontStyle.Name = "ppFNoteCallerFontStyle";
			this.ppFNoteCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFNoteCallerFontStyle.Size = new System.Drawing.Size(123, 23);
			this.ppFNoteCallerFontStyle.TabIndex = 30;
			// 
			// ppFNoteNumbering
			// 
			this.ppFNoteNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.ppFNoteNumbering, 2);
			this.ppFNoteNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFNoteNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFNoteNumbering.FormattingEnabled = true;
			this.ppFNoteNumbering.Location = new System.Drawing.Point(104, 59);
			this.ppFNoteNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFNoteNumbering.Name = "ppFNoteNumbering";
			this.ppFNoteNumbering.Size = new System.Drawing.Size(139, 23);
			this.ppFNoteNumbering.TabIndex = 33;
			// 
			// ppFNoteIncludeReference
			// 
			this.ppFNoteIncludeReference.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppFNoteIncludeReference.AutoSize = true;
			this.ppFNoteIncludeReference.Checked = true;
			this.ppFNoteIncludeReference.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.ppFNoteIncludeReference, 3);
			this.ppFNoteIncludeReference.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFNoteIncludeReference.Location = new System.Drawing.Point(5, 210);
			this.ppFNoteIncludeReference.Margin = new System.Windows.Forms.Padding(5, 0, 3, 0);
			this.ppFNoteIncludeReference.Name = "ppFNoteIncludeReference";
			this.ppFNoteIncludeReference.Size = new System.Drawing.Size(161, 19);
			this.ppFNoteIncludeReference.TabIndex = 2;
			this.ppFNoteIncludeReference.Text = "Include Origin References";
			this.ppFNoteIncludeReference.UseVisualStyleBackColor = true;
			// 
			// ppNoteOnNewline
			// 
			this.ppNoteOnNewline.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ppNoteOnNewline.AutoSize = true;
			this.ppNoteOnNewline.Checked = true;
			this.ppNoteOnNewline.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.ppNoteOnNewline, 3);
			this.ppNoteOnNewline.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppNoteOnNewline.Location = new System.Drawing.Point(5, 176);
			this.ppNoteOnNewline.Margin = new System.Windows.Forms.Padding(5, 0, 3, 0);
			this.ppNoteOnNewline.Name = "ppNoteOnNewline";
			this.ppNoteOnNewline.Size = new System.Drawing.Size(207, 19);
			this.ppNoteOnNewline.TabIndex = 0;
			this.ppNoteOnNewline.Text = "Start Each Footnote on a New Line";
			this.ppNoteOnNewline.UseVisualStyleBackColor = true;
			// 
			// linkLabelppFNoteNumbering
			// 
			this.linkLabelppFNoteNumbering.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppFNoteNumbering.AutoSize = true;
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.linkLabelppFNoteNumbering, 2);
			this.linkLabelppFNoteNumbering.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFNoteNumbering.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFNoteNumbering.Location = new System.Drawing.Point(20, 63);
			this.linkLabelppFNoteNumbering.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
			this.linkLabelppFNoteNumbering.Name = "linkLabelppFNoteNumbering";
			this.linkLabelppFNoteNumbering.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFNoteNumbering.Size = new System.Drawing.Size(78, 15);
			this.linkLabelppFNoteNumbering.TabIndex = 37;
			this.linkLabelppFNoteNumbering.Text = "Caller Display";
			this.linkLabelppFNoteNumbering.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppCJKNoteStyle
			// 
			this.ppCJKNoteStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.ppCJKNoteStyle, 2);
			this.ppCJKNoteStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppCJKNoteStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppCJKNoteStyle.FormattingEnabled = true;
			this.ppCJKNoteStyle.Location = new System.Drawing.Point(69, 245);
			this.ppCJKNoteStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppCJKNoteStyle.Name = "ppCJKNoteStyle";
			this.ppCJKNoteStyle.Size = new System.Drawing.Size(139, 23);
			this.ppCJKNoteStyle.TabIndex = 36;
			// 
			// linkLabelppCJKNoteStyle
			// 
			this.linkLabelppCJKNoteStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppCJKNoteStyle.AutoSize = true;
			this.linkLabelppCJKNoteStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppCJKNoteStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppCJKNoteStyle.Location = new System.Drawing.Point(9, 249);
			this.linkLabelppCJKNoteStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
			this.linkLabelppCJKNoteStyle.Name = "linkLabelppCJKNoteStyle";
			this.linkLabelppCJKNoteStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppCJKNoteStyle.Size = new System.Drawing.Size(54, 15);
			this.linkLabelppCJKNoteStyle.TabIndex = 35;
			this.linkLabelppCJKNoteStyle.Text = "CJK Style";
			this.linkLabelppCJKNoteStyle.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// ppFNoteCallerSequence
			// 
			this.ppFNoteCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.ppFNoteCallerSequence, 2);
			this.ppFNoteCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.ppFNoteCallerSequence.Location = new System.Drawing.Point(104, 4);
			this.ppFNoteCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
			this.ppFNoteCallerSequence.Name = "ppFNoteCallerSequence";
			this.ppFNoteCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFNoteCallerSequence.Size = new System.Drawing.Size(267, 23);
			this.ppFNoteCallerSequence.TabIndex = 33;
			this.ppFNoteCallerSequence.Leave += new System.EventHandler(this.CallerSequence_Leave);
			// 
			// linkLabelppFNoteCallerSequence
			// 
			this.linkLabelppFNoteCallerSequence.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelppFNoteCallerSequence.AutoSize = true;
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.linkLabelppFNoteCallerSequence, 2);
			this.linkLabelppFNoteCallerSequence.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFNoteCallerSequence.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFNoteCallerSequence.Location = new System.Drawing.Point(56, 8);
			this.linkLabelppFNoteCallerSequence.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
			this.linkLabelppFNoteCallerSequence.Name = "linkLabelppFNoteCallerSequence";
			this.linkLabelppFNoteCallerSequence.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFNoteCallerSequence.Size = new System.Drawing.Size(42, 15);
			this.linkLabelppFNoteCallerSequence.TabIndex = 32;
			this.linkLabelppFNoteCallerSequence.Text = "Callers";
			this.linkLabelppFNoteCallerSequence.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelFNoteCallerStyle
			// 
			this.linkLabelFNoteCallerStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.linkLabelFNoteCallerStyle.AutoSize = true;
			this.tableLayoutPanelFootnotes.SetColumnSpan(this.linkLabelFNoteCallerStyle, 2);
			this.linkLabelFNoteCallerStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelFNoteCallerStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelFNoteCallerStyle.Location = new System.Drawing.Point(33, 118);
			this.linkLabelFNoteCallerStyle.Margin = new System.Windows.Forms.Padding(3, 3, 3, 7);
			this.linkLabelFNoteCallerStyle.Name = "linkLabelFNoteCallerStyle";
			this.linkLabelFNoteCallerStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelFNoteCallerStyle.Size = new System.Drawing.Size(65, 15);
			this.linkLabelFNoteCallerStyle.TabIndex = 38;
			this.linkLabelFNoteCallerStyle.Text = "Caller Style";
			this.linkLabelFNoteCallerStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppFNoteCallerFontStyle
			// 
			this.linkLabelppFNoteCallerFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.linkLabelppFNoteCallerFontStyle.AutoSize = true;
			this.linkLabelppFNoteCallerFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFNoteCallerFontStyle.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFNoteCallerFontStyle.Location = new System.Drawing.Point(248, 91);
			this.linkLabelppFNoteCallerFontStyle.Margin = new System.Windows.Forms.Padding(3);
			this.linkLabelppFNoteCallerFontStyle.Name = "linkLabelppFNoteCallerFontStyle";
			this.linkLabelppFNoteCallerFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFNoteCallerFontStyle.Size = new System.Drawing.Size(59, 15);
			this.linkLabelppFNoteCallerFontStyle.TabIndex = 26;
			this.linkLabelppFNoteCallerFontStyle.Text = "Font Style";
			this.linkLabelppFNoteCallerFontStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// linkLabelppFNoteCallerFontName
			// 
			this.linkLabelppFNoteCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.linkLabelppFNoteCallerFontName.AutoSize = true;
			this.linkLabelppFNoteCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.linkLabelppFNoteCallerFontName.ForeColor = System.Drawing.Color.Black;
			this.linkLabelppFNoteCallerFontName.Location = new System.Drawing.Point(104, 91);
			this.linkLabelppFNoteCallerFontName.Margin = new System.Windows.Forms.Padding(3);
			this.linkLabelppFNoteCallerFontName.Name = "linkLabelppFNoteCallerFontName";
			this.linkLabelppFNoteCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.linkLabelppFNoteCallerFontName.Size = new System.Drawing.Size(69, 15);
			this.linkLabelppFNoteCallerFontName.TabIndex = 39;
			this.linkLabelppFNoteCallerFontName.Text = "Font Family";
			this.linkLabelppFNoteCallerFontName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// ppFNoteCallerFontName
			// 
			this.ppFNoteCallerFontName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.ppFNoteCallerFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ppFNoteCallerFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.ppFNoteCallerFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ppFNoteCallerFontName.FormattingEnabled = true;
			this.ppFNoteCallerFontName.IntegralHeight = false;
			this.ppFNoteCallerFontName.Location = new System.Drawing.Point(104, 114);
			this.ppFNoteCallerFontName.MaxDropDownItems = 20;
			this.ppFNoteCallerFontName.Name = "ppFNoteCallerFontName";
			this.ppFNoteCallerFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppFNoteCallerFontName.Size = new System.Drawing.Size(138, 23);
			this.ppFNoteCallerFontName.TabIndex = 63;
			this.ppFNoteCallerFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
			// 
			// ppTypesetXRefs
			// 
			this.ppTypesetXRefs.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.ppTypesetXRefs.Checked = true;
			this.ppTypesetXRefs.Controls.Add(this.tableLayoutPanelCrossReferences);
			this.ppTypesetXRefs.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.ppTypesetXRefs.Location = new System.Drawing.Point(416, 3);
			this.ppTypesetXRefs.Name = "ppTypesetXRefs";
			this.ppTypesetXRefs.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ppTypesetXRefs.Size = new System.Drawing.Size(398, 257);
			this.ppTypesetXRefs.TabIndex = 12;
			this.ppTypesetXRefs.TabStop = false;
		}
	}
}
