#pragma warning disable 109
#region Using Directives
using System;
using System.Windows.Forms;
using System.Drawing;
using PtxUtils.UI;
#endregion
namespace PublishingAssistant.PAForms
{
    partial class JobSpecificationsForm
    {
        void InitializeComponentPart11()
        {
            this.ppShowFigReference.Size = new System.Drawing.Size(197, 19);
            this.ppShowFigReference.TabIndex = 13;
            this.ppShowFigReference.Text = "Show the Illustration's Reference";
            this.ppShowFigReference.UseVisualStyleBackColor = true;
            this.groupBoxTables.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.groupBoxTables.Controls.Add(this.tableLayoutPanelTables);
            this.groupBoxTables.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxTables.Location = new System.Drawing.Point(416, 219);
            this.groupBoxTables.Name = "groupBoxTables";
            this.groupBoxTables.Size = new System.Drawing.Size(398, 127);
            this.groupBoxTables.TabIndex = 2;
            this.groupBoxTables.TabStop = false;
            this.groupBoxTables.Text = "Tables";
            // 
            // tableLayoutPanelTables
            // 
            this.tableLayoutPanelTables.ColumnCount = 2;
            this.tableLayoutPanelTables.ColumnStyles.Add(new ColumnStyle());
            this.tableLayoutPanelTables.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanelTables.Controls.Add(this.linkLabelppTableSpaceAfter, 0, 2);
            this.tableLayoutPanelTables.Controls.Add(this.linkLabelppHeaderLabelsFontStyle, 0, 0);
            this.tableLayoutPanelTables.Controls.Add(this.linkLabelppTableSpaceBefore, 0, 1);
            this.tableLayoutPanelTables.Controls.Add(this.ppHeaderLabelsFontStyle, 1, 0);
            this.tableLayoutPanelTables.Controls.Add(this.ppTableSpaceBefore, 1, 1);
            this.tableLayoutPanelTables.Controls.Add(this.ppTableSpaceAfter, 1, 2);
            this.tableLayoutPanelTables.Dock = DockStyle.Fill;
            this.tableLayoutPanelTables.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelTables.Name = "tableLayoutPanelTables";
            this.tableLayoutPanelTables.RowCount = 4;
            this.tableLayoutPanelTables.RowStyles.Add(new RowStyle(SizeType.Absolute, 33F));
            this.tableLayoutPanelTables.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelTables.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelTables.RowStyles.Add(new RowStyle());
            this.tableLayoutPanelTables.Size = new System.Drawing.Size(392, 105);
            this.tableLayoutPanelTables.TabIndex = 2;
            // linkLabelppTableSpaceAfter
            // 
            this.linkLabelppTableSpaceAfter.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppTableSpaceAfter.AutoSize = true;
            this.linkLabelppTableSpaceAfter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppTableSpaceAfter.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppTableSpaceAfter.Location = new System.Drawing.Point(33, 73);
            this.linkLabelppTableSpaceAfter.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
            this.linkLabelppTableSpaceAfter.Name = "linkLabelppTableSpaceAfter";
            this.linkLabelppTableSpaceAfter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppTableSpaceAfter.Size = new System.Drawing.Size(102, 15);
            this.linkLabelppTableSpaceAfter.TabIndex = 11;
            this.linkLabelppTableSpaceAfter.Text = "Space After Tables";
            // 
            // linkLabelppHeaderLabelsFontStyle
            // 
            this.linkLabelppHeaderLabelsFontStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppHeaderLabelsFontStyle.AutoSize = true;
            this.linkLabelppHeaderLabelsFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHeaderLabelsFontStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppHeaderLabelsFontStyle.Location = new System.Drawing.Point(0, 11);
            this.linkLabelppHeaderLabelsFontStyle.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
            this.linkLabelppHeaderLabelsFontStyle.Name = "linkLabelppHeaderLabelsFontStyle";
            this.linkLabelppHeaderLabelsFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppHeaderLabelsFontStyle.Size = new System.Drawing.Size(135, 15);
            this.linkLabelppHeaderLabelsFontStyle.TabIndex = 9;
            this.linkLabelppHeaderLabelsFontStyle.Text = "Table Headers Font Style";
            // 
            // linkLabelppTableSpaceBefore
            // 
            this.linkLabelppTableSpaceBefore.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppTableSpaceBefore.AutoSize = true;
            this.linkLabelppTableSpaceBefore.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppTableSpaceBefore.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppTableSpaceBefore.Location = new System.Drawing.Point(25, 42); // Right justify with the other two
            this.linkLabelppTableSpaceBefore.Margin = new System.Windows.Forms.Padding(0, 3, 0, 7);
            this.linkLabelppTableSpaceBefore.Name = "linkLabelppTableSpaceBefore";
            this.linkLabelppTableSpaceBefore.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppTableSpaceBefore.Size = new System.Drawing.Size(110, 15);
            this.linkLabelppTableSpaceBefore.TabIndex = 10;
            this.linkLabelppTableSpaceBefore.Text = "Space Before Tables";
            // 
            // ppHeaderLabelsFontStyle
            // 
            this.ppHeaderLabelsFontStyle.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppHeaderLabelsFontStyle.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppHeaderLabelsFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppHeaderLabelsFontStyle.FormattingEnabled = true;
            this.ppHeaderLabelsFontStyle.Location = new System.Drawing.Point(138, 7);
            this.ppHeaderLabelsFontStyle.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppHeaderLabelsFontStyle.Name = "ppHeaderLabelsFontStyle";
            this.ppHeaderLabelsFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppHeaderLabelsFontStyle.Size = new System.Drawing.Size(150, 23);
            this.ppHeaderLabelsFontStyle.TabIndex = 12;
            // 
            // ppTableSpaceBefore
            // 
            this.ppTableSpaceBefore.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppTableSpaceBefore.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppTableSpaceBefore.ForeColor = System.Drawing.Color.Gray;
            this.ppTableSpaceBefore.Location = new System.Drawing.Point(138, 38);
            this.ppTableSpaceBefore.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppTableSpaceBefore.Name = "ppTableSpaceBefore";
            this.ppTableSpaceBefore.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppTableSpaceBefore.Size = new System.Drawing.Size(90, 23);
            this.ppTableSpaceBefore.TabIndex = 13;
            this.ppTableSpaceBefore.Validating += MeasurementTextBox_Validating;
            // 
            // ppTableSpaceAfter
            // 
            this.ppTableSpaceAfter.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppTableSpaceAfter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppTableSpaceAfter.ForeColor = System.Drawing.Color.Gray;
            this.ppTableSpaceAfter.Location = new System.Drawing.Point(138, 69);
            this.ppTableSpaceAfter.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppTableSpaceAfter.Name = "ppTableSpaceAfter";
            this.ppTableSpaceAfter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppTableSpaceAfter.Size = new System.Drawing.Size(90, 23);
            this.ppTableSpaceAfter.TabIndex = 14;
            this.ppTableSpaceAfter.Validating += MeasurementTextBox_Validating;
            // 
            // tabPageDiglot
            // 
            this.tabPageDiglot.BackColor = Color.Transparent;
            this.tabPageDiglot.Controls.Add(tableLayoutPanelDiglotTab);
            this.tabPageDiglot.Location = new System.Drawing.Point(124, 4);
            this.tabPageDiglot.Name = "tabPageDiglot";
            this.tabPageDiglot.Padding = new Padding(15, 3, 150, 3);
            this.tabPageDiglot.Size = new System.Drawing.Size(857, 582);
            this.tabPageDiglot.TabIndex = 12;
            this.tabPageDiglot.Text = "Diglot";
            this.tabPageDiglot.UseVisualStyleBackColor = true;

            tableLayoutPanelDiglotTab.ColumnCount = 3;
            tableLayoutPanelDiglotTab.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            tableLayoutPanelDiglotTab.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 10F));
            tableLayoutPanelDiglotTab.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            tableLayoutPanelDiglotTab.Controls.Add(this.ppDiglot, 0, 0);
            tableLayoutPanelDiglotTab.Controls.Add(this.groupBoxDiglotLayout, 0, 4);
            tableLayoutPanelDiglotTab.Controls.Add(groupBoxDiglot, 0, 2);
            tableLayoutPanelDiglotTab.Controls.Add(uiPrimaryTableLayoutPanel, 2, 0);
            tableLayoutPanelDiglotTab.Dock = DockStyle.Fill;
            tableLayoutPanelDiglotTab.Location = new System.Drawing.Point(15, 3);
            tableLayoutPanelDiglotTab.Margin = new System.Windows.Forms.Padding(0);
            tableLayoutPanelDiglotTab.Name = "tableLayoutPanelDiglotTab";
            tableLayoutPanelDiglotTab.RowCount = 6;
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle(SizeType.Absolute, 39F));
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle(SizeType.Absolute, 6F));
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle(SizeType.Absolute, 126F));
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle(SizeType.Absolute, 16F));
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle(SizeType.Absolute, 282F));
            tableLayoutPanelDiglotTab.RowStyles.Add(new RowStyle());
            tableLayoutPanelDiglotTab.Size = new System.Drawing.Size(692, 576);
            tableLayoutPanelDiglotTab.TabIndex = 0;
            // 
            // ppDiglot
            // 
            this.ppDiglot.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppDiglot.AutoSize = true;
            this.ppDiglot.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglot.Location = new System.Drawing.Point(3, 17);
            this.ppDiglot.Name = "ppDiglot";
            this.ppDiglot.Size = new System.Drawing.Size(101, 19);
            this.ppDiglot.TabIndex = 0;
            this.ppDiglot.Text = "Typeset Diglot";
            this.ppDiglot.UseVisualStyleBackColor = true;
            this.ppDiglot.CheckedChanged += ppDiglot_CheckedChanged;

            //
            // groupBoxDiglotLayout
            //
            this.groupBoxDiglotLayout.Controls.Add(this.tableLayoutPanelDiglotLayout);
            this.groupBoxDiglotLayout.Dock = DockStyle.Fill;
            this.groupBoxDiglotLayout.Location = new System.Drawing.Point(0, 187);
            this.groupBoxDiglotLayout.Margin = new Padding(0);
            this.groupBoxDiglotLayout.Name = "groupBoxDiglotLayout";
            this.groupBoxDiglotLayout.Size = new System.Drawing.Size(341, 282);
            this.groupBoxDiglotLayout.TabIndex = 104;
            this.groupBoxDiglotLayout.TabStop = false;
            this.groupBoxDiglotLayout.Text = "Diglot Layout";
            // 
            // tableLayoutPanelDiglotLayout
            // 
            this.tableLayoutPanelDiglotLayout.ColumnCount = 2;
            this.tableLayoutPanelDiglotLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelDiglotLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppDiglotPgNumSource, 0, 8);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppDiglotColumnLayout, 0, 0);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotColumnLayout, 1, 0);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppDiglotSecondaryProjectColWidth, 0, 1);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotSecondaryProjectColWidth, 1, 1);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotAlignmentOptions, 1, 3);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppDiglotAlignmentOptions, 0, 3);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotFnFrameAtBottom, 1, 2);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotRespectVersification, 1, 4);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotMaintainRegistration, 1, 5);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppDiglotRunningHeaderSource, 0, 7);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotRunningHeaderSource, 1, 7);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppDiglotPgNumSource, 1, 8);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.linkLabelppSecondaryTextOffset, 0, 6);
            this.tableLayoutPanelDiglotLayout.Controls.Add(this.ppSecondaryTextOffset, 1, 6);
            this.tableLayoutPanelDiglotLayout.Dock = DockStyle.Fill;
            this.tableLayoutPanelDiglotLayout.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelDiglotLayout.Margin = new Padding(0);
            this.tableLayoutPanelDiglotLayout.Name = "tableLayoutPanelDiglotLayout";
            this.tableLayoutPanelDiglotLayout.RowCount = 10;
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 33F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelDiglotLayout.RowStyles.Add(new RowStyle());
            this.tableLayoutPanelDiglotLayout.Size = new System.Drawing.Size(335, 260);
            this.tableLayoutPanelDiglotLayout.TabIndex = 0;
            this.linkLabelppDiglotPgNumSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotPgNumSource.AutoSize = true;
            this.linkLabelppDiglotPgNumSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotPgNumSource.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotPgNumSource.Location = new System.Drawing.Point(85, 211);
            this.linkLabelppDiglotPgNumSource.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotPgNumSource.Name = "linkLabelppDiglotPgNumSource";
            this.linkLabelppDiglotPgNumSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotPgNumSource.Size = new System.Drawing.Size(82, 15);
            this.linkLabelppDiglotPgNumSource.TabIndex = 47;
            this.linkLabelppDiglotPgNumSource.Text = "Page # Source";
            this.linkLabelppDiglotPgNumSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // linkLabelppDiglotColumnLayout
            // 
            this.linkLabelppDiglotColumnLayout.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotColumnLayout.AutoSize = true;
            this.linkLabelppDiglotColumnLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotColumnLayout.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotColumnLayout.Location = new System.Drawing.Point(124, 14);
            this.linkLabelppDiglotColumnLayout.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotColumnLayout.Name = "linkLabelppDiglotColumnLayout";
            this.linkLabelppDiglotColumnLayout.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotColumnLayout.Size = new System.Drawing.Size(43, 15);
            this.linkLabelppDiglotColumnLayout.TabIndex = 33;
            this.linkLabelppDiglotColumnLayout.Text = "Layout";
            this.linkLabelppDiglotColumnLayout.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppDiglotColumnLayout
            // 
            this.ppDiglotColumnLayout.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotColumnLayout.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotColumnLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotColumnLayout.FormattingEnabled = true;
            this.ppDiglotColumnLayout.Location = new System.Drawing.Point(170, 10);
            this.ppDiglotColumnLayout.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotColumnLayout.Name = "ppDiglotColumnLayout";
            this.ppDiglotColumnLayout.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotColumnLayout.TabIndex = 34;
            // 
            // linkLabelppDiglotSecondaryProjectColWidth
            // 
            this.linkLabelppDiglotSecondaryProjectColWidth.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotSecondaryProjectColWidth.AutoSize = true;
            this.linkLabelppDiglotSecondaryProjectColWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotSecondaryProjectColWidth.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotSecondaryProjectColWidth.Location = new System.Drawing.Point(24, 45);
            this.linkLabelppDiglotSecondaryProjectColWidth.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotSecondaryProjectColWidth.Name = "linkLabelppDiglotSecondaryProjectColWidth";
            this.linkLabelppDiglotSecondaryProjectColWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotSecondaryProjectColWidth.Size = new System.Drawing.Size(143, 15);
            this.linkLabelppDiglotSecondaryProjectColWidth.TabIndex = 35;
            this.linkLabelppDiglotSecondaryProjectColWidth.Text = "Secondary Column Width";
            this.linkLabelppDiglotSecondaryProjectColWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppDiglotSecondaryProjectColWidth
            // 
            this.ppDiglotSecondaryProjectColWidth.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotSecondaryProjectColWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotSecondaryProjectColWidth.ForeColor = System.Drawing.Color.Gray;
            this.ppDiglotSecondaryProjectColWidth.Location = new System.Drawing.Point(170, 41);
            this.ppDiglotSecondaryProjectColWidth.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotSecondaryProjectColWidth.Name = "ppDiglotSecondaryProjectColWidth";
            this.ppDiglotSecondaryProjectColWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppDiglotSecondaryProjectColWidth.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotSecondaryProjectColWidth.TabIndex = 36;
            this.ppDiglotSecondaryProjectColWidth.Leave += new System.EventHandler(this.ppDiglotSecondaryProjectColWidth_Leave);
            this.ppDiglotSecondaryProjectColWidth.Validating += MeasurementTextBox_Validating;
            // 
            // ppDiglotAlignmentOptions
            // 
            this.ppDiglotAlignmentOptions.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotAlignmentOptions.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotAlignmentOptions.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotAlignmentOptions.FormattingEnabled = true;
            this.ppDiglotAlignmentOptions.Location = new System.Drawing.Point(170, 93);
            this.ppDiglotAlignmentOptions.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotAlignmentOptions.Name = "ppDiglotAlignmentOptions";
            this.ppDiglotAlignmentOptions.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotAlignmentOptions.TabIndex = 38;
            this.ppDiglotAlignmentOptions.SelectedIndexChanged += new System.EventHandler(this.ppDiglotAlignmentOptions_SelectedIndexChanged);
            // 
            // linkLabelppDiglotAlignmentOptions
            // 
            this.linkLabelppDiglotAlignmentOptions.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotAlignmentOptions.AutoSize = true;
            this.linkLabelppDiglotAlignmentOptions.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotAlignmentOptions.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotAlignmentOptions.Location = new System.Drawing.Point(132, 97);
            this.linkLabelppDiglotAlignmentOptions.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotAlignmentOptions.Name = "linkLabelppDiglotAlignmentOptions";
            this.linkLabelppDiglotAlignmentOptions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotAlignmentOptions.Size = new System.Drawing.Size(35, 15);
            this.linkLabelppDiglotAlignmentOptions.TabIndex = 39;
            this.linkLabelppDiglotAlignmentOptions.Text = "Align";
            this.linkLabelppDiglotAlignmentOptions.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppDiglotFnFrameAtBottom
            // 
            this.ppDiglotFnFrameAtBottom.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppDiglotFnFrameAtBottom.AutoSize = true;
            this.ppDiglotFnFrameAtBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotFnFrameAtBottom.Location = new System.Drawing.Point(170, 70);
            this.ppDiglotFnFrameAtBottom.Name = "ppDiglotFnFrameAtBottom";
            this.ppDiglotFnFrameAtBottom.Size = new System.Drawing.Size(135, 19);
            this.ppDiglotFnFrameAtBottom.TabIndex = 43;
            this.ppDiglotFnFrameAtBottom.Text = "Footnotes at Bottom";
            this.ppDiglotFnFrameAtBottom.UseVisualStyleBackColor = true;
            // 
            // ppDiglotRespectVersification
            // 
            this.ppDiglotRespectVersification.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppDiglotRespectVersification.AutoSize = true;
            this.ppDiglotRespectVersification.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotRespectVersification.Location = new System.Drawing.Point(170, 122);
            this.ppDiglotRespectVersification.Name = "ppDiglotRespectVersification";
            this.ppDiglotRespectVersification.Size = new System.Drawing.Size(112, 19);
            this.ppDiglotRespectVersification.TabIndex = 44;
            this.ppDiglotRespectVersification.Text = "Use Versification";
            this.ppDiglotRespectVersification.UseVisualStyleBackColor = true;
            // 
            // ppDiglotMaintainRegistration
            // 
            this.ppDiglotMaintainRegistration.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.ppDiglotMaintainRegistration.AutoSize = true;
            this.ppDiglotMaintainRegistration.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotMaintainRegistration.Location = new System.Drawing.Point(170, 146);
            this.ppDiglotMaintainRegistration.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
            this.ppDiglotMaintainRegistration.Name = "ppDiglotMaintainRegistration";
            this.ppDiglotMaintainRegistration.Size = new System.Drawing.Size(112, 19);
            this.ppDiglotMaintainRegistration.TabIndex = 44;
            this.ppDiglotMaintainRegistration.Text = "Maintain Registration";
            this.ppDiglotMaintainRegistration.UseVisualStyleBackColor = true;
            // 
            // linkLabelppDiglotRunningHeaderSource
            // 
            this.linkLabelppDiglotRunningHeaderSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotRunningHeaderSource.AutoSize = true;
            this.linkLabelppDiglotRunningHeaderSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotRunningHeaderSource.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotRunningHeaderSource.Location = new System.Drawing.Point(83, 180);
            this.linkLabelppDiglotRunningHeaderSource.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotRunningHeaderSource.Name = "linkLabelppDiglotRunningHeaderSource";
            this.linkLabelppDiglotRunningHeaderSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotRunningHeaderSource.Size = new System.Drawing.Size(84, 15);
            this.linkLabelppDiglotRunningHeaderSource.TabIndex = 45;
            this.linkLabelppDiglotRunningHeaderSource.Text = "Header Source";
            this.linkLabelppDiglotRunningHeaderSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppDiglotRunningHeaderSource
            // 
            this.ppDiglotRunningHeaderSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotRunningHeaderSource.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotRunningHeaderSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotRunningHeaderSource.FormattingEnabled = true;
            this.ppDiglotRunningHeaderSource.Location = new System.Drawing.Point(170, 200);
            this.ppDiglotRunningHeaderSource.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotRunningHeaderSource.Name = "ppDiglotRunningHeaderSource";
            this.ppDiglotRunningHeaderSource.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotRunningHeaderSource.TabIndex = 46;
            // 
            // ppDiglotPgNumSource
            // 
            this.ppDiglotPgNumSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotPgNumSource.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotPgNumSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotPgNumSource.FormattingEnabled = true;
            this.ppDiglotPgNumSource.Location = new System.Drawing.Point(170, 231);
            this.ppDiglotPgNumSource.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotPgNumSource.Name = "ppDiglotPgNumSource";
            this.ppDiglotPgNumSource.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotPgNumSource.TabIndex = 48;
            // 
            // linkLabelppSecondaryTextOffset
            // 
            this.linkLabelppSecondaryTextOffset.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppSecondaryTextOffset.AutoSize = true;
            this.linkLabelppSecondaryTextOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppSecondaryTextOffset.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppSecondaryTextOffset.Location = new System.Drawing.Point(46, 149);
            this.linkLabelppSecondaryTextOffset.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppSecondaryTextOffset.Name = "linkLabelppSecondaryTextOffset";
            this.linkLabelppSecondaryTextOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppSecondaryTextOffset.Size = new System.Drawing.Size(121, 15);
            this.linkLabelppSecondaryTextOffset.TabIndex = 49;
            this.linkLabelppSecondaryTextOffset.Text = "Secondary Text Offset";
            this.linkLabelppSecondaryTextOffset.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ppSecondaryTextOffset
            // 
            this.ppSecondaryTextOffset.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppSecondaryTextOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppSecondaryTextOffset.ForeColor = System.Drawing.Color.Gray;
            this.ppSecondaryTextOffset.Location = new System.Drawing.Point(170, 145);
            this.ppSecondaryTextOffset.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppSecondaryTextOffset.Name = "ppSecondaryTextOffset";
            this.ppSecondaryTextOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppSecondaryTextOffset.Size = new System.Drawing.Size(145, 23);
            this.ppSecondaryTextOffset.TabIndex = 50;
            this.ppSecondaryTextOffset.Validating += MeasurementTextBox_Validating;
            // 
            // groupBoxDiglot
            // 
            this.groupBoxDiglot.Controls.Add(this.tableLayoutPanelSecondaryProject);
            this.groupBoxDiglot.Dock = DockStyle.Fill;
            this.groupBoxDiglot.Location = new System.Drawing.Point(0, 45);
            this.groupBoxDiglot.Margin = new Padding(0);
            this.groupBoxDiglot.Name = "groupBoxDiglot";
            this.groupBoxDiglot.Size = new System.Drawing.Size(341, 126);
            this.groupBoxDiglot.TabIndex = 105;
            this.groupBoxDiglot.TabStop = false;
            // 
            // tableLayoutPanelSecondaryProject
            // 
            this.tableLayoutPanelSecondaryProject.ColumnCount = 2;
            this.tableLayoutPanelSecondaryProject.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelSecondaryProject.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelSecondaryProject.Controls.Add(this.ppDiglotSecondaryProject, 1, 0);
            this.tableLayoutPanelSecondaryProject.Controls.Add(this.linkLabelppDiglotSecondaryProject, 0, 0);
            this.tableLayoutPanelSecondaryProject.Controls.Add(this.ppDiglotSecondaryProjectJob, 1, 1);
            this.tableLayoutPanelSecondaryProject.Controls.Add(this.tableLayoutPanelSwitchButton, 0, 1);
            this.tableLayoutPanelSecondaryProject.Controls.Add(this.buttonCreateSecondaryTaggedText, 1, 2);
            this.tableLayoutPanelSecondaryProject.Dock = DockStyle.Fill;
            this.tableLayoutPanelSecondaryProject.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelSecondaryProject.Margin = new Padding(0);
            this.tableLayoutPanelSecondaryProject.Name = "tableLayoutPanelSecondaryProject";
            this.tableLayoutPanelSecondaryProject.RowCount = 4;
            this.tableLayoutPanelSecondaryProject.RowStyles.Add(new RowStyle(SizeType.Absolute, 27F));
            this.tableLayoutPanelSecondaryProject.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelSecondaryProject.RowStyles.Add(new RowStyle(SizeType.Absolute, 34F));
            this.tableLayoutPanelSecondaryProject.RowStyles.Add(new RowStyle());
            this.tableLayoutPanelSecondaryProject.Size = new System.Drawing.Size(335, 104);
            this.tableLayoutPanelSecondaryProject.TabIndex = 0;
            // ppDiglotSecondaryProject
            // 
            this.ppDiglotSecondaryProject.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotSecondaryProject.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotSecondaryProject.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotSecondaryProject.FormattingEnabled = true;
            this.ppDiglotSecondaryProject.Location = new System.Drawing.Point(170, 4);
            this.ppDiglotSecondaryProject.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotSecondaryProject.Name = "ppDiglotSecondaryProject";
            this.ppDiglotSecondaryProject.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotSecondaryProject.TabIndex = 101;
            this.ppDiglotSecondaryProject.SelectedIndexChanged += new System.EventHandler(this.ppDiglotSecondaryProject_SelectedIndexChanged);
            // 
            // linkLabelppDiglotSecondaryProject
            // 
            this.linkLabelppDiglotSecondaryProject.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotSecondaryProject.AutoSize = true;
            this.linkLabelppDiglotSecondaryProject.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotSecondaryProject.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotSecondaryProject.Location = new System.Drawing.Point(65, 8);
            this.linkLabelppDiglotSecondaryProject.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotSecondaryProject.Name = "linkLabelppDiglotSecondaryProject";
            this.linkLabelppDiglotSecondaryProject.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotSecondaryProject.Size = new System.Drawing.Size(102, 15);
            this.linkLabelppDiglotSecondaryProject.TabIndex = 14;
            this.linkLabelppDiglotSecondaryProject.Text = "Secondary Project";
            // 
            // ppDiglotSecondaryProjectJob
            // 
            this.ppDiglotSecondaryProjectJob.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ppDiglotSecondaryProjectJob.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ppDiglotSecondaryProjectJob.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppDiglotSecondaryProjectJob.FormattingEnabled = true;
            this.ppDiglotSecondaryProjectJob.Location = new System.Drawing.Point(170, 35);
            this.ppDiglotSecondaryProjectJob.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.ppDiglotSecondaryProjectJob.Name = "ppDiglotSecondaryProjectJob";
            this.ppDiglotSecondaryProjectJob.Size = new System.Drawing.Size(145, 23);
            this.ppDiglotSecondaryProjectJob.TabIndex = 103;
            this.ppDiglotSecondaryProjectJob.SelectedIndexChanged += new System.EventHandler(this.ppDiglotSecondaryProjectJob_SelectedIndexChanged);
            //
            // tableLayoutPanelSwitchButton
            //
            this.tableLayoutPanelSwitchButton.ColumnCount = 2;
            this.tableLayoutPanelSwitchButton.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelSwitchButton.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelSwitchButton.Controls.Add(this.buttonSwitchPrimarySecondary, 0, 0);
            this.tableLayoutPanelSwitchButton.Controls.Add(this.linkLabelppDiglotSecondaryProjectJob, 1, 0);
            this.tableLayoutPanelSwitchButton.Dock = DockStyle.Fill;
            this.tableLayoutPanelSwitchButton.Location = new System.Drawing.Point(0, 27);
            this.tableLayoutPanelSwitchButton.Margin = new Padding(0);
            this.tableLayoutPanelSwitchButton.Name = "tableLayoutPanelSwitchButton";
            this.tableLayoutPanelSwitchButton.RowCount = 1;
            this.tableLayoutPanelSwitchButton.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelSwitchButton.Size = new System.Drawing.Size(167, 31);
            this.tableLayoutPanelSwitchButton.TabIndex = 104;
            //
            // buttonSwitchPrimarySecondary
            //
            this.buttonSwitchPrimarySecondary.Anchor = AnchorStyles.Bottom;
            this.buttonSwitchPrimarySecondary.Location = new System.Drawing.Point(4, 8);
            this.buttonSwitchPrimarySecondary.Margin = new Padding(0);
            this.buttonSwitchPrimarySecondary.Name = "buttonSwitchPrimarySecondary";
            this.buttonSwitchPrimarySecondary.Size = new System.Drawing.Size(75, 23);
            this.buttonSwitchPrimarySecondary.TabIndex = 106;
            this.buttonSwitchPrimarySecondary.Text = "Switch";
            this.buttonSwitchPrimarySecondary.UseVisualStyleBackColor = true;
            this.buttonSwitchPrimarySecondary.Click += new System.EventHandler(this.buttonSwitchPrimarySecondary_Click);
            // 
            // linkLabelppDiglotSecondaryProjectJob
            // 
            this.linkLabelppDiglotSecondaryProjectJob.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.linkLabelppDiglotSecondaryProjectJob.AutoSize = true;
            this.linkLabelppDiglotSecondaryProjectJob.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppDiglotSecondaryProjectJob.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppDiglotSecondaryProjectJob.Location = new System.Drawing.Point(142, 12);
            this.linkLabelppDiglotSecondaryProjectJob.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.linkLabelppDiglotSecondaryProjectJob.Name = "linkLabelppDiglotSecondaryProjectJob";
            this.linkLabelppDiglotSecondaryProjectJob.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppDiglotSecondaryProjectJob.Size = new System.Drawing.Size(25, 15);
            this.linkLabelppDiglotSecondaryProjectJob.TabIndex = 102;
            this.linkLabelppDiglotSecondaryProjectJob.Text = "Job";
            this.linkLabelppDiglotSecondaryProjectJob.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // buttonCreateSecondaryTaggedText
            // 
            this.buttonCreateSecondaryTaggedText.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.buttonCreateSecondaryTaggedText.Location = new System.Drawing.Point(170, 65);
            this.buttonCreateSecondaryTaggedText.Margin = new System.Windows.Forms.Padding(3, 0, 20, 0);
            this.buttonCreateSecondaryTaggedText.Name = "buttonCreateSecondaryTaggedText";
            this.buttonCreateSecondaryTaggedText.Size = new System.Drawing.Size(145, 27);
            this.buttonCreateSecondaryTaggedText.TabIndex = 105;
            this.buttonCreateSecondaryTaggedText.Text = "Create Secondary Tagged Text";
            this.buttonCreateSecondaryTaggedText.UseVisualStyleBackColor = true;
            this.buttonCreateSecondaryTaggedText.Click += new System.EventHandler(this.buttonCreateSecondaryTaggedText_Click);
            // 
            // uiPrimaryTableLayoutPanel
            //
            this.uiPrimaryTableLayoutPanel.ColumnCount = 1;
            this.uiPrimaryTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.uiPrimaryTableLayoutPanel.Controls.Add(this.tableLayoutPanelPrimaryProject, 0, 0);
            this.uiPrimaryTableLayoutPanel.Controls.Add(this.tableLayoutPanelPrimaryLayout, 0, 1);
            this.uiPrimaryTableLayoutPanel.Dock = DockStyle.Fill;
            this.uiPrimaryTableLayoutPanel.Location = new System.Drawing.Point(351, 0);
            this.uiPrimaryTableLayoutPanel.Margin = new Padding(0);
            this.uiPrimaryTableLayoutPanel.Name = "uiPrimaryTableLayoutPanel";
            this.uiPrimaryTableLayoutPanel.RowCount = 3;
            this.tableLayoutPanelDiglotTab.SetRowSpan(this.uiPrimaryTableLayoutPanel, 6);
            this.uiPrimaryTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 204F));
            this.uiPrimaryTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 300F));
            this.uiPrimaryTableLayoutPanel.RowStyles.Add(new RowStyle());
            this.uiPrimaryTableLayoutPanel.Size = new System.Drawing.Size(341, 605);
            this.uiPrimaryTableLayoutPanel.TabIndex = 108;
            //
            // tableLayoutPanelPrimaryProject
            //
            this.tableLayoutPanelPrimaryProject.ColumnCount = 2;
            this.tableLayoutPanelPrimaryProject.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelPrimaryProject.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelPrimaryProject.Controls.Add(tableLayoutPanelReturnButton, 0, 1);
            this.tableLayoutPanelPrimaryProject.Controls.Add(labelPrimaryProject, 0, 0);
            this.tableLayoutPanelPrimaryProject.Controls.Add(textBoxPrimaryProject, 1, 0);
            this.tableLayoutPanelPrimaryProject.Controls.Add(textBoxPrimaryJob, 1, 1);
            this.tableLayoutPanelPrimaryProject.Dock = DockStyle.Fill;
            this.tableLayoutPanelPrimaryProject.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelPrimaryProject.Margin = new Padding(0);
            this.tableLayoutPanelPrimaryProject.Name = "tableLayoutPanelPrimaryProject";
            this.tableLayoutPanelPrimaryProject.RowCount = 3;
            this.tableLayoutPanelPrimaryProject.RowStyles.Add(new RowStyle(SizeType.Absolute, 91F));
            this.tableLayoutPanelPrimaryProject.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelPrimaryProject.RowStyles.Add(new RowStyle());
            this.tableLayoutPanelPrimaryProject.Size = new System.Drawing.Size(341, 204);
            this.tableLayoutPanelPrimaryProject.TabIndex = 106;
            //
            // tableLayoutPanelReturnButton
            //
            this.tableLayoutPanelReturnButton.ColumnCount = 2;
            this.tableLayoutPanelReturnButton.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelReturnButton.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelReturnButton.Controls.Add(this.labelPrimaryJob, 1, 0);
            this.tableLayoutPanelReturnButton.Controls.Add(this.buttonReturnToPrimary, 0, 0);
            this.tableLayoutPanelReturnButton.Dock = DockStyle.Fill;
            this.tableLayoutPanelReturnButton.Location = new System.Drawing.Point(0, 91);
            this.tableLayoutPanelReturnButton.Margin = new Padding(0);
            this.tableLayoutPanelReturnButton.Name = "tableLayoutPanelReturnButton";
            this.tableLayoutPanelReturnButton.RowCount = 1;
            this.tableLayoutPanelReturnButton.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelReturnButton.Size = new System.Drawing.Size(170, 31);
            this.tableLayoutPanelReturnButton.TabIndex = 105;
            //
            // labelPrimaryJob
            //
            this.labelPrimaryJob.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPrimaryJob.AutoSize = true;
            this.labelPrimaryJob.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPrimaryJob.Location = new System.Drawing.Point(101, 12);
            this.labelPrimaryJob.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPrimaryJob.Name = "labelPrimaryJob";
            this.labelPrimaryJob.Size = new System.Drawing.Size(69, 15);
            this.labelPrimaryJob.TabIndex = 0;
            this.labelPrimaryJob.Text = "Primary Job";
            //
            // buttonReturnToPrimary
            //
            this.buttonReturnToPrimary.Anchor = AnchorStyles.Bottom;
            this.buttonReturnToPrimary.Location = new System.Drawing.Point(5, 8);
            this.buttonReturnToPrimary.Margin = new Padding(0);
            this.buttonReturnToPrimary.Name = "buttonReturnToPrimary";
            this.buttonReturnToPrimary.Size = new System.Drawing.Size(75, 23);
            this.buttonReturnToPrimary.TabIndex = 106;
            this.buttonReturnToPrimary.Text = "Return";
            this.buttonReturnToPrimary.UseVisualStyleBackColor = true;
            this.buttonReturnToPrimary.Click += new System.EventHandler(this.buttonReturnToPrimary_Click);
            //
            // labelPrimaryProject
            //
            this.labelPrimaryProject.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPrimaryProject.AutoSize = true;
            this.labelPrimaryProject.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPrimaryProject.Location = new System.Drawing.Point(82, 72);
            this.labelPrimaryProject.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPrimaryProject.Name = "labelPrimaryProject";
            this.labelPrimaryProject.Size = new System.Drawing.Size(88, 15);
            this.labelPrimaryProject.TabIndex = 1;
            this.labelPrimaryProject.Text = "Primary Project";
            //
            // textBoxPrimaryProject
            //
            this.textBoxPrimaryProject.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryProject.Enabled = false;
            this.textBoxPrimaryProject.Location = new System.Drawing.Point(173, 68);
            this.textBoxPrimaryProject.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryProject.Name = "textBoxPrimaryProject";
            this.textBoxPrimaryProject.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryProject.TabIndex = 2;
            //
            // textBoxPrimaryJob
            //
            this.textBoxPrimaryJob.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryJob.Enabled = false;
            this.textBoxPrimaryJob.Location = new System.Drawing.Point(173, 99);
            this.textBoxPrimaryJob.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryJob.Name = "textBoxPrimaryJob";
            this.textBoxPrimaryJob.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryJob.TabIndex = 3;
            //
            // tableLayoutPanelPrimaryLayout
            //
            this.tableLayoutPanelPrimaryLayout.ColumnCount = 2;
            this.tableLayoutPanelPrimaryLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelPrimaryLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.labelPrimaryLayout, 0, 0);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.labelPrimaryColumnWidth, 0, 1);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.labelPageNumSource, 0, 7);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.labelPrimaryAlignment, 0, 3);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.checkBoxPrimaryFootnoteAtBottom, 1, 2);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.checkBoxPrimaryVersification, 1, 4);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.uiMaintainRegistrationCheckBox, 1, 5);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.labelHeaderSource, 0, 6);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.textBoxPrimaryLayout, 1, 0);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.textBoxPrimaryColumnWidth, 1, 1);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.textBoxPrimaryAlignment, 1, 3);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.textBoxPrimaryHeaderSource, 1, 6);
            this.tableLayoutPanelPrimaryLayout.Controls.Add(this.textBoxPrimaryPageNumSource, 1, 7);
            this.tableLayoutPanelPrimaryLayout.Dock = DockStyle.Fill;
            this.tableLayoutPanelPrimaryLayout.Location = new System.Drawing.Point(0, 204);
            this.tableLayoutPanelPrimaryLayout.Margin = new Padding(0);
            this.tableLayoutPanelPrimaryLayout.Name = "tableLayoutPanelPrimaryLayout";
            this.tableLayoutPanelPrimaryLayout.RowCount = 9;
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 35F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 28F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 24F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle(SizeType.Absolute, 31F));
            this.tableLayoutPanelPrimaryLayout.RowStyles.Add(new RowStyle());
            this.tableLayoutPanelPrimaryLayout.Size = new System.Drawing.Size(341, 300);
            this.tableLayoutPanelPrimaryLayout.TabIndex = 107;
            this.tableLayoutPanelPrimaryLayout.Visible = false;
            //
            // labelPrimaryLayout
            //
            this.labelPrimaryLayout.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPrimaryLayout.AutoSize = true;
            this.labelPrimaryLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPrimaryLayout.Location = new System.Drawing.Point(127, 16);
            this.labelPrimaryLayout.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPrimaryLayout.Name = "labelPrimaryLayout";
            this.labelPrimaryLayout.Size = new System.Drawing.Size(43, 15);
            this.labelPrimaryLayout.TabIndex = 0;
            this.labelPrimaryLayout.Text = "Layout";
            //
            // labelPrimaryColumnWidth
            //
            this.labelPrimaryColumnWidth.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPrimaryColumnWidth.AutoSize = true;
            this.labelPrimaryColumnWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPrimaryColumnWidth.Location = new System.Drawing.Point(27, 47);
            this.labelPrimaryColumnWidth.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPrimaryColumnWidth.Name = "labelPrimaryColumnWidth";
            this.labelPrimaryColumnWidth.Size = new System.Drawing.Size(143, 15);
            this.labelPrimaryColumnWidth.TabIndex = 1;
            this.labelPrimaryColumnWidth.Text = "Secondary Column Width";
            //
            // labelPageNumSource
            //
            this.labelPageNumSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPageNumSource.AutoSize = true;
            this.labelPageNumSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPageNumSource.Location = new System.Drawing.Point(88, 182);
            this.labelPageNumSource.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPageNumSource.Name = "labelPageNumSource";
            this.labelPageNumSource.Size = new System.Drawing.Size(82, 15);
            this.labelPageNumSource.TabIndex = 4;
            this.labelPageNumSource.Text = "Page # Source";
            //
            // labelPrimaryAlignment
            //
            this.labelPrimaryAlignment.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelPrimaryAlignment.AutoSize = true;
            this.labelPrimaryAlignment.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelPrimaryAlignment.Location = new System.Drawing.Point(135, 99);
            this.labelPrimaryAlignment.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelPrimaryAlignment.Name = "labelPrimaryAlignment";
            this.labelPrimaryAlignment.Size = new System.Drawing.Size(35, 15);
            this.labelPrimaryAlignment.TabIndex = 2;
            this.labelPrimaryAlignment.Text = "Align";
            //
            // checkBoxPrimaryFootnoteAtBottom
            //
            this.checkBoxPrimaryFootnoteAtBottom.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.checkBoxPrimaryFootnoteAtBottom.AutoSize = true;
            this.checkBoxPrimaryFootnoteAtBottom.Enabled = false;
            this.checkBoxPrimaryFootnoteAtBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.checkBoxPrimaryFootnoteAtBottom.Location = new System.Drawing.Point(173, 72);
            this.checkBoxPrimaryFootnoteAtBottom.Name = "checkBoxPrimaryFootnoteAtBottom";
            this.checkBoxPrimaryFootnoteAtBottom.Size = new System.Drawing.Size(135, 19);
            this.checkBoxPrimaryFootnoteAtBottom.TabIndex = 5;
            this.checkBoxPrimaryFootnoteAtBottom.Text = "Footnotes at Bottom";
            this.checkBoxPrimaryFootnoteAtBottom.UseVisualStyleBackColor = true;
            //
            // checkBoxPrimaryVersification
            //
            this.checkBoxPrimaryVersification.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.checkBoxPrimaryVersification.AutoSize = true;
            this.checkBoxPrimaryVersification.Enabled = false;
            this.checkBoxPrimaryVersification.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.checkBoxPrimaryVersification.Location = new System.Drawing.Point(173, 124);
            this.checkBoxPrimaryVersification.Name = "checkBoxPrimaryVersification";
            this.checkBoxPrimaryVersification.Size = new System.Drawing.Size(112, 19);
            this.checkBoxPrimaryVersification.TabIndex = 6;
            this.checkBoxPrimaryVersification.Text = "Use Versification";
            this.checkBoxPrimaryVersification.UseVisualStyleBackColor = true;
            //
            // uiMaintainRegistrationCheckBox
            //
            this.uiMaintainRegistrationCheckBox.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            this.uiMaintainRegistrationCheckBox.AutoSize = true;
            this.uiMaintainRegistrationCheckBox.Enabled = false;
            this.uiMaintainRegistrationCheckBox.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.uiMaintainRegistrationCheckBox.Location = new System.Drawing.Point(173, 148);
            this.uiMaintainRegistrationCheckBox.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
            this.uiMaintainRegistrationCheckBox.Name = "uiMaintainRegistrationCheckBox";
            this.uiMaintainRegistrationCheckBox.Size = new System.Drawing.Size(112, 19);
            this.uiMaintainRegistrationCheckBox.TabIndex = 6;
            this.uiMaintainRegistrationCheckBox.Text = "Maintain Registration";
            this.uiMaintainRegistrationCheckBox.UseVisualStyleBackColor = true;
            //
            // labelHeaderSource
            //
            this.labelHeaderSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.labelHeaderSource.AutoSize = true;
            this.labelHeaderSource.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.labelHeaderSource.Location = new System.Drawing.Point(86, 151);
            this.labelHeaderSource.Margin = new System.Windows.Forms.Padding(0, 3, 0, 4);
            this.labelHeaderSource.Name = "labelHeaderSource";
            this.labelHeaderSource.Size = new System.Drawing.Size(84, 15);
            this.labelHeaderSource.TabIndex = 3;
            this.labelHeaderSource.Text = "Header Source";
            //
            // textBoxPrimaryLayout
            //
            this.textBoxPrimaryLayout.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryLayout.Enabled = false;
            this.textBoxPrimaryLayout.Location = new System.Drawing.Point(173, 12);
            this.textBoxPrimaryLayout.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryLayout.Name = "textBoxPrimaryLayout";
            this.textBoxPrimaryLayout.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryLayout.TabIndex = 7;
            //
            // textBoxPrimaryColumnWidth
            //
            this.textBoxPrimaryColumnWidth.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryColumnWidth.Enabled = false;
            this.textBoxPrimaryColumnWidth.Location = new System.Drawing.Point(173, 43);
            this.textBoxPrimaryColumnWidth.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryColumnWidth.Name = "textBoxPrimaryColumnWidth";
            this.textBoxPrimaryColumnWidth.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryColumnWidth.TabIndex = 8;
            //
            // textBoxPrimaryAlignment
            //
            this.textBoxPrimaryAlignment.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryAlignment.Enabled = false;
            this.textBoxPrimaryAlignment.Location = new System.Drawing.Point(173, 95);
            this.textBoxPrimaryAlignment.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryAlignment.Name = "textBoxPrimaryAlignment";
            this.textBoxPrimaryAlignment.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryAlignment.TabIndex = 9;
            //
            // textBoxPrimaryHeaderSource
            //
            this.textBoxPrimaryHeaderSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryHeaderSource.Enabled = false;
            this.textBoxPrimaryHeaderSource.Location = new System.Drawing.Point(173, 147);
            this.textBoxPrimaryHeaderSource.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryHeaderSource.Name = "textBoxPrimaryHeaderSource";
            this.textBoxPrimaryHeaderSource.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryHeaderSource.TabIndex = 10;
            //
            // textBoxPrimaryPageNumSource
            //
            this.textBoxPrimaryPageNumSource.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.textBoxPrimaryPageNumSource.Enabled = false;
            this.textBoxPrimaryPageNumSource.Location = new System.Drawing.Point(173, 178);
        }
    }
}
