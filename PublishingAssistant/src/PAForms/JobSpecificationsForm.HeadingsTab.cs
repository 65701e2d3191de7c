/*
 * Builds the Headings tab's chapter, section and minor-section heading controls and their table
 * layouts.
 */
#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;
using PtxUtils.UI;

#endregion

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		#region private Methods

		/// <summary>
		/// Every size and spacing box here validates through MeasurementTextBox_Validating.
		/// </summary>
		void InitializeComponentPart5() {
			this.ppVerseFirstInChapterDisplay.TabIndex = 16;
			this.ppVerseFirstInChapterDisplay.Text = "Include Verse Number 1";
			this.ppVerseFirstInChapterDisplay.UseVisualStyleBackColor = true;

			this.ppSingleChapterBookHideChapterNum.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppSingleChapterBookHideChapterNum.AutoSize = true;
			this.ppSingleChapterBookHideChapterNum.Checked = true;
			this.ppSingleChapterBookHideChapterNum.CheckState = CheckState.Checked;
			this.tableLayoutPanelChapterNumberFormat.SetColumnSpan(this.ppSingleChapterBookHideChapterNum, 3);
			this.ppSingleChapterBookHideChapterNum.Font = new Font("Segoe UI", 9F);
			this.ppSingleChapterBookHideChapterNum.Location = new Point(99, 40);
			this.ppSingleChapterBookHideChapterNum.Margin = new Padding(3, 0, 3, 0);
			this.ppSingleChapterBookHideChapterNum.Name = "ppSingleChapterBookHideChapterNum";
			this.ppSingleChapterBookHideChapterNum.Size = new Size(271, 19);
			this.ppSingleChapterBookHideChapterNum.TabIndex = 17;
			this.ppSingleChapterBookHideChapterNum.Text = "Hide Chapter Number in Single Chapter Books";
			this.ppSingleChapterBookHideChapterNum.UseVisualStyleBackColor = true;

			this.tableLayoutPanelHeadingFormat.ColumnCount = 4;
			this.tableLayoutPanelHeadingFormat.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 42.44443F));
			this.tableLayoutPanelHeadingFormat.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 22.22223F));
			this.tableLayoutPanelHeadingFormat.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 18.66667F));
			this.tableLayoutPanelHeadingFormat.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 16.66667F));
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppSpacingTitleHeadingChapterMarginBottom, 3, 4);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppSpacingTitleHeadingChapterMarginTop, 3, 3);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppSpacingTitleHeadingChapterInterline, 3, 2);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppFontTitleHeadingChapterSize, 2, 2);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.labelHeadingFormat, 0, 0);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppFontTitleHeadingChapterName, 0, 2);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppFontTitleHeadingChapterStyle, 1, 2);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppSpacingTitleHeadingChapterMarginTop, 2, 3);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppSpacingTitleHeadingChapterMarginBottom, 2, 4);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppFontTitleHeadingChapterStyle, 1, 1);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppFontTitleHeadingChapterSize, 2, 1);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppSpacingTitleHeadingChapterInterline, 3, 1);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.linkLabelppFontTitleHeadingChapterName, 0, 1);
			this.tableLayoutPanelHeadingFormat.Controls.Add(this.ppCenteredChapterHeading, 1, 3);
			this.tableLayoutPanelHeadingFormat.Dock = DockStyle.Fill;
			this.tableLayoutPanelHeadingFormat.Font = new Font("Segoe UI", 9F);
			this.tableLayoutPanelHeadingFormat.Location = new Point(0, 186);
			this.tableLayoutPanelHeadingFormat.Margin = new Padding(0);
			this.tableLayoutPanelHeadingFormat.Name = "tableLayoutPanelHeadingFormat";
			this.tableLayoutPanelHeadingFormat.RowCount = 6;
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle(SizeType.Absolute, 37F));
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle(SizeType.Absolute, 29F));
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle(SizeType.Absolute, 29F));
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle(SizeType.Absolute, 29F));
			this.tableLayoutPanelHeadingFormat.RowStyles.Add(new RowStyle());
			this.tableLayoutPanelHeadingFormat.Size = new Size(476, 165);
			this.tableLayoutPanelHeadingFormat.TabIndex = 4;

			this.ppSpacingTitleHeadingChapterMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppSpacingTitleHeadingChapterMarginBottom.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleHeadingChapterMarginBottom.ForeColor = Color.Gray;
			this.ppSpacingTitleHeadingChapterMarginBottom.Location = new Point(398, 129);
			this.ppSpacingTitleHeadingChapterMarginBottom.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleHeadingChapterMarginBottom.Name = "ppSpacingTitleHeadingChapterMarginBottom";
			this.ppSpacingTitleHeadingChapterMarginBottom.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleHeadingChapterMarginBottom.Size = new Size(56, 23);
			this.ppSpacingTitleHeadingChapterMarginBottom.TabIndex = 20;
			this.ppSpacingTitleHeadingChapterMarginBottom.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleHeadingChapterMarginTop.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppSpacingTitleHeadingChapterMarginTop.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleHeadingChapterMarginTop.ForeColor = Color.Gray;
			this.ppSpacingTitleHeadingChapterMarginTop.Location = new Point(398, 100);
			this.ppSpacingTitleHeadingChapterMarginTop.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleHeadingChapterMarginTop.Name = "ppSpacingTitleHeadingChapterMarginTop";
			this.ppSpacingTitleHeadingChapterMarginTop.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleHeadingChapterMarginTop.Size = new Size(56, 23);
			this.ppSpacingTitleHeadingChapterMarginTop.TabIndex = 19;
			this.ppSpacingTitleHeadingChapterMarginTop.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleHeadingChapterInterline.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppSpacingTitleHeadingChapterInterline.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleHeadingChapterInterline.ForeColor = Color.Gray;
			this.ppSpacingTitleHeadingChapterInterline.Location = new Point(398, 71);
			this.ppSpacingTitleHeadingChapterInterline.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleHeadingChapterInterline.Name = "ppSpacingTitleHeadingChapterInterline";
			this.ppSpacingTitleHeadingChapterInterline.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleHeadingChapterInterline.Size = new Size(56, 23);
			this.ppSpacingTitleHeadingChapterInterline.TabIndex = 17;
			this.ppSpacingTitleHeadingChapterInterline.Validating += MeasurementTextBox_Validating;

			this.ppFontTitleHeadingChapterSize.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppFontTitleHeadingChapterSize.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleHeadingChapterSize.ForeColor = Color.Gray;
			this.ppFontTitleHeadingChapterSize.Location = new Point(319, 71);
			this.ppFontTitleHeadingChapterSize.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleHeadingChapterSize.Name = "ppFontTitleHeadingChapterSize";
			this.ppFontTitleHeadingChapterSize.RightToLeft = RightToLeft.No;
			this.ppFontTitleHeadingChapterSize.Size = new Size(54, 23);
			this.ppFontTitleHeadingChapterSize.TabIndex = 16;
			this.ppFontTitleHeadingChapterSize.Validating += MeasurementTextBox_Validating;

			this.labelHeadingFormat.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.labelHeadingFormat.AutoSize = true;
			this.labelHeadingFormat.Font = new Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, 0);
			this.labelHeadingFormat.Location = new Point(3, 22);
			this.labelHeadingFormat.Name = "labelHeadingFormat";
			this.labelHeadingFormat.Size = new Size(96, 15);
			this.labelHeadingFormat.TabIndex = 0;
			this.labelHeadingFormat.Text = "Heading Format";

			this.ppFontTitleHeadingChapterName.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppFontTitleHeadingChapterName.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleHeadingChapterName.FlatStyle = FlatStyle.System;
			this.ppFontTitleHeadingChapterName.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleHeadingChapterName.FormattingEnabled = true;
			this.ppFontTitleHeadingChapterName.IntegralHeight = false;
			this.ppFontTitleHeadingChapterName.Location = new Point(5, 71);
			this.ppFontTitleHeadingChapterName.Margin = new Padding(5, 3, 20, 3);
			this.ppFontTitleHeadingChapterName.MaxDropDownItems = 20;
			this.ppFontTitleHeadingChapterName.Name = "ppFontTitleHeadingChapterName";
			this.ppFontTitleHeadingChapterName.RightToLeft = RightToLeft.No;
			this.ppFontTitleHeadingChapterName.Size = new Size(182, 23);
			this.ppFontTitleHeadingChapterName.TabIndex = 1;
			this.ppFontTitleHeadingChapterName.DropDown += ppFontName_DropDown;
			this.ppFontTitleHeadingChapterName.SelectedIndexChanged += ppFontTitleHeadingChapterName_SelectedIndexChanged;

			this.ppFontTitleHeadingChapterStyle.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppFontTitleHeadingChapterStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleHeadingChapterStyle.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleHeadingChapterStyle.FormattingEnabled = true;
			this.ppFontTitleHeadingChapterStyle.Location = new Point(214, 71);
			this.ppFontTitleHeadingChapterStyle.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleHeadingChapterStyle.Name = "ppFontTitleHeadingChapterStyle";
			this.ppFontTitleHeadingChapterStyle.RightToLeft = RightToLeft.No;
			this.ppFontTitleHeadingChapterStyle.Size = new Size(81, 23);
			this.ppFontTitleHeadingChapterStyle.TabIndex = 2;

			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.AutoSize = true;
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Location = new Point(320, 104);
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Margin = new Padding(0, 0, 0, 7);
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Name = "linkLabelppSpacingTitleHeadingChapterMarginTop";
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Size = new Size(75, 15);
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.TabIndex = 6;
			this.linkLabelppSpacingTitleHeadingChapterMarginTop.Text = "Space Before";

			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.AutoSize = true;
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Location = new Point(328, 133);
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Margin = new Padding(0, 0, 0, 7);
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Name = "linkLabelppSpacingTitleHeadingChapterMarginBottom";
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Size = new Size(67, 15);
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.TabIndex = 7;
			this.linkLabelppSpacingTitleHeadingChapterMarginBottom.Text = "Space After";

			this.linkLabelppFontTitleHeadingChapterStyle.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.linkLabelppFontTitleHeadingChapterStyle.AutoSize = true;
			this.linkLabelppFontTitleHeadingChapterStyle.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleHeadingChapterStyle.ForeColor = Color.Black;
			this.linkLabelppFontTitleHeadingChapterStyle.Location = new Point(211, 51);
			this.linkLabelppFontTitleHeadingChapterStyle.Margin = new Padding(0);
			this.linkLabelppFontTitleHeadingChapterStyle.Name = "linkLabelppFontTitleHeadingChapterStyle";
			this.linkLabelppFontTitleHeadingChapterStyle.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleHeadingChapterStyle.Size = new Size(59, 15);
			this.linkLabelppFontTitleHeadingChapterStyle.TabIndex = 8;
			this.linkLabelppFontTitleHeadingChapterStyle.Text = "Font Style";

			this.linkLabelppFontTitleHeadingChapterSize.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.linkLabelppFontTitleHeadingChapterSize.AutoSize = true;
			this.linkLabelppFontTitleHeadingChapterSize.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleHeadingChapterSize.ForeColor = Color.Black;
			this.linkLabelppFontTitleHeadingChapterSize.Location = new Point(316, 51);
			this.linkLabelppFontTitleHeadingChapterSize.Margin = new Padding(0);
			this.linkLabelppFontTitleHeadingChapterSize.Name = "linkLabelppFontTitleHeadingChapterSize";
			this.linkLabelppFontTitleHeadingChapterSize.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleHeadingChapterSize.Size = new Size(27, 15);
			this.linkLabelppFontTitleHeadingChapterSize.TabIndex = 9;
			this.linkLabelppFontTitleHeadingChapterSize.Text = "Size";

			this.linkLabelppSpacingTitleHeadingChapterInterline.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.linkLabelppSpacingTitleHeadingChapterInterline.AutoSize = true;
			this.linkLabelppSpacingTitleHeadingChapterInterline.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleHeadingChapterInterline.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleHeadingChapterInterline.Location = new Point(395, 51);
			this.linkLabelppSpacingTitleHeadingChapterInterline.Margin = new Padding(0);
			this.linkLabelppSpacingTitleHeadingChapterInterline.Name = "linkLabelppSpacingTitleHeadingChapterInterline";
			this.linkLabelppSpacingTitleHeadingChapterInterline.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleHeadingChapterInterline.Size = new Size(49, 15);
			this.linkLabelppSpacingTitleHeadingChapterInterline.TabIndex = 10;
			this.linkLabelppSpacingTitleHeadingChapterInterline.Text = "Spacing";

			this.linkLabelppFontTitleHeadingChapterName.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.linkLabelppFontTitleHeadingChapterName.AutoSize = true;
			this.linkLabelppFontTitleHeadingChapterName.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleHeadingChapterName.ForeColor = Color.Black;
			this.linkLabelppFontTitleHeadingChapterName.Location = new Point(5, 51);
			this.linkLabelppFontTitleHeadingChapterName.Margin = new Padding(5, 0, 0, 0);
			this.linkLabelppFontTitleHeadingChapterName.Name = "linkLabelppFontTitleHeadingChapterName";
			this.linkLabelppFontTitleHeadingChapterName.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleHeadingChapterName.Size = new Size(69, 15);
			this.linkLabelppFontTitleHeadingChapterName.TabIndex = 21;
			this.linkLabelppFontTitleHeadingChapterName.Text = "Font Family";

			this.ppCenteredChapterHeading.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.ppCenteredChapterHeading.AutoSize = true;
			this.ppCenteredChapterHeading.Checked = true;
			this.ppCenteredChapterHeading.CheckState = CheckState.Checked;
			this.ppCenteredChapterHeading.Font = new Font("Segoe UI", 9F);
			this.ppCenteredChapterHeading.Location = new Point(216, 100);
			this.ppCenteredChapterHeading.Margin = new Padding(5, 0, 0, 7);
			this.ppCenteredChapterHeading.Name = "ppCenteredChapterHeading";
			this.ppCenteredChapterHeading.Size = new Size(74, 19);
			this.ppCenteredChapterHeading.TabIndex = 3;
			this.ppCenteredChapterHeading.Text = "Centered";
			this.ppCenteredChapterHeading.UseVisualStyleBackColor = true;

			this.tabPageHeadings.BackColor = Color.Transparent;
			this.tabPageHeadings.Controls.Add(this.tableLayoutPanelHeadings);
			this.tabPageHeadings.Location = new Point(124, 4);
			this.tabPageHeadings.Name = "tabPageHeadings";
			this.tabPageHeadings.Padding = new Padding(21, 21, 21, 0);
			this.tabPageHeadings.Size = new Size(857, 582);
			this.tabPageHeadings.TabIndex = 2;
			this.tabPageHeadings.Text = "Headings";
			this.tabPageHeadings.UseVisualStyleBackColor = true;

			this.tableLayoutPanelHeadings.ColumnCount = 1;
			this.tableLayoutPanelHeadings.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			this.tableLayoutPanelHeadings.Controls.Add(this.groupBoxSection, 0, 4);
			this.tableLayoutPanelHeadings.Controls.Add(this.groupBoxMinorSection, 0, 6);
			this.tableLayoutPanelHeadings.Controls.Add(this.groupBoxMajorSection, 0, 2);
			this.tableLayoutPanelHeadings.Controls.Add(this.tableLayoutPanelMainFonts, 0, 0);
			this.tableLayoutPanelHeadings.Controls.Add(this.ppPreserveSpaceBefore, 0, 7);
			this.tableLayoutPanelHeadings.Dock = DockStyle.Fill;
			this.tableLayoutPanelHeadings.Location = new Point(21, 21);
			this.tableLayoutPanelHeadings.Margin = new Padding(3, 20, 21, 3);
			this.tableLayoutPanelHeadings.Name = "tableLayoutPanelHeadings";
			this.tableLayoutPanelHeadings.RowCount = 9;
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 30F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 10F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 150F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 10F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 150F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 10F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 150F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle(SizeType.Absolute, 36F));
			this.tableLayoutPanelHeadings.RowStyles.Add(new RowStyle());
			this.tableLayoutPanelHeadings.Size = new Size(815, 561);
			this.tableLayoutPanelHeadings.TabIndex = 0;

			this.groupBoxSection.Controls.Add(this.tableLayoutPanelSection);
			this.groupBoxSection.Dock = DockStyle.Fill;
			this.groupBoxSection.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			this.groupBoxSection.Location = new Point(3, 203);
			this.groupBoxSection.Name = "groupBoxSection";
			this.groupBoxSection.Size = new Size(809, 144);
			this.groupBoxSection.TabIndex = 29;
			this.groupBoxSection.TabStop = false;
			this.groupBoxSection.Text = "Section Headings (\\s, \\s1)";

			this.tableLayoutPanelSection.ColumnCount = 8;
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 27F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 12F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 11F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
			this.tableLayoutPanelSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10F));
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppFontTitleSectionReferenceSize, 7, 1);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppSpacingTitleSectionInterline, 3, 1);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppFontTitleSectionReferenceStyle, 6, 1);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppFontTitleSectionSize, 2, 1);
			this.tableLayoutPanelSection.Controls.Add(this.ppFontTitleSectionReferenceSize, 7, 2);
			this.tableLayoutPanelSection.Controls.Add(this.ppSpacingTitleSectionMarginBottom, 3, 4);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppSpacingTitleSectionMarginBottom, 2, 4);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppSpacingTitleSectionMarginTop, 2, 3);
			this.tableLayoutPanelSection.Controls.Add(this.ppFontTitleSectionSize, 2, 2);
			this.tableLayoutPanelSection.Controls.Add(this.ppAlignTitleSection, 1, 3);
			this.tableLayoutPanelSection.Controls.Add(this.ppSpacingTitleSectionMarginTop, 3, 3);
			this.tableLayoutPanelSection.Controls.Add(this.ppSpacingTitleSectionInterline, 3, 2);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppFontTitleSectionFontName, 0, 1);
			this.tableLayoutPanelSection.Controls.Add(this.ppFontTitleSectionFontName, 0, 2);
			this.tableLayoutPanelSection.Controls.Add(this.labelSectionRule, 4, 1);
			this.tableLayoutPanelSection.Controls.Add(this.ppFontTitleSectionStyle, 1, 2);
			this.tableLayoutPanelSection.Controls.Add(this.ppFontTitleSectionReferenceStyle, 6, 2);
			this.tableLayoutPanelSection.Controls.Add(this.linkLabelppFontTitleSectionStyle, 1, 1);
			this.tableLayoutPanelSection.Controls.Add(this.labelSectionReference, 5, 2);
			this.tableLayoutPanelSection.Dock = DockStyle.Fill;
			this.tableLayoutPanelSection.Location = new Point(3, 19);
			this.tableLayoutPanelSection.Name = "tableLayoutPanelSection";
			this.tableLayoutPanelSection.Padding = new Padding(10, 0, 0, 0);
			this.tableLayoutPanelSection.RowCount = 6;
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 4F));
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 16F));
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 32F));
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
			this.tableLayoutPanelSection.RowStyles.Add(new RowStyle());
			this.tableLayoutPanelSection.Size = new Size(803, 122);
			this.tableLayoutPanelSection.TabIndex = 0;

			this.linkLabelppFontTitleSectionReferenceSize.AutoSize = true;
			this.linkLabelppFontTitleSectionReferenceSize.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSectionReferenceSize.ForeColor = Color.Black;
			this.linkLabelppFontTitleSectionReferenceSize.Location = new Point(726, 4);
			this.linkLabelppFontTitleSectionReferenceSize.Name = "linkLabelppFontTitleSectionReferenceSize";
			this.linkLabelppFontTitleSectionReferenceSize.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSectionReferenceSize.Size = new Size(27, 15);
			this.linkLabelppFontTitleSectionReferenceSize.TabIndex = 22;
			this.linkLabelppFontTitleSectionReferenceSize.Text = "Size";

			this.linkLabelppSpacingTitleSectionInterline.AutoSize = true;
			this.linkLabelppSpacingTitleSectionInterline.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSectionInterline.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleSectionInterline.Location = new Point(429, 4);
			this.linkLabelppSpacingTitleSectionInterline.Name = "linkLabelppSpacingTitleSectionInterline";
			this.linkLabelppSpacingTitleSectionInterline.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleSectionInterline.Size = new Size(49, 15);
			this.linkLabelppSpacingTitleSectionInterline.TabIndex = 11;
			this.linkLabelppSpacingTitleSectionInterline.Text = "Spacing";

			this.linkLabelppFontTitleSectionReferenceStyle.AutoSize = true;
			this.linkLabelppFontTitleSectionReferenceStyle.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSectionReferenceStyle.ForeColor = Color.Black;
			this.linkLabelppFontTitleSectionReferenceStyle.Location = new Point(611, 4);
			this.linkLabelppFontTitleSectionReferenceStyle.Name = "linkLabelppFontTitleSectionReferenceStyle";
			this.linkLabelppFontTitleSectionReferenceStyle.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSectionReferenceStyle.Size = new Size(59, 15);
			this.linkLabelppFontTitleSectionReferenceStyle.TabIndex = 21;
			this.linkLabelppFontTitleSectionReferenceStyle.Text = "Font Style";

			this.linkLabelppFontTitleSectionSize.AutoSize = true;
			this.linkLabelppFontTitleSectionSize.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSectionSize.ForeColor = Color.Black;
			this.linkLabelppFontTitleSectionSize.Location = new Point(344, 4);
			this.linkLabelppFontTitleSectionSize.Name = "linkLabelppFontTitleSectionSize";
			this.linkLabelppFontTitleSectionSize.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSectionSize.Size = new Size(27, 15);
			this.linkLabelppFontTitleSectionSize.TabIndex = 9;
			this.linkLabelppFontTitleSectionSize.Text = "Size";

			this.ppFontTitleSectionReferenceSize.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSectionReferenceSize.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSectionReferenceSize.ForeColor = Color.Gray;
			this.ppFontTitleSectionReferenceSize.Location = new Point(726, 24);
			this.ppFontTitleSectionReferenceSize.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSectionReferenceSize.Name = "ppFontTitleSectionReferenceSize";
			this.ppFontTitleSectionReferenceSize.RightToLeft = RightToLeft.No;
			this.ppFontTitleSectionReferenceSize.Size = new Size(57, 23);
			this.ppFontTitleSectionReferenceSize.TabIndex = 1;
			this.ppFontTitleSectionReferenceSize.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleSectionMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSectionMarginBottom.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSectionMarginBottom.ForeColor = Color.Gray;
			this.ppSpacingTitleSectionMarginBottom.Location = new Point(429, 86);
			this.ppSpacingTitleSectionMarginBottom.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSectionMarginBottom.Name = "ppSpacingTitleSectionMarginBottom";
			this.ppSpacingTitleSectionMarginBottom.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSectionMarginBottom.Size = new Size(62, 23);
			this.ppSpacingTitleSectionMarginBottom.TabIndex = 18;
			this.ppSpacingTitleSectionMarginBottom.Validating += MeasurementTextBox_Validating;

			this.linkLabelppSpacingTitleSectionMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Right)));
			this.linkLabelppSpacingTitleSectionMarginBottom.AutoSize = true;
			this.linkLabelppSpacingTitleSectionMarginBottom.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSectionMarginBottom.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleSectionMarginBottom.Location = new Point(356, 89);
			this.linkLabelppSpacingTitleSectionMarginBottom.Name = "linkLabelppSpacingTitleSectionMarginBottom";
			this.linkLabelppSpacingTitleSectionMarginBottom.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleSectionMarginBottom.Size = new Size(67, 15);
			this.linkLabelppSpacingTitleSectionMarginBottom.TabIndex = 13;
			this.linkLabelppSpacingTitleSectionMarginBottom.Text = "Space After";

			this.linkLabelppSpacingTitleSectionMarginTop.Anchor = ((AnchorStyles)((AnchorStyles.Right)));
			this.linkLabelppSpacingTitleSectionMarginTop.AutoSize = true;
			this.linkLabelppSpacingTitleSectionMarginTop.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSectionMarginTop.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleSectionMarginTop.Location = new Point(348, 59);
			this.linkLabelppSpacingTitleSectionMarginTop.Name = "linkLabelppSpacingTitleSectionMarginTop";
			this.linkLabelppSpacingTitleSectionMarginTop.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleSectionMarginTop.Size = new Size(75, 15);
			this.linkLabelppSpacingTitleSectionMarginTop.TabIndex = 12;
			this.linkLabelppSpacingTitleSectionMarginTop.Text = "Space Before";

			this.ppFontTitleSectionSize.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSectionSize.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSectionSize.ForeColor = Color.Gray;
			this.ppFontTitleSectionSize.Location = new Point(344, 24);
			this.ppFontTitleSectionSize.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSectionSize.Name = "ppFontTitleSectionSize";
			this.ppFontTitleSectionSize.RightToLeft = RightToLeft.No;
			this.ppFontTitleSectionSize.Size = new Size(62, 23);
			this.ppFontTitleSectionSize.TabIndex = 10;
			this.ppFontTitleSectionSize.Validating += MeasurementTextBox_Validating;

			this.ppAlignTitleSection.Anchor = ((AnchorStyles)((AnchorStyles.Left)));
			this.ppAlignTitleSection.AutoSize = true;
			this.ppAlignTitleSection.Checked = true;
			this.ppAlignTitleSection.CheckState = CheckState.Checked;
			this.ppAlignTitleSection.Font = new Font("Segoe UI", 9F);
			this.ppAlignTitleSection.Location = new Point(229, 57);
			this.ppAlignTitleSection.Name = "ppAlignTitleSection";
			this.ppAlignTitleSection.Size = new Size(74, 19);
			this.ppAlignTitleSection.TabIndex = 26;
			this.ppAlignTitleSection.Text = "Centered";
			this.ppAlignTitleSection.UseVisualStyleBackColor = true;

			this.ppSpacingTitleSectionMarginTop.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSectionMarginTop.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSectionMarginTop.ForeColor = Color.Gray;
			this.ppSpacingTitleSectionMarginTop.Location = new Point(429, 55);
			this.ppSpacingTitleSectionMarginTop.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSectionMarginTop.Name = "ppSpacingTitleSectionMarginTop";
			this.ppSpacingTitleSectionMarginTop.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSectionMarginTop.Size = new Size(62, 23);
			this.ppSpacingTitleSectionMarginTop.TabIndex = 17;
			this.ppSpacingTitleSectionMarginTop.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleSectionInterline.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSectionInterline.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSectionInterline.ForeColor = Color.Gray;
			this.ppSpacingTitleSectionInterline.Location = new Point(429, 24);
			this.ppSpacingTitleSectionInterline.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSectionInterline.Name = "ppSpacingTitleSectionInterline";
			this.ppSpacingTitleSectionInterline.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSectionInterline.Size = new Size(62, 23);
			this.ppSpacingTitleSectionInterline.TabIndex = 16;
			this.ppSpacingTitleSectionInterline.Validating += MeasurementTextBox_Validating;

			this.linkLabelppFontTitleSectionFontName.AutoSize = true;
			this.linkLabelppFontTitleSectionFontName.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSectionFontName.ForeColor = Color.Black;
			this.linkLabelppFontTitleSectionFontName.Location = new Point(13, 4);
			this.linkLabelppFontTitleSectionFontName.Name = "linkLabelppFontTitleSectionFontName";
			this.linkLabelppFontTitleSectionFontName.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSectionFontName.Size = new Size(69, 15);
			this.linkLabelppFontTitleSectionFontName.TabIndex = 5;
			this.linkLabelppFontTitleSectionFontName.Text = "Font Family";

			this.ppFontTitleSectionFontName.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSectionFontName.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleSectionFontName.FlatStyle = FlatStyle.System;
			this.ppFontTitleSectionFontName.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSectionFontName.FormattingEnabled = true;
			this.ppFontTitleSectionFontName.IntegralHeight = false;
			this.ppFontTitleSectionFontName.Location = new Point(13, 24);
			this.ppFontTitleSectionFontName.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSectionFontName.MaxDropDownItems = 20;
			this.ppFontTitleSectionFontName.Name = "ppFontTitleSectionFontName";
			this.ppFontTitleSectionFontName.RightToLeft = RightToLeft.No;
			this.ppFontTitleSectionFontName.Size = new Size(193, 23);
			this.ppFontTitleSectionFontName.TabIndex = 14;
			this.ppFontTitleSectionFontName.DropDown += ppFontName_DropDown;
			this.ppFontTitleSectionFontName.SelectedIndexChanged += ppFontTitleSectionFontName_SelectedIndexChanged;

			this.labelSectionRule.AutoSize = true;
			this.labelSectionRule.BackColor = Color.LightGray;
			this.labelSectionRule.Dock = DockStyle.Fill;
			this.labelSectionRule.Location = new Point(521, 4);
			this.labelSectionRule.Margin = new Padding(10, 0, 10, 0);
			this.labelSectionRule.Name = "labelSectionRule";
			this.tableLayoutPanelSection.SetRowSpan(this.labelSectionRule, 4);
			this.labelSectionRule.Size = new Size(1, 107);
			this.labelSectionRule.TabIndex = 79;

			this.ppFontTitleSectionStyle.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSectionStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleSectionStyle.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSectionStyle.FormattingEnabled = true;
			this.ppFontTitleSectionStyle.Location = new Point(229, 24);
			this.ppFontTitleSectionStyle.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSectionStyle.Name = "ppFontTitleSectionStyle";
			this.ppFontTitleSectionStyle.RightToLeft = RightToLeft.No;
			this.ppFontTitleSectionStyle.Size = new Size(92, 23);
			this.ppFontTitleSectionStyle.TabIndex = 15;

			this.ppFontTitleSectionReferenceStyle.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSectionReferenceStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleSectionReferenceStyle.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSectionReferenceStyle.FormattingEnabled = true;
			this.ppFontTitleSectionReferenceStyle.Location = new Point(611, 24);
			this.ppFontTitleSectionReferenceStyle.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSectionReferenceStyle.Name = "ppFontTitleSectionReferenceStyle";
			this.ppFontTitleSectionReferenceStyle.RightToLeft = RightToLeft.No;
			this.ppFontTitleSectionReferenceStyle.Size = new Size(92, 23);
			this.ppFontTitleSectionReferenceStyle.TabIndex = 0;

			this.linkLabelppFontTitleSectionStyle.AutoSize = true;
			this.linkLabelppFontTitleSectionStyle.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSectionStyle.ForeColor = Color.Black;
			this.linkLabelppFontTitleSectionStyle.Location = new Point(229, 4);
			this.linkLabelppFontTitleSectionStyle.Name = "linkLabelppFontTitleSectionStyle";
			this.linkLabelppFontTitleSectionStyle.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSectionStyle.Size = new Size(59, 15);
			this.linkLabelppFontTitleSectionStyle.TabIndex = 80;
			this.linkLabelppFontTitleSectionStyle.Text = "Font Style";

			this.labelSectionReference.Anchor = ((AnchorStyles)((AnchorStyles.Right)));
			this.labelSectionReference.AutoSize = true;
			this.labelSectionReference.Font = new Font("Segoe UI", 9F);
			this.labelSectionReference.Location = new Point(541, 28);
			this.labelSectionReference.Name = "labelSectionReference";
			this.labelSectionReference.Size = new Size(64, 15);
			this.labelSectionReference.TabIndex = 31;
			this.labelSectionReference.Text = "Ref (\\sr, \\r)";

			this.groupBoxMinorSection.Controls.Add(this.tableLayoutPanelMinorSection);
			this.groupBoxMinorSection.Dock = DockStyle.Fill;
			this.groupBoxMinorSection.Font = new Font("Segoe UI", 9F, FontStyle.Bold);
			this.groupBoxMinorSection.Location = new Point(3, 363);
			this.groupBoxMinorSection.Name = "groupBoxMinorSection";
			this.groupBoxMinorSection.Size = new Size(809, 144);
			this.groupBoxMinorSection.TabIndex = 28;
			this.groupBoxMinorSection.TabStop = false;
			this.groupBoxMinorSection.Text = "Minor Section Headings (\\s2)";

			this.tableLayoutPanelMinorSection.ColumnCount = 8;
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 27F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 12F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 11F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
			this.tableLayoutPanelMinorSection.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10F));
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppFontTitleSubSectionReferenceSize, 7, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppSpacingTitleSubSectionInterline, 3, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppFontTitleSubSectionReferenceStyle, 6, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppFontTitleSubSectionSize, 2, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppFontTitleSubSectionReferenceSize, 7, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppFontTitleSubSectionReferenceStyle, 6, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppFontTitleSubSectionSize, 2, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppSpacingTitleSubSectionMarginBottom, 3, 4);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppSpacingTitleSubSectionMarginTop, 3, 3);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppSpacingTitleSubSectionInterline, 3, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppSpacingTitleSubSectionMarginBottom, 2, 4);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppSpacingTitleSubSectionMarginTop, 2, 3);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppFontTitleSubSectionFontName, 0, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppAlignTitleSubSection, 1, 3);
			this.tableLayoutPanelMinorSection.Controls.Add(this.labelMinorSectionRule, 4, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppFontTitleSubSectionFontName, 0, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.ppFontTitleSubSectionStyle, 1, 2);
			this.tableLayoutPanelMinorSection.Controls.Add(this.linkLabelppFontTitleSubSectionStyle, 1, 1);
			this.tableLayoutPanelMinorSection.Controls.Add(this.labelMinorSectionReference, 5, 2);
			this.tableLayoutPanelMinorSection.Dock = DockStyle.Fill;
			this.tableLayoutPanelMinorSection.Location = new Point(3, 19);
			this.tableLayoutPanelMinorSection.Name = "tableLayoutPanelMinorSection";
			this.tableLayoutPanelMinorSection.Padding = new Padding(10, 0, 0, 0);
			this.tableLayoutPanelMinorSection.RowCount = 6;
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 4F));
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 16F));
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 32F));
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
			this.tableLayoutPanelMinorSection.RowStyles.Add(new RowStyle());
			this.tableLayoutPanelMinorSection.Size = new Size(803, 122);
			this.tableLayoutPanelMinorSection.TabIndex = 0;

			this.linkLabelppFontTitleSubSectionReferenceSize.AutoSize = true;
			this.linkLabelppFontTitleSubSectionReferenceSize.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSubSectionReferenceSize.ForeColor = Color.Black;
			this.linkLabelppFontTitleSubSectionReferenceSize.Location = new Point(726, 4);
			this.linkLabelppFontTitleSubSectionReferenceSize.Name = "linkLabelppFontTitleSubSectionReferenceSize";
			this.linkLabelppFontTitleSubSectionReferenceSize.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSubSectionReferenceSize.Size = new Size(27, 15);
			this.linkLabelppFontTitleSubSectionReferenceSize.TabIndex = 22;
			this.linkLabelppFontTitleSubSectionReferenceSize.Text = "Size";

			this.linkLabelppSpacingTitleSubSectionInterline.AutoSize = true;
			this.linkLabelppSpacingTitleSubSectionInterline.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSubSectionInterline.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleSubSectionInterline.Location = new Point(429, 4);
			this.linkLabelppSpacingTitleSubSectionInterline.Name = "linkLabelppSpacingTitleSubSectionInterline";
			this.linkLabelppSpacingTitleSubSectionInterline.RightToLeft = RightToLeft.No;
			this.linkLabelppSpacingTitleSubSectionInterline.Size = new Size(49, 15);
			this.linkLabelppSpacingTitleSubSectionInterline.TabIndex = 23;
			this.linkLabelppSpacingTitleSubSectionInterline.Text = "Spacing";

			this.linkLabelppFontTitleSubSectionReferenceStyle.AutoSize = true;
			this.linkLabelppFontTitleSubSectionReferenceStyle.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSubSectionReferenceStyle.ForeColor = Color.Black;
			this.linkLabelppFontTitleSubSectionReferenceStyle.Location = new Point(611, 4);
			this.linkLabelppFontTitleSubSectionReferenceStyle.Name = "linkLabelppFontTitleSubSectionReferenceStyle";
			this.linkLabelppFontTitleSubSectionReferenceStyle.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSubSectionReferenceStyle.Size = new Size(59, 15);
			this.linkLabelppFontTitleSubSectionReferenceStyle.TabIndex = 21;
			this.linkLabelppFontTitleSubSectionReferenceStyle.Text = "Font Style";

			this.ppFontTitleSubSectionSize.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSubSectionSize.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSubSectionSize.ForeColor = Color.Gray;
			this.ppFontTitleSubSectionSize.Location = new Point(344, 24);
			this.ppFontTitleSubSectionSize.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSubSectionSize.Name = "ppFontTitleSubSectionSize";
			this.ppFontTitleSubSectionSize.RightToLeft = RightToLeft.No;
			this.ppFontTitleSubSectionSize.Size = new Size(62, 23);
			this.ppFontTitleSubSectionSize.TabIndex = 22;
			this.ppFontTitleSubSectionSize.Validating += MeasurementTextBox_Validating;

			this.ppFontTitleSubSectionReferenceSize.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSubSectionReferenceSize.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSubSectionReferenceSize.ForeColor = Color.Gray;
			this.ppFontTitleSubSectionReferenceSize.Location = new Point(726, 24);
			this.ppFontTitleSubSectionReferenceSize.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSubSectionReferenceSize.Name = "ppFontTitleSubSectionReferenceSize";
			this.ppFontTitleSubSectionReferenceSize.RightToLeft = RightToLeft.No;
			this.ppFontTitleSubSectionReferenceSize.Size = new Size(57, 23);
			this.ppFontTitleSubSectionReferenceSize.TabIndex = 1;
			this.ppFontTitleSubSectionReferenceSize.Validating += MeasurementTextBox_Validating;

			this.ppFontTitleSubSectionReferenceStyle.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppFontTitleSubSectionReferenceStyle.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ppFontTitleSubSectionReferenceStyle.Font = new Font("Segoe UI", 9F);
			this.ppFontTitleSubSectionReferenceStyle.FormattingEnabled = true;
			this.ppFontTitleSubSectionReferenceStyle.Location = new Point(611, 24);
			this.ppFontTitleSubSectionReferenceStyle.Margin = new Padding(3, 3, 20, 3);
			this.ppFontTitleSubSectionReferenceStyle.Name = "ppFontTitleSubSectionReferenceStyle";
			this.ppFontTitleSubSectionReferenceStyle.RightToLeft = RightToLeft.No;
			this.ppFontTitleSubSectionReferenceStyle.Size = new Size(92, 23);
			this.ppFontTitleSubSectionReferenceStyle.TabIndex = 0;

			this.linkLabelppFontTitleSubSectionSize.AutoSize = true;
			this.linkLabelppFontTitleSubSectionSize.Font = new Font("Segoe UI", 9F);
			this.linkLabelppFontTitleSubSectionSize.ForeColor = Color.Black;
			this.linkLabelppFontTitleSubSectionSize.Location = new Point(344, 4);
			this.linkLabelppFontTitleSubSectionSize.Name = "linkLabelppFontTitleSubSectionSize";
			this.linkLabelppFontTitleSubSectionSize.RightToLeft = RightToLeft.No;
			this.linkLabelppFontTitleSubSectionSize.Size = new Size(27, 15);
			this.linkLabelppFontTitleSubSectionSize.TabIndex = 21;
			this.linkLabelppFontTitleSubSectionSize.Text = "Size";

			this.ppSpacingTitleSubSectionMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSubSectionMarginBottom.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSubSectionMarginBottom.ForeColor = Color.Gray;
			this.ppSpacingTitleSubSectionMarginBottom.Location = new Point(429, 86);
			this.ppSpacingTitleSubSectionMarginBottom.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSubSectionMarginBottom.Name = "ppSpacingTitleSubSectionMarginBottom";
			this.ppSpacingTitleSubSectionMarginBottom.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSubSectionMarginBottom.Size = new Size(62, 23);
			this.ppSpacingTitleSubSectionMarginBottom.TabIndex = 30;
			this.ppSpacingTitleSubSectionMarginBottom.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleSubSectionMarginTop.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSubSectionMarginTop.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSubSectionMarginTop.ForeColor = Color.Gray;
			this.ppSpacingTitleSubSectionMarginTop.Location = new Point(429, 55);
			this.ppSpacingTitleSubSectionMarginTop.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSubSectionMarginTop.Name = "ppSpacingTitleSubSectionMarginTop";
			this.ppSpacingTitleSubSectionMarginTop.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSubSectionMarginTop.Size = new Size(62, 23);
			this.ppSpacingTitleSubSectionMarginTop.TabIndex = 29;
			this.ppSpacingTitleSubSectionMarginTop.Validating += MeasurementTextBox_Validating;

			this.ppSpacingTitleSubSectionInterline.Anchor = ((AnchorStyles)((AnchorStyles.Left | AnchorStyles.Right)));
			this.ppSpacingTitleSubSectionInterline.Font = new Font("Segoe UI", 9F);
			this.ppSpacingTitleSubSectionInterline.ForeColor = Color.Gray;
			this.ppSpacingTitleSubSectionInterline.Location = new Point(429, 24);
			this.ppSpacingTitleSubSectionInterline.Margin = new Padding(3, 3, 20, 3);
			this.ppSpacingTitleSubSectionInterline.Name = "ppSpacingTitleSubSectionInterline";
			this.ppSpacingTitleSubSectionInterline.RightToLeft = RightToLeft.No;
			this.ppSpacingTitleSubSectionInterline.Size = new Size(62, 23);
			this.ppSpacingTitleSubSectionInterline.TabIndex = 28;
			this.ppSpacingTitleSubSectionInterline.Validating += MeasurementTextBox_Validating;

			this.linkLabelppSpacingTitleSubSectionMarginBottom.Anchor = ((AnchorStyles)((AnchorStyles.Right)));
			this.linkLabelppSpacingTitleSubSectionMarginBottom.AutoSize = true;
			this.linkLabelppSpacingTitleSubSectionMarginBottom.Font = new Font("Segoe UI", 9F);
			this.linkLabelppSpacingTitleSubSectionMarginBottom.ForeColor = Color.Black;
			this.linkLabelppSpacingTitleSubSectionMarginBottom.Location = new Point(356, 89);
		}

		#endregion
	}
}
