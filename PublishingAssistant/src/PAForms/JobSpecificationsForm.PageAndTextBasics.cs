/*
 * Sets fonts, positions, anchors and grid cells for the form's page-margin and text controls, and
 * wires handlers that validate measurement boxes and update margins when fields lose focus.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO.Compression;
using System.Runtime.Remoting;
using System.Windows.Forms;
using Newtonsoft.Json;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.ProjectSettingsAccess;
using PtxUtils;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
    #region UI Components
    public partial class JobSpecificationsForm
    {
        /// <summary>
        /// Only sets properties on control fields, so every field must already be created before
        /// this runs.
        /// </summary>
        private void InitializeComponentPart3()
        {
            this.labelPageColumns.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPageColumns.Location = new System.Drawing.Point(3, 90);
            this.labelPageColumns.Name = "labelPageColumns";
            this.labelPageColumns.Size = new System.Drawing.Size(54, 15);
            this.labelPageColumns.TabIndex = 62;
            this.labelPageColumns.Text = "Columns";
            // 
            // labelPageMargins
            // 
            this.labelPageMargins.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelPageMargins.AutoSize = true;
            this.tableLayoutPanelPage.SetColumnSpan(this.labelPageMargins, 2);
            this.labelPageMargins.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPageMargins.Location = new System.Drawing.Point(3, 300);
            this.labelPageMargins.Name = "labelPageMargins";
            this.labelPageMargins.Size = new System.Drawing.Size(51, 15);
            this.labelPageMargins.TabIndex = 63;
            this.labelPageMargins.Text = "Margins";
            // 
            // linkLabelppMarginOutside
            // 
            this.linkLabelppMarginOutside.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppMarginOutside.AutoSize = true;
            this.linkLabelppMarginOutside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppMarginOutside.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppMarginOutside.Location = new System.Drawing.Point(66, 468);
            this.linkLabelppMarginOutside.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppMarginOutside.Name = "linkLabelppMarginOutside";
            this.linkLabelppMarginOutside.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppMarginOutside.Size = new System.Drawing.Size(48, 15);
            this.linkLabelppMarginOutside.TabIndex = 57;
            this.linkLabelppMarginOutside.Text = "Outside";
            // 
            // ppMarginOutside
            // 
            this.ppMarginOutside.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppMarginOutside.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppMarginOutside.ForeColor = System.Drawing.Color.Gray;
            this.ppMarginOutside.Location = new System.Drawing.Point(120, 464);
            this.ppMarginOutside.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppMarginOutside.Name = "ppMarginOutside";
            this.ppMarginOutside.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppMarginOutside.Size = new System.Drawing.Size(90, 23);
            this.ppMarginOutside.TabIndex = 56;
            this.ppMarginOutside.Leave += new System.EventHandler(this.ppDiglotSecondaryProjectColWidth_Leave);
            this.ppMarginOutside.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppMarginInside
            // 
            this.ppMarginInside.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppMarginInside.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppMarginInside.ForeColor = System.Drawing.Color.Gray;
            this.ppMarginInside.Location = new System.Drawing.Point(120, 429);
            this.ppMarginInside.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppMarginInside.Name = "ppMarginInside";
            this.ppMarginInside.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppMarginInside.Size = new System.Drawing.Size(90, 23);
            this.ppMarginInside.TabIndex = 55;
            this.ppMarginInside.Leave += new System.EventHandler(this.ppDiglotSecondaryProjectColWidth_Leave);
            this.ppMarginInside.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // tableLayoutPanelMarginBottom
            // 
            this.tableLayoutPanelMarginBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelMarginBottom.ColumnCount = 2;
            this.tableLayoutPanelMarginBottom.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelMarginBottom.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelMarginBottom.Controls.Add(this.checkBoxAdjustBottomMargin, 1, 0);
            this.tableLayoutPanelMarginBottom.Controls.Add(this.ppMarginBottom, 0, 0);
            this.tableLayoutPanelMarginBottom.Location = new System.Drawing.Point(117, 385);
            this.tableLayoutPanelMarginBottom.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelMarginBottom.Name = "tableLayoutPanelMarginBottom";
            this.tableLayoutPanelMarginBottom.RowCount = 1;
            this.tableLayoutPanelMarginBottom.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelMarginBottom.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelMarginBottom.Size = new System.Drawing.Size(113, 35);
            this.tableLayoutPanelMarginBottom.TabIndex = 62;
            // 
            // checkBoxAdjustBottomMargin
            // 
            this.checkBoxAdjustBottomMargin.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxAdjustBottomMargin.AutoSize = true;
            this.checkBoxAdjustBottomMargin.Location = new System.Drawing.Point(96, 18);
            this.checkBoxAdjustBottomMargin.Name = "checkBoxAdjustBottomMargin";
            this.checkBoxAdjustBottomMargin.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.checkBoxAdjustBottomMargin.Size = new System.Drawing.Size(14, 14);
            this.checkBoxAdjustBottomMargin.TabIndex = 55;
            this.checkBoxAdjustBottomMargin.UseVisualStyleBackColor = true;
            this.checkBoxAdjustBottomMargin.CheckedChanged += new System.EventHandler(this.checkBoxAdjustBottomMargin_CheckedChanged);
            // 
            // ppMarginBottom
            // 
            this.ppMarginBottom.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppMarginBottom.ForeColor = System.Drawing.Color.Gray;
            this.ppMarginBottom.Location = new System.Drawing.Point(3, 9);
            this.ppMarginBottom.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.ppMarginBottom.Name = "ppMarginBottom";
            this.ppMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppMarginBottom.Size = new System.Drawing.Size(90, 23);
            this.ppMarginBottom.TabIndex = 54;
            this.ppMarginBottom.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // tableLayoutPanelMarginTop
            // 
            this.tableLayoutPanelMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelMarginTop.ColumnCount = 2;
            this.tableLayoutPanelMarginTop.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelMarginTop.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelMarginTop.Controls.Add(this.checkBoxAdjustTopMargin, 1, 0);
            this.tableLayoutPanelMarginTop.Controls.Add(this.ppMarginTop, 0, 0);
            this.tableLayoutPanelMarginTop.Location = new System.Drawing.Point(117, 350);
            this.tableLayoutPanelMarginTop.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelMarginTop.Name = "tableLayoutPanelMarginTop";
            this.tableLayoutPanelMarginTop.RowCount = 1;
            this.tableLayoutPanelMarginTop.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelMarginTop.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelMarginTop.Size = new System.Drawing.Size(113, 35);
            this.tableLayoutPanelMarginTop.TabIndex = 64;
            // 
            // checkBoxAdjustTopMargin
            // 
            this.checkBoxAdjustTopMargin.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxAdjustTopMargin.AutoSize = true;
            this.checkBoxAdjustTopMargin.Location = new System.Drawing.Point(96, 18);
            this.checkBoxAdjustTopMargin.Name = "checkBoxAdjustTopMargin";
            this.checkBoxAdjustTopMargin.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.checkBoxAdjustTopMargin.Size = new System.Drawing.Size(14, 14);
            this.checkBoxAdjustTopMargin.TabIndex = 53;
            this.checkBoxAdjustTopMargin.UseVisualStyleBackColor = true;
            this.checkBoxAdjustTopMargin.CheckedChanged += new System.EventHandler(this.checkBoxAdjustTopMargin_CheckedChanged);
            // 
            // ppMarginTop
            // 
            this.ppMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppMarginTop.ForeColor = System.Drawing.Color.Gray;
            this.ppMarginTop.Location = new System.Drawing.Point(3, 9);
            this.ppMarginTop.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.ppMarginTop.Name = "ppMarginTop";
            this.ppMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppMarginTop.Size = new System.Drawing.Size(90, 23);
            this.ppMarginTop.TabIndex = 52;
            this.ppMarginTop.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppMarginInside
            // 
            this.linkLabelppMarginInside.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppMarginInside.AutoSize = true;
            this.linkLabelppMarginInside.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppMarginInside.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppMarginInside.Location = new System.Drawing.Point(76, 433);
            this.linkLabelppMarginInside.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppMarginInside.Name = "linkLabelppMarginInside";
            this.linkLabelppMarginInside.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppMarginInside.Size = new System.Drawing.Size(38, 15);
            this.linkLabelppMarginInside.TabIndex = 53;
            this.linkLabelppMarginInside.Text = "Inside";
            // 
            // linkLabelppMarginTop
            // 
            this.linkLabelppMarginTop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppMarginTop.AutoSize = true;
            this.linkLabelppMarginTop.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppMarginTop.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppMarginTop.Location = new System.Drawing.Point(88, 363);
            this.linkLabelppMarginTop.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppMarginTop.Name = "linkLabelppMarginTop";
            this.linkLabelppMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppMarginTop.Size = new System.Drawing.Size(26, 15);
            this.linkLabelppMarginTop.TabIndex = 24;
            this.linkLabelppMarginTop.Text = "Top";
            // 
            // linkLabelppMarginBottom
            // 
            this.linkLabelppMarginBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppMarginBottom.AutoSize = true;
            this.linkLabelppMarginBottom.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppMarginBottom.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppMarginBottom.Location = new System.Drawing.Point(67, 398);
            this.linkLabelppMarginBottom.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppMarginBottom.Name = "linkLabelppMarginBottom";
            this.linkLabelppMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppMarginBottom.Size = new System.Drawing.Size(47, 15);
            this.linkLabelppMarginBottom.TabIndex = 25;
            this.linkLabelppMarginBottom.Text = "Bottom";
            // 
            // buttonEditPageLayout
            // 
            this.buttonEditPageLayout.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelPage.SetColumnSpan(this.buttonEditPageLayout, 2);
            this.buttonEditPageLayout.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonEditPageLayout.Location = new System.Drawing.Point(3, 499);
            this.buttonEditPageLayout.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.buttonEditPageLayout.Name = "buttonEditPageLayout";
            this.buttonEditPageLayout.Size = new System.Drawing.Size(207, 23);
            this.buttonEditPageLayout.TabIndex = 98;
            this.buttonEditPageLayout.Text = "Edit Page Layout...";
            this.buttonEditPageLayout.UseVisualStyleBackColor = true;
            this.buttonEditPageLayout.Click += new System.EventHandler(this.ButtonEditSbLayout_Click);
            // 
            // groupBoxTextBasics
            // 
            this.groupBoxTextBasics.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxTextBasics.Controls.Add(this.tableLayoutPanelText);
            this.groupBoxTextBasics.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxTextBasics.Location = new System.Drawing.Point(255, 3);
            this.groupBoxTextBasics.Name = "groupBoxTextBasics";
            this.groupBoxTextBasics.Size = new System.Drawing.Size(559, 391);
            this.groupBoxTextBasics.TabIndex = 81;
            this.groupBoxTextBasics.TabStop = false;
            this.groupBoxTextBasics.Text = "Text";
            // 
            // tableLayoutPanelText
            // 
            this.tableLayoutPanelText.ColumnCount = 5;
            this.tableLayoutPanelText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanelText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.85714F));
            this.tableLayoutPanelText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.57142F));
            this.tableLayoutPanelText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572F));
            this.tableLayoutPanelText.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572F));
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppRunningHeaderSpaceBelow, 2, 3);
            this.tableLayoutPanelText.Controls.Add(this.ppFontName, 1, 4);
            this.tableLayoutPanelText.Controls.Add(this.ppFontRunningHeaderName, 1, 2);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelHeader, 0, 2);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelFont, 1, 1);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelSize, 3, 1);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelLeading, 4, 1);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelBody, 0, 4);
            this.tableLayoutPanelText.Controls.Add(this.ppFontRunningHeaderSize, 3, 2);
            this.tableLayoutPanelText.Controls.Add(this.ppFontSize, 3, 4);
            this.tableLayoutPanelText.Controls.Add(this.ppSpacingInterlineHeader, 4, 2);
            this.tableLayoutPanelText.Controls.Add(this.ppMinSpaceBetweenBodyAndNotes, 4, 5);
            this.tableLayoutPanelText.Controls.Add(this.tableLayoutPanelSpaceBelow, 4, 3);
            this.tableLayoutPanelText.Controls.Add(this.tableLayoutPanelBodyLeading, 4, 4);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelStyle, 2, 1);
            this.tableLayoutPanelText.Controls.Add(this.ppFontRunningHeaderStyle, 2, 2);
            this.tableLayoutPanelText.Controls.Add(this.ppFontStyle, 2, 4);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppChineseJapaneseLayout, 2, 0);
            this.tableLayoutPanelText.Controls.Add(this.ppChineseJapaneseLayout, 3, 0);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppHasFooter, 0, 14);
            this.tableLayoutPanelText.Controls.Add(this.ppHasFooter, 1, 14);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppLineAki, 2, 6);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppMinSpaceBetweenBodyAndNotes, 1, 5);
            this.tableLayoutPanelText.Controls.Add(this.ppLineAki, 4, 6);
            this.tableLayoutPanelText.Controls.Add(this.ppCharacterAki, 4, 7);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppGridLines, 3, 8);
            this.tableLayoutPanelText.Controls.Add(this.ppGridLines, 4, 8);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppGridCharacters, 1, 8);
            this.tableLayoutPanelText.Controls.Add(this.ppGridCharacters, 2, 8);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppCharacterAki, 1, 7);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelNotes, 0, 9);
            this.tableLayoutPanelText.Controls.Add(this.ppFontNoteName, 1, 9);
            this.tableLayoutPanelText.Controls.Add(this.ppFontNoteStyle, 2, 9);
            this.tableLayoutPanelText.Controls.Add(this.ppFontSizeNotes, 3, 9);
            this.tableLayoutPanelText.Controls.Add(this.ppSpacingInterlineNotes, 4, 9);
            this.tableLayoutPanelText.Controls.Add(this.ppDescenderPadding, 4, 10);
            this.tableLayoutPanelText.Controls.Add(this.ppNoteFrameBottomOffset, 4, 11);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppDescenderPadding, 2, 10);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppNoteFrameBottomOffset, 2, 11);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppLineAkiNotes, 2, 12);
            this.tableLayoutPanelText.Controls.Add(this.ppLineAkiNotes, 4, 12);
            this.tableLayoutPanelText.Controls.Add(this.linkLabelppCharacterAkiNotes, 1, 13);
            this.tableLayoutPanelText.Controls.Add(this.ppCharacterAkiNotes, 4, 13);
            this.tableLayoutPanelText.Controls.Add(this.uiHeaderLocationFlowLayoutPanel, 1, 3);
            this.tableLayoutPanelText.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelText.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelText.Name = "tableLayoutPanelText";
            this.tableLayoutPanelText.RowCount = 16;
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelText.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelText.Size = new System.Drawing.Size(553, 369);
            this.tableLayoutPanelText.TabIndex = 2;
            // 
            // linkLabelppRunningHeaderSpaceBelow
            // 
            this.linkLabelppRunningHeaderSpaceBelow.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppRunningHeaderSpaceBelow.AutoSize = true;
            this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppRunningHeaderSpaceBelow, 2);
            this.linkLabelppRunningHeaderSpaceBelow.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppRunningHeaderSpaceBelow.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppRunningHeaderSpaceBelow.Location = new System.Drawing.Point(297, 82);
            this.linkLabelppRunningHeaderSpaceBelow.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppRunningHeaderSpaceBelow.Name = "linkLabelppRunningHeaderSpaceBelow";
            this.linkLabelppRunningHeaderSpaceBelow.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppRunningHeaderSpaceBelow.Size = new System.Drawing.Size(180, 15);
            this.linkLabelppRunningHeaderSpaceBelow.TabIndex = 80;
            this.linkLabelppRunningHeaderSpaceBelow.Text = "Space Between Header and Body";
            // 
            // ppFontName
            // 
            this.ppFontName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.ppFontName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontName.FormattingEnabled = true;
            this.ppFontName.IntegralHeight = false;
            this.ppFontName.Location = new System.Drawing.Point(54, 107);
            this.ppFontName.MaxDropDownItems = 20;
            this.ppFontName.Name = "ppFontName";
            this.ppFontName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontName.Size = new System.Drawing.Size(209, 23);
            this.ppFontName.TabIndex = 63;
            this.ppFontName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
            this.ppFontName.SelectedIndexChanged += new System.EventHandler(this.ppFontName_SelectedIndexChanged);
            // 
            // ppFontRunningHeaderName
            // 
            this.ppFontRunningHeaderName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontRunningHeaderName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontRunningHeaderName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.ppFontRunningHeaderName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontRunningHeaderName.FormattingEnabled = true;
            this.ppFontRunningHeaderName.IntegralHeight = false;
            this.ppFontRunningHeaderName.Location = new System.Drawing.Point(54, 55);
            this.ppFontRunningHeaderName.MaxDropDownItems = 20;
            this.ppFontRunningHeaderName.Name = "ppFontRunningHeaderName";
            this.ppFontRunningHeaderName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontRunningHeaderName.Size = new System.Drawing.Size(209, 23);
            this.ppFontRunningHeaderName.TabIndex = 62;
            this.ppFontRunningHeaderName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
            // 
            // linkLabelHeader
            // 
            this.linkLabelHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelHeader.AutoSize = true;
            this.linkLabelHeader.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelHeader.ForeColor = System.Drawing.Color.Black;
            this.linkLabelHeader.Location = new System.Drawing.Point(3, 56);
            this.linkLabelHeader.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelHeader.Name = "linkLabelHeader";
            this.linkLabelHeader.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelHeader.Size = new System.Drawing.Size(45, 15);
            this.linkLabelHeader.TabIndex = 25;
            this.linkLabelHeader.Text = "Header";
            // 
            // linkLabelFont
            // 
            this.linkLabelFont.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.linkLabelFont.AutoSize = true;
            this.linkLabelFont.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelFont.ForeColor = System.Drawing.Color.Black;
            this.linkLabelFont.Location = new System.Drawing.Point(124, 37);
            this.linkLabelFont.Name = "linkLabelFont";
            this.linkLabelFont.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelFont.Size = new System.Drawing.Size(69, 15);
            this.linkLabelFont.TabIndex = 21;
            this.linkLabelFont.Text = "Font Family";
            // 
            // linkLabelSize
            // 
            this.linkLabelSize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelSize.AutoSize = true;
            this.linkLabelSize.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelSize.ForeColor = System.Drawing.Color.Black;
            this.linkLabelSize.Location = new System.Drawing.Point(421, 37);
            this.linkLabelSize.Margin = new System.Windows.Forms.Padding(12, 0, 3, 0);
            this.linkLabelSize.Name = "linkLabelSize";
            this.linkLabelSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelSize.Size = new System.Drawing.Size(27, 15);
            this.linkLabelSize.TabIndex = 22;
            this.linkLabelSize.Text = "Size";
            // 
            // linkLabelLeading
            // 
            this.linkLabelLeading.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelLeading.AutoSize = true;
            this.linkLabelLeading.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelLeading.ForeColor = System.Drawing.Color.Black;
            this.linkLabelLeading.Location = new System.Drawing.Point(483, 37);
            this.linkLabelLeading.Name = "linkLabelLeading";
            this.linkLabelLeading.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelLeading.Size = new System.Drawing.Size(49, 15);
            this.linkLabelLeading.TabIndex = 23;
            this.linkLabelLeading.Text = "Spacing";
            // 
            // linkLabelBody
            // 
            this.linkLabelBody.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelBody.AutoSize = true;
            this.linkLabelBody.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelBody.ForeColor = System.Drawing.Color.Black;
            this.linkLabelBody.Location = new System.Drawing.Point(14, 108);
            this.linkLabelBody.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelBody.Name = "linkLabelBody";
            this.linkLabelBody.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelBody.Size = new System.Drawing.Size(34, 15);
            this.linkLabelBody.TabIndex = 24;
            this.linkLabelBody.Text = "Body";
            // 
            // ppFontRunningHeaderSize
            // 
            this.ppFontRunningHeaderSize.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontRunningHeaderSize.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontRunningHeaderSize.ForeColor = System.Drawing.Color.Gray;
            this.ppFontRunningHeaderSize.Location = new System.Drawing.Point(412, 55);
            this.ppFontRunningHeaderSize.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppFontRunningHeaderSize.Name = "ppFontRunningHeaderSize";
            this.ppFontRunningHeaderSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontRunningHeaderSize.Size = new System.Drawing.Size(48, 23);
            this.ppFontRunningHeaderSize.TabIndex = 65;
            this.ppFontRunningHeaderSize.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppFontRunningHeaderSize.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppFontSize
            // 
            this.ppFontSize.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontSize.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontSize.ForeColor = System.Drawing.Color.Gray;
            this.ppFontSize.Location = new System.Drawing.Point(412, 107);
            this.ppFontSize.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppFontSize.Name = "ppFontSize";
            this.ppFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontSize.Size = new System.Drawing.Size(48, 23);
            this.ppFontSize.TabIndex = 66;
            this.ppFontSize.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppFontSize.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppSpacingInterlineHeader
            // 
            this.ppSpacingInterlineHeader.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppSpacingInterlineHeader.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppSpacingInterlineHeader.ForeColor = System.Drawing.Color.Gray;
            this.ppSpacingInterlineHeader.Location = new System.Drawing.Point(483, 55);
            this.ppSpacingInterlineHeader.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppSpacingInterlineHeader.Name = "ppSpacingInterlineHeader";
            this.ppSpacingInterlineHeader.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppSpacingInterlineHeader.Size = new System.Drawing.Size(50, 23);
            this.ppSpacingInterlineHeader.TabIndex = 68;
            this.ppSpacingInterlineHeader.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppSpacingInterlineHeader.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppMinSpaceBetweenBodyAndNotes
            // 
            this.ppMinSpaceBetweenBodyAndNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppMinSpaceBetweenBodyAndNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppMinSpaceBetweenBodyAndNotes.ForeColor = System.Drawing.Color.Gray;
            this.ppMinSpaceBetweenBodyAndNotes.Location = new System.Drawing.Point(483, 133);
            this.ppMinSpaceBetweenBodyAndNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppMinSpaceBetweenBodyAndNotes.Name = "ppMinSpaceBetweenBodyAndNotes";
            this.ppMinSpaceBetweenBodyAndNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppMinSpaceBetweenBodyAndNotes.Size = new System.Drawing.Size(50, 23);
            this.ppMinSpaceBetweenBodyAndNotes.TabIndex = 72;
            this.ppMinSpaceBetweenBodyAndNotes.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // tableLayoutPanelSpaceBelow
            // 
            this.tableLayoutPanelSpaceBelow.ColumnCount = 2;
            this.tableLayoutPanelSpaceBelow.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelSpaceBelow.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelSpaceBelow.Controls.Add(this.ppRunningHeaderSpaceBelow, 0, 0);
            this.tableLayoutPanelSpaceBelow.Controls.Add(this.checkBoxAdjustSpaceBetween, 1, 0);
            this.tableLayoutPanelSpaceBelow.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelSpaceBelow.Location = new System.Drawing.Point(480, 78);
            this.tableLayoutPanelSpaceBelow.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelSpaceBelow.Name = "tableLayoutPanelSpaceBelow";
            this.tableLayoutPanelSpaceBelow.RowCount = 1;
            this.tableLayoutPanelSpaceBelow.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelSpaceBelow.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelSpaceBelow.Size = new System.Drawing.Size(73, 26);
            this.tableLayoutPanelSpaceBelow.TabIndex = 95;
            // 
            // ppRunningHeaderSpaceBelow
            // 
            this.ppRunningHeaderSpaceBelow.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppRunningHeaderSpaceBelow.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppRunningHeaderSpaceBelow.ForeColor = System.Drawing.Color.Gray;
            this.ppRunningHeaderSpaceBelow.Location = new System.Drawing.Point(3, 3);
            this.ppRunningHeaderSpaceBelow.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.ppRunningHeaderSpaceBelow.Name = "ppRunningHeaderSpaceBelow";
            this.ppRunningHeaderSpaceBelow.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppRunningHeaderSpaceBelow.Size = new System.Drawing.Size(50, 23);
            this.ppRunningHeaderSpaceBelow.TabIndex = 81;
            this.ppRunningHeaderSpaceBelow.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppRunningHeaderSpaceBelow.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // checkBoxAdjustSpaceBetween
            // 
            this.checkBoxAdjustSpaceBetween.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxAdjustSpaceBetween.AutoSize = true;
            this.checkBoxAdjustSpaceBetween.Location = new System.Drawing.Point(56, 9);
            this.checkBoxAdjustSpaceBetween.Name = "checkBoxAdjustSpaceBetween";
            this.checkBoxAdjustSpaceBetween.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.checkBoxAdjustSpaceBetween.Size = new System.Drawing.Size(14, 14);
            this.checkBoxAdjustSpaceBetween.TabIndex = 82;
            this.checkBoxAdjustSpaceBetween.UseVisualStyleBackColor = true;
            this.checkBoxAdjustSpaceBetween.CheckedChanged += new System.EventHandler(this.checkBoxAdjustSpaceBetween_CheckedChanged);
            // 
            // tableLayoutPanelBodyLeading
            // 
            this.tableLayoutPanelBodyLeading.ColumnCount = 2;
            this.tableLayoutPanelBodyLeading.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelBodyLeading.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelBodyLeading.Controls.Add(this.ppSpacingInterline, 0, 0);
            this.tableLayoutPanelBodyLeading.Controls.Add(this.checkBoxAdjustBodyLeading, 1, 0);
            this.tableLayoutPanelBodyLeading.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelBodyLeading.Location = new System.Drawing.Point(480, 104);
            this.tableLayoutPanelBodyLeading.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelBodyLeading.Name = "tableLayoutPanelBodyLeading";
            this.tableLayoutPanelBodyLeading.RowCount = 1;
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelBodyLeading.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanelBodyLeading.Size = new System.Drawing.Size(73, 26);
            this.tableLayoutPanelBodyLeading.TabIndex = 96;
            // 
            // ppSpacingInterline
            // 
            this.ppSpacingInterline.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppSpacingInterline.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppSpacingInterline.ForeColor = System.Drawing.Color.Gray;
            this.ppSpacingInterline.Location = new System.Drawing.Point(3, 3);
            this.ppSpacingInterline.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.ppSpacingInterline.Name = "ppSpacingInterline";
            this.ppSpacingInterline.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppSpacingInterline.Size = new System.Drawing.Size(50, 23);
            this.ppSpacingInterline.TabIndex = 69;
            this.ppSpacingInterline.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppSpacingInterline.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // checkBoxAdjustBodyLeading
            // 
            this.checkBoxAdjustBodyLeading.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxAdjustBodyLeading.AutoSize = true;
            this.checkBoxAdjustBodyLeading.Location = new System.Drawing.Point(56, 9);
            this.checkBoxAdjustBodyLeading.Name = "checkBoxAdjustBodyLeading";
            this.checkBoxAdjustBodyLeading.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.checkBoxAdjustBodyLeading.Size = new System.Drawing.Size(14, 14);
            this.checkBoxAdjustBodyLeading.TabIndex = 70;
            this.checkBoxAdjustBodyLeading.UseVisualStyleBackColor = true;
            this.checkBoxAdjustBodyLeading.CheckedChanged += new System.EventHandler(this.checkBoxAdjustBodyLeading_CheckedChanged);
            // 
            // linkLabelStyle
            // 
            this.linkLabelStyle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.linkLabelStyle.AutoSize = true;
            this.linkLabelStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelStyle.ForeColor = System.Drawing.Color.Black;
            this.linkLabelStyle.Location = new System.Drawing.Point(308, 37);
            this.linkLabelStyle.Name = "linkLabelStyle";
            this.linkLabelStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelStyle.Size = new System.Drawing.Size(59, 15);
            this.linkLabelStyle.TabIndex = 101;
            this.linkLabelStyle.Text = "Font Style";
            // 
            // ppFontRunningHeaderStyle
            // 
            this.ppFontRunningHeaderStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontRunningHeaderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontRunningHeaderStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontRunningHeaderStyle.FormattingEnabled = true;
            this.ppFontRunningHeaderStyle.Location = new System.Drawing.Point(269, 55);
            this.ppFontRunningHeaderStyle.Name = "ppFontRunningHeaderStyle";
            this.ppFontRunningHeaderStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontRunningHeaderStyle.Size = new System.Drawing.Size(137, 23);
            this.ppFontRunningHeaderStyle.TabIndex = 102;
            // 
            // ppFontStyle
            // 
            this.ppFontStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontStyle.FormattingEnabled = true;
            this.ppFontStyle.Location = new System.Drawing.Point(269, 107);
            this.ppFontStyle.Name = "ppFontStyle";
            this.ppFontStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontStyle.Size = new System.Drawing.Size(137, 23);
            this.ppFontStyle.TabIndex = 103;
            // 
            // linkLabelppChineseJapaneseLayout
            // 
            this.linkLabelppChineseJapaneseLayout.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppChineseJapaneseLayout.AutoSize = true;
            this.linkLabelppChineseJapaneseLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppChineseJapaneseLayout.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppChineseJapaneseLayout.Location = new System.Drawing.Point(344, 5);
            this.linkLabelppChineseJapaneseLayout.Margin = new System.Windows.Forms.Padding(3, 0, 10, 0);
            this.linkLabelppChineseJapaneseLayout.Name = "linkLabelppChineseJapaneseLayout";
            this.linkLabelppChineseJapaneseLayout.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppChineseJapaneseLayout.Size = new System.Drawing.Size(55, 15);
            this.linkLabelppChineseJapaneseLayout.TabIndex = 94;
            this.linkLabelppChineseJapaneseLayout.Text = "Direction";
            // 
            // ppChineseJapaneseLayout
            // 
            this.ppChineseJapaneseLayout.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelText.SetColumnSpan(this.ppChineseJapaneseLayout, 2);
            this.ppChineseJapaneseLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppChineseJapaneseLayout.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppChineseJapaneseLayout.FormattingEnabled = true;
            this.ppChineseJapaneseLayout.Location = new System.Drawing.Point(412, 3);
            this.ppChineseJapaneseLayout.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppChineseJapaneseLayout.Name = "ppChineseJapaneseLayout";
            this.ppChineseJapaneseLayout.Size = new System.Drawing.Size(121, 23);
            this.ppChineseJapaneseLayout.TabIndex = 93;
            this.ppChineseJapaneseLayout.SelectedIndexChanged += new System.EventHandler(this.ppChineseJapaneseLayout_SelectedIndexChanged);
            // 
            // linkLabelppHasFooter
            // 
            this.linkLabelppHasFooter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppHasFooter.AutoSize = true;
            this.linkLabelppHasFooter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppHasFooter.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppHasFooter.Location = new System.Drawing.Point(7, 368);
            this.linkLabelppHasFooter.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppHasFooter.Name = "linkLabelppHasFooter";
            this.linkLabelppHasFooter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppHasFooter.Size = new System.Drawing.Size(41, 15);
            this.linkLabelppHasFooter.TabIndex = 78;
            this.linkLabelppHasFooter.Text = "Footer";
            // 
            // ppHasFooter
            // 
            this.ppHasFooter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppHasFooter.AutoSize = true;
            this.tableLayoutPanelText.SetColumnSpan(this.ppHasFooter, 3);
            this.ppHasFooter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppHasFooter.Location = new System.Drawing.Point(54, 368);
            this.ppHasFooter.Name = "ppHasFooter";
            this.ppHasFooter.Size = new System.Drawing.Size(144, 19);
            this.ppHasFooter.TabIndex = 79;
            this.ppHasFooter.Text = "Layout includes footer";
            this.ppHasFooter.UseVisualStyleBackColor = true;
            this.ppHasFooter.CheckedChanged += new System.EventHandler(this.ppControl_MarginUpdate);
            // 
            // linkLabelppLineAki
            // 
            this.linkLabelppLineAki.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppLineAki.AutoSize = true;
            this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppLineAki, 2);
            this.linkLabelppLineAki.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppLineAki.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppLineAki.Location = new System.Drawing.Point(308, 160);
            this.linkLabelppLineAki.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppLineAki.Name = "linkLabelppLineAki";
            this.linkLabelppLineAki.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppLineAki.Size = new System.Drawing.Size(169, 15);
            this.linkLabelppLineAki.TabIndex = 83;
            this.linkLabelppLineAki.Text = "Space Between Lines (Line Aki)";
            // 
            // linkLabelppMinSpaceBetweenBodyAndNotes
            // 
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppMinSpaceBetweenBodyAndNotes.AutoSize = true;
            this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppMinSpaceBetweenBodyAndNotes, 3);
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppMinSpaceBetweenBodyAndNotes.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Location = new System.Drawing.Point(280, 134);
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Name = "linkLabelppMinSpaceBetweenBodyAndNotes";
            this.linkLabelppMinSpaceBetweenBodyAndNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Size = new System.Drawing.Size(197, 15);
            this.linkLabelppMinSpaceBetweenBodyAndNotes.TabIndex = 19;
            this.linkLabelppMinSpaceBetweenBodyAndNotes.Text = "Min Space Between Body and Notes";
            // 
            // ppLineAki
            // 
            this.ppLineAki.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppLineAki.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppLineAki.ForeColor = System.Drawing.Color.Gray;
            this.ppLineAki.Location = new System.Drawing.Point(483, 159);
            this.ppLineAki.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppLineAki.Name = "ppLineAki";
            this.ppLineAki.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppLineAki.Size = new System.Drawing.Size(50, 23);
            this.ppLineAki.TabIndex = 84;
            this.ppLineAki.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppLineAki.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppCharacterAki
            // 
            this.ppCharacterAki.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppCharacterAki.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppCharacterAki.ForeColor = System.Drawing.Color.Gray;
            this.ppCharacterAki.Location = new System.Drawing.Point(483, 185);
            this.ppCharacterAki.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppCharacterAki.Name = "ppCharacterAki";
            this.ppCharacterAki.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppCharacterAki.Size = new System.Drawing.Size(50, 23);
            this.ppCharacterAki.TabIndex = 107;
            this.ppCharacterAki.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppCharacterAki.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppGridLines
            // 
            this.linkLabelppGridLines.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppGridLines.AutoSize = true;
            this.linkLabelppGridLines.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGridLines.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGridLines.Location = new System.Drawing.Point(443, 212);
            this.linkLabelppGridLines.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppGridLines.Name = "linkLabelppGridLines";
            this.linkLabelppGridLines.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGridLines.Size = new System.Drawing.Size(34, 15);
            this.linkLabelppGridLines.TabIndex = 90;
            this.linkLabelppGridLines.Text = "Lines";
            // 
            // ppGridLines
            // 
            this.ppGridLines.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppGridLines.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppGridLines.Location = new System.Drawing.Point(483, 211);
            this.ppGridLines.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppGridLines.Name = "ppGridLines";
            this.ppGridLines.Size = new System.Drawing.Size(39, 23);
            this.ppGridLines.TabIndex = 88;
            this.ppGridLines.ValueChanged += new System.EventHandler(this.ppControl_MarginUpdate);
            // 
            // linkLabelppGridCharacters
            // 
            this.linkLabelppGridCharacters.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppGridCharacters.AutoSize = true;
            this.linkLabelppGridCharacters.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppGridCharacters.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppGridCharacters.Location = new System.Drawing.Point(200, 212);
            this.linkLabelppGridCharacters.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppGridCharacters.Name = "linkLabelppGridCharacters";
            this.linkLabelppGridCharacters.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppGridCharacters.Size = new System.Drawing.Size(63, 15);
            this.linkLabelppGridCharacters.TabIndex = 89;
            this.linkLabelppGridCharacters.Text = "Characters";
            // 
            // ppGridCharacters
            // 
            this.ppGridCharacters.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ppGridCharacters.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppGridCharacters.Location = new System.Drawing.Point(269, 211);
            this.ppGridCharacters.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppGridCharacters.Name = "ppGridCharacters";
            this.ppGridCharacters.Size = new System.Drawing.Size(39, 23);
            this.ppGridCharacters.TabIndex = 87;
            this.ppGridCharacters.ValueChanged += new System.EventHandler(this.ppControl_MarginUpdate);
            // 
            // linkLabelppCharacterAki
            // 
            this.linkLabelppCharacterAki.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppCharacterAki.AutoSize = true;
            this.tableLayoutPanelText.SetColumnSpan(this.linkLabelppCharacterAki, 3);
            this.linkLabelppCharacterAki.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppCharacterAki.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppCharacterAki.Location = new System.Drawing.Point(250, 186);
            this.linkLabelppCharacterAki.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppCharacterAki.Name = "linkLabelppCharacterAki";
            this.linkLabelppCharacterAki.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppCharacterAki.Size = new System.Drawing.Size(227, 15);
            this.linkLabelppCharacterAki.TabIndex = 105;
            this.linkLabelppCharacterAki.Text = "Space Between Characters (Character Aki)";
            // 
            // linkLabelNotes
            // 
            this.linkLabelNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelNotes.AutoSize = true;
            this.linkLabelNotes.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelNotes.ForeColor = System.Drawing.Color.Black;
            this.linkLabelNotes.Location = new System.Drawing.Point(10, 238);
            this.linkLabelNotes.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelNotes.Name = "linkLabelNotes";
            this.linkLabelNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelNotes.Size = new System.Drawing.Size(38, 15);
            this.linkLabelNotes.TabIndex = 26;
            this.linkLabelNotes.Text = "Notes";
            // 
            // ppFontNoteName
            // 
            this.ppFontNoteName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontNoteName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontNoteName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.ppFontNoteName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontNoteName.FormattingEnabled = true;
            this.ppFontNoteName.IntegralHeight = false;
            this.ppFontNoteName.Location = new System.Drawing.Point(54, 237);
            this.ppFontNoteName.MaxDropDownItems = 20;
            this.ppFontNoteName.Name = "ppFontNoteName";
            this.ppFontNoteName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontNoteName.Size = new System.Drawing.Size(209, 23);
            this.ppFontNoteName.TabIndex = 64;
            this.ppFontNoteName.DropDown += new System.EventHandler(this.ppFontName_DropDown);
            this.ppFontNoteName.SelectedIndexChanged += new System.EventHandler(this.ppFontNoteName_SelectedIndexChanged);
            // 
            // ppFontNoteStyle
            // 
            this.ppFontNoteStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontNoteStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppFontNoteStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontNoteStyle.FormattingEnabled = true;
            this.ppFontNoteStyle.Location = new System.Drawing.Point(269, 237);
            this.ppFontNoteStyle.Name = "ppFontNoteStyle";
            this.ppFontNoteStyle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontNoteStyle.Size = new System.Drawing.Size(137, 23);
            this.ppFontNoteStyle.TabIndex = 104;
            // 
            // ppFontSizeNotes
            // 
            this.ppFontSizeNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppFontSizeNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppFontSizeNotes.ForeColor = System.Drawing.Color.Gray;
            this.ppFontSizeNotes.Location = new System.Drawing.Point(412, 237);
            this.ppFontSizeNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppFontSizeNotes.Name = "ppFontSizeNotes";
            this.ppFontSizeNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppFontSizeNotes.Size = new System.Drawing.Size(48, 23);
            this.ppFontSizeNotes.TabIndex = 67;
            this.ppFontSizeNotes.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppSpacingInterlineNotes
            // 
            this.ppSpacingInterlineNotes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppSpacingInterlineNotes.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppSpacingInterlineNotes.ForeColor = System.Drawing.Color.Gray;
            this.ppSpacingInterlineNotes.Location = new System.Drawing.Point(483, 237);
            this.ppSpacingInterlineNotes.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppSpacingInterlineNotes.Name = "ppSpacingInterlineNotes";
            this.ppSpacingInterlineNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppSpacingInterlineNotes.Size = new System.Drawing.Size(50, 23);
            this.ppSpacingInterlineNotes.TabIndex = 70;
            this.ppSpacingInterlineNotes.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // ppDescenderPadding
            // 
            this.ppDescenderPadding.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppDescenderPadding.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppDescenderPadding.ForeColor = System.Drawing.Color.Gray;
            this.ppDescenderPadding.Location = new System.Drawing.Point(483, 263);
            this.ppDescenderPadding.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
        }
    }
    #endregion
}
