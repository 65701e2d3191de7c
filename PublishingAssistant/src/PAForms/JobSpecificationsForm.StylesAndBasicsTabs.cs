/*
 * Lays out the form's project selectors, action buttons and side tab control, including the
 * Styles/Templates and Basic Setup pages.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;


namespace PublishingAssistant.PAForms
{
    public partial class JobSpecificationsForm : Form
    {

        /// <summary>
        /// Layout is suspended on the panels before any property is set, so repeated relayouts are
        /// deferred while sizes and children change.
        /// </summary>
        private void InitializeComponentPart2()
        {
            ((System.ComponentModel.ISupportInitialize)(this.ppGridLines)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ppGridCharacters)).BeginInit();
            this.uiHeaderLocationFlowLayoutPanel.SuspendLayout();
            this.tableLayoutPanelOptimization.SuspendLayout();
            this.tableLayoutPanelKeepFit.SuspendLayout();
            this.uiAdjustResetFlowLayoutPanel.SuspendLayout();
            this.tabPageChapterVerse.SuspendLayout();
            this.tableLayoutPanelChapterVerseFormat.SuspendLayout();
            this.groupBoxVerseNumberFormat.SuspendLayout();
            this.tableLayoutPanelVerseOptions.SuspendLayout();
            this.tableLayoutPanelMarginalText.SuspendLayout();
            this.tableLayoutPanelVerseNumberFormat.SuspendLayout();
            this.groupBoxChapterNumFormat.SuspendLayout();
            this.tableLayoutPanelChapterNumbers.SuspendLayout();
            this.tableLayoutPanelChapterNumberFormat.SuspendLayout();
            this.tableLayoutPanelHeadingFormat.SuspendLayout();
            this.tabPageHeadings.SuspendLayout();
            this.tableLayoutPanelHeadings.SuspendLayout();
            this.groupBoxSection.SuspendLayout();
            this.tableLayoutPanelSection.SuspendLayout();
            this.groupBoxMinorSection.SuspendLayout();
            this.tableLayoutPanelMinorSection.SuspendLayout();
            this.groupBoxMajorSection.SuspendLayout();
            this.tableLayoutPanelMajorSection.SuspendLayout();
            this.tableLayoutPanelMainFonts.SuspendLayout();
            this.tabPageFootnotes.SuspendLayout();
            this.tableLayoutPanelFootnotesXRefs.SuspendLayout();
            this.ppTypesetFNotes.SuspendLayout();
            this.tableLayoutPanelFootnotes.SuspendLayout();
            this.ppTypesetXRefs.SuspendLayout();
            this.tableLayoutPanelCrossReferences.SuspendLayout();
            this.groupBoxGlossaryWords.SuspendLayout();
            this.tableLayoutPanelGlossaryWords.SuspendLayout();
            this.groupBoxNoteFrame.SuspendLayout();
            this.tableLayoutPanelNoteFrame.SuspendLayout();
            this.tabPageCustomLayout.SuspendLayout();
            this.tableLayoutPanelCustomLayout.SuspendLayout();
            this.groupBoxNoteCategories.SuspendLayout();
            this.tableLayoutPanelNoteCategories.SuspendLayout();
            this.uiNoteCategoryHeadersTableLayoutPanel.SuspendLayout();
            this.groupBoxExtendedNotes.SuspendLayout();
            this.tableLayoutPanelExtendedNotes.SuspendLayout();
            this.tabPageTextFormat.SuspendLayout();
            this.tableLayoutPanelTextFormat.SuspendLayout();
            this.tableLayoutPanelMiscellaneous.SuspendLayout();
            this.groupBoxME.SuspendLayout();
            this.tableLayoutPanelME.SuspendLayout();
            this.groupBoxWordAndLetterSpacing.SuspendLayout();
            this.tableLayoutPanelWordAndLetterSpacing.SuspendLayout();
            this.groupBoxHyphenation.SuspendLayout();
            this.tableLayoutPanelHyphenation.SuspendLayout();
            this.tabPageHeadersFooters.SuspendLayout();
            this.tableLayoutPanelHeaderFooter.SuspendLayout();
            this.tableLayoutPanelPageNumber.SuspendLayout();
            this.groupBoxHeader.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.groupBoxFooters.SuspendLayout();
            this.tableLayoutPanelFooter.SuspendLayout();
            this.groupBoxReferenceSettings.SuspendLayout();
            this.tableLayoutPanelReferenceSettings.SuspendLayout();
            this.tabPageOther.SuspendLayout();
            this.tableLayoutPanelOther.SuspendLayout();
            this.ppConcordance.SuspendLayout();
            this.tableLayoutPanelConcordance.SuspendLayout();
            this.groupBoxTypefaceNames.SuspendLayout();
            this.tableLayoutPanelTypeface.SuspendLayout();
            this.groupBoxIllustrations.SuspendLayout();
            this.tableLayoutPanelIllustrations.SuspendLayout();
            this.groupBoxTables.SuspendLayout();
            this.tableLayoutPanelTables.SuspendLayout();
            this.tabPageDiglot.SuspendLayout();
            this.tableLayoutPanelDiglotTab.SuspendLayout();
            this.groupBoxDiglotLayout.SuspendLayout();
            this.tableLayoutPanelDiglotLayout.SuspendLayout();
            this.groupBoxDiglot.SuspendLayout();
            this.tableLayoutPanelSecondaryProject.SuspendLayout();
            this.tableLayoutPanelSwitchButton.SuspendLayout();
            this.uiPrimaryTableLayoutPanel.SuspendLayout();
            this.tableLayoutPanelPrimaryProject.SuspendLayout();
            this.tableLayoutPanelReturnButton.SuspendLayout();
            this.tableLayoutPanelPrimaryLayout.SuspendLayout();
            this.menuStripForm.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderForm)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelGlobal
            // 
            this.tableLayoutPanelGlobal.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanelGlobal.ColumnCount = 1;
            this.tableLayoutPanelGlobal.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelGlobal.Controls.Add(this.tableLayoutPanelProject, 0, 0);
            this.tableLayoutPanelGlobal.Controls.Add(this.tableLayoutPanelExecution, 0, 2);
            this.tableLayoutPanelGlobal.Controls.Add(this.tabControlJobSpecifications, 0, 1);
            this.tableLayoutPanelGlobal.Location = new System.Drawing.Point(0, 27);
            this.tableLayoutPanelGlobal.Name = "tableLayoutPanelGlobal";
            this.tableLayoutPanelGlobal.RowCount = 3;
            this.tableLayoutPanelGlobal.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.52755F));
            this.tableLayoutPanelGlobal.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.47245F));
            this.tableLayoutPanelGlobal.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelGlobal.Size = new System.Drawing.Size(1008, 750);
            this.tableLayoutPanelGlobal.TabIndex = 0;
            // 
            // tableLayoutPanelProject
            // 
            this.tableLayoutPanelProject.ColumnCount = 3;
            this.tableLayoutPanelProject.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
            this.tableLayoutPanelProject.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65F));
            this.tableLayoutPanelProject.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanelProject.Controls.Add(this.labelppPtwProject, 0, 0);
            this.tableLayoutPanelProject.Controls.Add(this.labelppIDVersion, 0, 1);
            this.tableLayoutPanelProject.Controls.Add(this.labelppJobName, 0, 2);
            this.tableLayoutPanelProject.Controls.Add(this.ppPtwProject, 1, 0);
            this.tableLayoutPanelProject.Controls.Add(this.tableLayoutPanelVersion, 1, 1);
            this.tableLayoutPanelProject.Controls.Add(this.buttonCreateNewJob, 2, 2);
            this.tableLayoutPanelProject.Controls.Add(this.tableLayoutPanelTypesettingJob, 1, 2);
            this.tableLayoutPanelProject.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelProject.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanelProject.Name = "tableLayoutPanelProject";
            this.tableLayoutPanelProject.RowCount = 3;
            this.tableLayoutPanelProject.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelProject.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelProject.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanelProject.Size = new System.Drawing.Size(1002, 112);
            this.tableLayoutPanelProject.TabIndex = 0;
            // 
            // labelppPtwProject
            // 
            this.labelppPtwProject.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.labelppPtwProject.AutoSize = true;
            this.labelppPtwProject.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.labelppPtwProject.Location = new System.Drawing.Point(49, 11);
            this.labelppPtwProject.Name = "labelppPtwProject";
            this.labelppPtwProject.Size = new System.Drawing.Size(98, 15);
            this.labelppPtwProject.TabIndex = 0;
            this.labelppPtwProject.Text = "Paratext Project";
            // 
            // labelppIDVersion
            // 
            this.labelppIDVersion.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.labelppIDVersion.AutoSize = true;
            this.labelppIDVersion.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.labelppIDVersion.Location = new System.Drawing.Point(47, 48);
            this.labelppIDVersion.Name = "labelppIDVersion";
            this.labelppIDVersion.Size = new System.Drawing.Size(100, 15);
            this.labelppIDVersion.TabIndex = 3;
            this.labelppIDVersion.Text = "InDesign Version";
            // 
            // labelppJobName
            // 
            this.labelppJobName.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.labelppJobName.AutoSize = true;
            this.labelppJobName.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.labelppJobName.Location = new System.Drawing.Point(53, 85);
            this.labelppJobName.Name = "labelppJobName";
            this.labelppJobName.Size = new System.Drawing.Size(94, 15);
            this.labelppJobName.TabIndex = 4;
            this.labelppJobName.Text = "Typesetting Job";
            // 
            // ppPtwProject
            // 
            this.ppPtwProject.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ppPtwProject.BackColor = System.Drawing.SystemColors.Window;
            this.ppPtwProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppPtwProject.FormattingEnabled = true;
            this.ppPtwProject.Location = new System.Drawing.Point(153, 7);
            this.ppPtwProject.Name = "ppPtwProject";
            this.ppPtwProject.Size = new System.Drawing.Size(645, 23);
            this.ppPtwProject.TabIndex = 5;
            this.ppPtwProject.SelectedIndexChanged += new System.EventHandler(this.ppPtwProject_SelectedIndexChanged);
            // 
            // tableLayoutPanelVersion
            // 
            this.tableLayoutPanelVersion.ColumnCount = 4;
            this.tableLayoutPanelVersion.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
            this.tableLayoutPanelVersion.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
            this.tableLayoutPanelVersion.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16F));
            this.tableLayoutPanelVersion.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
            this.tableLayoutPanelVersion.Controls.Add(this.ppIDVersion, 0, 0);
            this.tableLayoutPanelVersion.Controls.Add(this.ppIDVersionRegion, 1, 0);
            this.tableLayoutPanelVersion.Controls.Add(this.buttonOpenInDesign, 2, 0);
            this.tableLayoutPanelVersion.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelVersion.Location = new System.Drawing.Point(150, 37);
            this.tableLayoutPanelVersion.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelVersion.Name = "tableLayoutPanelVersion";
            this.tableLayoutPanelVersion.RowCount = 1;
            this.tableLayoutPanelVersion.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelVersion.Size = new System.Drawing.Size(651, 37);
            this.tableLayoutPanelVersion.TabIndex = 8;
            // 
            // ppIDVersion
            // 
            this.ppIDVersion.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ppIDVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppIDVersion.FormattingEnabled = true;
            this.ppIDVersion.Location = new System.Drawing.Point(3, 8);
            this.ppIDVersion.Name = "ppIDVersion";
            this.ppIDVersion.Size = new System.Drawing.Size(176, 23);
            this.ppIDVersion.TabIndex = 0;
            this.ppIDVersion.SelectedIndexChanged += new System.EventHandler(this.ppIDVersion_SelectedIndexChanged);
            this.ppIDVersion.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
            // 
            // ppIDVersionRegion
            // 
            this.ppIDVersionRegion.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ppIDVersionRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppIDVersionRegion.FormattingEnabled = true;
            this.ppIDVersionRegion.Location = new System.Drawing.Point(185, 8);
            this.ppIDVersionRegion.Name = "ppIDVersionRegion";
            this.ppIDVersionRegion.Size = new System.Drawing.Size(176, 23);
            this.ppIDVersionRegion.TabIndex = 1;
            this.ppIDVersionRegion.SelectedIndexChanged += new System.EventHandler(this.ppIDVersionRegion_SelectedIndexChanged);
            this.ppIDVersionRegion.Validating += new System.ComponentModel.CancelEventHandler(this.ppControl_Validating);
            // 
            // buttonOpenInDesign
            // 
            this.buttonOpenInDesign.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOpenInDesign.Location = new System.Drawing.Point(367, 7);
            this.buttonOpenInDesign.Name = "buttonOpenInDesign";
            this.buttonOpenInDesign.Size = new System.Drawing.Size(98, 23);
            this.buttonOpenInDesign.TabIndex = 2;
            this.buttonOpenInDesign.Text = "Open InDesign";
            this.buttonOpenInDesign.UseVisualStyleBackColor = true;
            this.buttonOpenInDesign.Click += new System.EventHandler(this.ButtonOpenInDesign_Click);
            // 
            // buttonCreateNewJob
            // 
            this.buttonCreateNewJob.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCreateNewJob.Location = new System.Drawing.Point(804, 81);
            this.buttonCreateNewJob.Name = "buttonCreateNewJob";
            this.buttonCreateNewJob.Size = new System.Drawing.Size(195, 23);
            this.buttonCreateNewJob.TabIndex = 10;
            this.buttonCreateNewJob.Text = "Create &New Job...";
            this.buttonCreateNewJob.UseVisualStyleBackColor = true;
            this.buttonCreateNewJob.Click += new System.EventHandler(this.ButtonCreate_New_Job_Click);
            // 
            // tableLayoutPanelTypesettingJob
            // 
            this.tableLayoutPanelTypesettingJob.ColumnCount = 3;
            this.tableLayoutPanelTypesettingJob.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 56F));
            this.tableLayoutPanelTypesettingJob.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28F));
            this.tableLayoutPanelTypesettingJob.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16F));
            this.tableLayoutPanelTypesettingJob.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanelTypesettingJob.Controls.Add(this.ppJobName, 0, 0);
            this.tableLayoutPanelTypesettingJob.Controls.Add(this.ppJobType, 1, 0);
            this.tableLayoutPanelTypesettingJob.Controls.Add(this.buttonOpenJob, 2, 0);
            this.tableLayoutPanelTypesettingJob.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelTypesettingJob.Location = new System.Drawing.Point(150, 74);
            this.tableLayoutPanelTypesettingJob.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelTypesettingJob.Name = "tableLayoutPanelTypesettingJob";
            this.tableLayoutPanelTypesettingJob.RowCount = 1;
            this.tableLayoutPanelTypesettingJob.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelTypesettingJob.Size = new System.Drawing.Size(651, 38);
            this.tableLayoutPanelTypesettingJob.TabIndex = 12;
            // 
            // ppJobName
            // 
            this.ppJobName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ppJobName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppJobName.FormattingEnabled = true;
            this.ppJobName.Location = new System.Drawing.Point(3, 8);
            this.ppJobName.Name = "ppJobName";
            this.ppJobName.Size = new System.Drawing.Size(358, 23);
            this.ppJobName.TabIndex = 7;
            this.ppJobName.SelectedIndexChanged += new System.EventHandler(this.ppJobName_SelectedIndexChanged);
            // 
            // ppJobType
            // 
            this.ppJobType.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ppJobType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppJobType.FormattingEnabled = true;
            this.ppJobType.Location = new System.Drawing.Point(367, 8);
            this.ppJobType.Name = "ppJobType";
            this.ppJobType.Size = new System.Drawing.Size(176, 23);
            this.ppJobType.TabIndex = 82;
            this.ppJobType.SelectedIndexChanged += new System.EventHandler(this.ppJobType_SelectedIndexChanged);
            // 
            // buttonOpenJob
            // 
            this.buttonOpenJob.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOpenJob.Location = new System.Drawing.Point(549, 7);
            this.buttonOpenJob.Name = "buttonOpenJob";
            this.buttonOpenJob.Size = new System.Drawing.Size(99, 23);
            this.buttonOpenJob.TabIndex = 9;
            this.buttonOpenJob.Text = "Open Job";
            this.buttonOpenJob.UseVisualStyleBackColor = true;
            this.buttonOpenJob.Click += new System.EventHandler(this.ButtonOpenJob_Click);
            // 
            // tableLayoutPanelExecution
            // 
            this.tableLayoutPanelExecution.ColumnCount = 4;
            this.tableLayoutPanelExecution.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelExecution.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelExecution.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelExecution.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanelExecution.Controls.Add(this.labelBooksToTypeset, 0, 0);
            this.tableLayoutPanelExecution.Controls.Add(this.buttonBooks, 1, 0);
            this.tableLayoutPanelExecution.Controls.Add(this.buttonAppendToOpenDocument, 2, 0);
            this.tableLayoutPanelExecution.Controls.Add(this.buttonCreateIDDocs, 3, 0);
            this.tableLayoutPanelExecution.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelExecution.Location = new System.Drawing.Point(3, 717);
            this.tableLayoutPanelExecution.Name = "tableLayoutPanelExecution";
            this.tableLayoutPanelExecution.RowCount = 1;
            this.tableLayoutPanelExecution.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelExecution.Size = new System.Drawing.Size(1002, 30);
            this.tableLayoutPanelExecution.TabIndex = 1;
            // 
            // labelBooksToTypeset
            // 
            this.labelBooksToTypeset.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.labelBooksToTypeset.AutoSize = true;
            this.labelBooksToTypeset.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.labelBooksToTypeset.Location = new System.Drawing.Point(141, 7);
            this.labelBooksToTypeset.Name = "labelBooksToTypeset";
            this.labelBooksToTypeset.Size = new System.Drawing.Size(106, 15);
            this.labelBooksToTypeset.TabIndex = 0;
            this.labelBooksToTypeset.Text = "Books To Typeset:";
            // 
            // buttonBooks
            // 
            this.buttonBooks.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonBooks.Location = new System.Drawing.Point(253, 3);
            this.buttonBooks.Name = "buttonBooks";
            this.buttonBooks.Size = new System.Drawing.Size(244, 24);
            this.buttonBooks.TabIndex = 1;
            this.buttonBooks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.buttonBooks.UseVisualStyleBackColor = true;
            this.buttonBooks.Click += new System.EventHandler(this.ButtonBooks_Click);
            // 
            // buttonAppendToOpenDocument
            // 
            this.buttonAppendToOpenDocument.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonAppendToOpenDocument.Location = new System.Drawing.Point(525, 3);
            this.buttonAppendToOpenDocument.Margin = new System.Windows.Forms.Padding(25, 3, 3, 3);
            this.buttonAppendToOpenDocument.Name = "buttonAppendToOpenDocument";
            this.buttonAppendToOpenDocument.Size = new System.Drawing.Size(222, 24);
            this.buttonAppendToOpenDocument.TabIndex = 2;
            this.buttonAppendToOpenDocument.Text = "&Append to Open Document...";
            this.buttonAppendToOpenDocument.UseVisualStyleBackColor = true;
            this.buttonAppendToOpenDocument.Click += new System.EventHandler(this.ButtonAppendToOpenDocument_Click);
            // 
            // buttonCreateIDDocs
            // 
            this.buttonCreateIDDocs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonCreateIDDocs.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.buttonCreateIDDocs.Location = new System.Drawing.Point(753, 3);
            this.buttonCreateIDDocs.Name = "buttonCreateIDDocs";
            this.buttonCreateIDDocs.Size = new System.Drawing.Size(246, 24);
            this.buttonCreateIDDocs.TabIndex = 3;
            this.buttonCreateIDDocs.Text = "&Create Documents...";
            this.buttonCreateIDDocs.UseVisualStyleBackColor = true;
            this.buttonCreateIDDocs.Click += new System.EventHandler(this.ButtonCreateIDDocs_Click);
            // 
            // tabControlJobSpecifications
            // 
            this.tabControlJobSpecifications.Alignment = System.Windows.Forms.TabAlignment.Left;
            this.tabControlJobSpecifications.Controls.Add(this.tabPageStylesTemplates);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageBasics);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageChapterVerse);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageHeadings);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageFootnotes);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageCustomLayout);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageTextFormat);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageHeadersFooters);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageOther);
            this.tabControlJobSpecifications.Controls.Add(this.tabPageDiglot);
            this.tabControlJobSpecifications.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlJobSpecifications.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed;
            this.tabControlJobSpecifications.ItemSize = new System.Drawing.Size(30, 120);
            this.tabControlJobSpecifications.Location = new System.Drawing.Point(20, 121);
            this.tabControlJobSpecifications.Margin = new System.Windows.Forms.Padding(20, 3, 3, 3);
            this.tabControlJobSpecifications.Multiline = true;
            this.tabControlJobSpecifications.Name = "tabControlJobSpecifications";
            this.tabControlJobSpecifications.Padding = new System.Drawing.Point(3, 3);
            this.tabControlJobSpecifications.SelectedIndex = 0;
            this.tabControlJobSpecifications.Size = new System.Drawing.Size(985, 590);
            this.tabControlJobSpecifications.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            this.tabControlJobSpecifications.TabIndex = 2;
            this.tabControlJobSpecifications.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.tabControlJobSpecifications_DrawItem);
            this.tabControlJobSpecifications.SelectedIndexChanged += new System.EventHandler(this.TabControlSpecs_SelectedIndexChanged);
            // 
            // tabPageStylesTemplates
            // 
            this.tabPageStylesTemplates.BackColor = System.Drawing.Color.Transparent;
            this.tabPageStylesTemplates.Controls.Add(this.tableLayoutPanelStylesTemplates);
            this.tabPageStylesTemplates.Location = new System.Drawing.Point(124, 4);
            this.tabPageStylesTemplates.Name = "tabPageStylesTemplates";
            this.tabPageStylesTemplates.Padding = new System.Windows.Forms.Padding(23, 11, 3, 3);
            this.tabPageStylesTemplates.Size = new System.Drawing.Size(857, 582);
            this.tabPageStylesTemplates.TabIndex = 11;
            this.tabPageStylesTemplates.Text = "Styles/Templates";
            this.tabPageStylesTemplates.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanelStylesTemplates
            // 
            this.tableLayoutPanelStylesTemplates.ColumnCount = 2;
            this.tableLayoutPanelStylesTemplates.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelStylesTemplates.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanelStylesTemplates.Controls.Add(this.uiOptionsTableLayoutPanel, 0, 0);
            this.tableLayoutPanelStylesTemplates.Controls.Add(this.groupBoxTemplates, 0, 1);
            this.tableLayoutPanelStylesTemplates.Controls.Add(this.uiTemplateDetailsTabControl, 1, 0);
            this.tableLayoutPanelStylesTemplates.Controls.Add(this.uiApplyTemplateFlowLayoutPanel, 1, 2);
            this.tableLayoutPanelStylesTemplates.Controls.Add(this.uiRefreshListFlowLayoutPanel, 0, 2);
            this.tableLayoutPanelStylesTemplates.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelStylesTemplates.Location = new System.Drawing.Point(23, 11);
            this.tableLayoutPanelStylesTemplates.Name = "tableLayoutPanelStylesTemplates";
            this.tableLayoutPanelStylesTemplates.RowCount = 3;
            this.tableLayoutPanelStylesTemplates.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 105F));
            this.tableLayoutPanelStylesTemplates.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelStylesTemplates.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelStylesTemplates.Size = new System.Drawing.Size(831, 568);
            this.tableLayoutPanelStylesTemplates.TabIndex = 0;
            // 
            // uiOptionsTableLayoutPanel
            // 
            this.uiOptionsTableLayoutPanel.ColumnCount = 1;
            this.uiOptionsTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.uiOptionsTableLayoutPanel.Controls.Add(this.radioButtonNoTemplate, 0, 0);
            this.uiOptionsTableLayoutPanel.Controls.Add(this.radioButtonCurrentTxt, 0, 1);
            this.uiOptionsTableLayoutPanel.Controls.Add(this.uiTemplateAppliedLabel, 0, 2);
            this.uiOptionsTableLayoutPanel.Controls.Add(this.uiTemplateAppliedNameLabel, 0, 3);
            this.uiOptionsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiOptionsTableLayoutPanel.Location = new System.Drawing.Point(3, 3);
            this.uiOptionsTableLayoutPanel.Name = "uiOptionsTableLayoutPanel";
            this.uiOptionsTableLayoutPanel.RowCount = 4;
            this.uiOptionsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778F));
            this.uiOptionsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778F));
            this.uiOptionsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778F));
            this.uiOptionsTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667F));
            this.uiOptionsTableLayoutPanel.Size = new System.Drawing.Size(409, 99);
            this.uiOptionsTableLayoutPanel.TabIndex = 0;
            // 
            // radioButtonNoTemplate
            // 
            this.radioButtonNoTemplate.AutoSize = true;
            this.radioButtonNoTemplate.Location = new System.Drawing.Point(3, 3);
            this.radioButtonNoTemplate.Name = "radioButtonNoTemplate";
            this.radioButtonNoTemplate.Size = new System.Drawing.Size(54, 19);
            this.radioButtonNoTemplate.TabIndex = 1;
            this.radioButtonNoTemplate.TabStop = true;
            this.radioButtonNoTemplate.Text = "None";
            this.radioButtonNoTemplate.UseVisualStyleBackColor = true;
            this.radioButtonNoTemplate.CheckedChanged += new System.EventHandler(this.radioButtonNoTemplate_CheckedChanged);
            // 
            // radioButtonCurrentTxt
            // 
            this.radioButtonCurrentTxt.AutoSize = true;
            this.radioButtonCurrentTxt.Location = new System.Drawing.Point(3, 30);
            this.radioButtonCurrentTxt.Name = "radioButtonCurrentTxt";
            this.radioButtonCurrentTxt.Size = new System.Drawing.Size(371, 19);
            this.radioButtonCurrentTxt.TabIndex = 2;
            this.radioButtonCurrentTxt.TabStop = true;
            this.radioButtonCurrentTxt.Text = "Apply Styles Saved in Current.txt and ObjectStylesMasterDoc.idml";
            this.radioButtonCurrentTxt.UseVisualStyleBackColor = true;
            this.radioButtonCurrentTxt.CheckedChanged += new System.EventHandler(this.radioButtonCurrentTxt_CheckedChanged);
            // 
            // uiTemplateAppliedLabel
            // 
            this.uiTemplateAppliedLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.uiTemplateAppliedLabel.AutoSize = true;
            this.uiTemplateAppliedLabel.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uiTemplateAppliedLabel.Location = new System.Drawing.Point(3, 60);
            this.uiTemplateAppliedLabel.Name = "uiTemplateAppliedLabel";
            this.uiTemplateAppliedLabel.Size = new System.Drawing.Size(104, 15);
            this.uiTemplateAppliedLabel.TabIndex = 3;
            this.uiTemplateAppliedLabel.Text = "TemplateApplied:";
            // 
            // uiTemplateAppliedNameLabel
            // 
            this.uiTemplateAppliedNameLabel.AutoSize = true;
            this.uiTemplateAppliedNameLabel.Location = new System.Drawing.Point(33, 81);
            this.uiTemplateAppliedNameLabel.Margin = new System.Windows.Forms.Padding(33, 0, 3, 0);
            this.uiTemplateAppliedNameLabel.Name = "uiTemplateAppliedNameLabel";
            this.uiTemplateAppliedNameLabel.Size = new System.Drawing.Size(85, 15);
            this.uiTemplateAppliedNameLabel.TabIndex = 4;
            this.uiTemplateAppliedNameLabel.Text = "Do not localize";
            // 
            // groupBoxTemplates
            // 
            this.groupBoxTemplates.Controls.Add(this.uiTemplatesListBox);
            this.groupBoxTemplates.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxTemplates.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.groupBoxTemplates.Location = new System.Drawing.Point(3, 108);
            this.groupBoxTemplates.Name = "groupBoxTemplates";
            this.groupBoxTemplates.Size = new System.Drawing.Size(409, 422);
            this.groupBoxTemplates.TabIndex = 1;
            this.groupBoxTemplates.TabStop = false;
            this.groupBoxTemplates.Text = "Templates";
            // 
            // uiTemplatesListBox
            // 
            this.uiTemplatesListBox.BackColor = System.Drawing.Color.White;
            this.uiTemplatesListBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiTemplatesListBox.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.uiTemplatesListBox.ItemHeight = 15;
            this.uiTemplatesListBox.Location = new System.Drawing.Point(3, 19);
            this.uiTemplatesListBox.Margin = new System.Windows.Forms.Padding(2);
            this.uiTemplatesListBox.Name = "uiTemplatesListBox";
            this.uiTemplatesListBox.Size = new System.Drawing.Size(403, 400);
            this.uiTemplatesListBox.TabIndex = 0;
            this.uiTemplatesListBox.SelectedIndexChanged += new System.EventHandler(this.uiTemplatesListBox_SelectedIndexChanged);
            // 
            // uiTemplateDetailsTabControl
            // 
            this.uiTemplateDetailsTabControl.Controls.Add(this.uiSummaryTabPage);
            this.uiTemplateDetailsTabControl.Controls.Add(this.uiImageTabPage);
            this.uiTemplateDetailsTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiTemplateDetailsTabControl.Location = new System.Drawing.Point(418, 3);
            this.uiTemplateDetailsTabControl.Name = "uiTemplateDetailsTabControl";
            this.tableLayoutPanelStylesTemplates.SetRowSpan(this.uiTemplateDetailsTabControl, 2);
            this.uiTemplateDetailsTabControl.SelectedIndex = 0;
            this.uiTemplateDetailsTabControl.Size = new System.Drawing.Size(410, 527);
            this.uiTemplateDetailsTabControl.TabIndex = 3;
            // 
            // uiSummaryTabPage
            // 
            this.uiSummaryTabPage.Controls.Add(this.uiSummaryHtmlDisplayControl);
            this.uiSummaryTabPage.Location = new System.Drawing.Point(4, 24);
            this.uiSummaryTabPage.Name = "uiSummaryTabPage";
            this.uiSummaryTabPage.Padding = new System.Windows.Forms.Padding(3);
            this.uiSummaryTabPage.Size = new System.Drawing.Size(402, 499);
            this.uiSummaryTabPage.TabIndex = 0;
            this.uiSummaryTabPage.Text = "Summary";
            this.uiSummaryTabPage.UseVisualStyleBackColor = true;
            // 
            // uiSummaryHtmlDisplayControl
            // 
            this.uiSummaryHtmlDisplayControl.BackColor = System.Drawing.Color.White;
            this.uiSummaryHtmlDisplayControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiSummaryHtmlDisplayControl.Location = new System.Drawing.Point(3, 3);
            this.uiSummaryHtmlDisplayControl.Name = "uiSummaryHtmlDisplayControl";
            this.uiSummaryHtmlDisplayControl.Size = new System.Drawing.Size(396, 493);
            this.uiSummaryHtmlDisplayControl.TabIndex = 0;
            // 
            // uiImageTabPage
            // 
            this.uiImageTabPage.Controls.Add(this.uiTemplateDetailsPanel);
            this.uiImageTabPage.Location = new System.Drawing.Point(4, 24);
            this.uiImageTabPage.Name = "uiImageTabPage";
            this.uiImageTabPage.Padding = new System.Windows.Forms.Padding(3);
            this.uiImageTabPage.Size = new System.Drawing.Size(402, 499);
            this.uiImageTabPage.TabIndex = 1;
            this.uiImageTabPage.Text = "Image";
            this.uiImageTabPage.UseVisualStyleBackColor = true;
            // 
            // uiTemplateDetailsPanel
            // 
            this.uiTemplateDetailsPanel.Controls.Add(this.uiTemplatePictureBox);
            this.uiTemplateDetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiTemplateDetailsPanel.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.uiTemplateDetailsPanel.Location = new System.Drawing.Point(3, 3);
            this.uiTemplateDetailsPanel.Name = "uiTemplateDetailsPanel";
            this.uiTemplateDetailsPanel.Size = new System.Drawing.Size(396, 493);
            this.uiTemplateDetailsPanel.TabIndex = 1;
            // 
            // uiTemplatePictureBox
            // 
            this.uiTemplatePictureBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiTemplatePictureBox.Location = new System.Drawing.Point(0, 0);
            this.uiTemplatePictureBox.Name = "uiTemplatePictureBox";
            this.uiTemplatePictureBox.Size = new System.Drawing.Size(396, 493);
            this.uiTemplatePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.uiTemplatePictureBox.TabIndex = 59;
            this.uiTemplatePictureBox.TabStop = false;
            // 
            // uiApplyTemplateFlowLayoutPanel
            // 
            this.uiApplyTemplateFlowLayoutPanel.Controls.Add(this.uiApplyTemplateButton);
            this.uiApplyTemplateFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiApplyTemplateFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.uiApplyTemplateFlowLayoutPanel.Location = new System.Drawing.Point(418, 536);
            this.uiApplyTemplateFlowLayoutPanel.Name = "uiApplyTemplateFlowLayoutPanel";
            this.uiApplyTemplateFlowLayoutPanel.Size = new System.Drawing.Size(410, 29);
            this.uiApplyTemplateFlowLayoutPanel.TabIndex = 4;
            // 
            // uiApplyTemplateButton
            // 
            this.uiApplyTemplateButton.Location = new System.Drawing.Point(257, 3);
            this.uiApplyTemplateButton.Name = "uiApplyTemplateButton";
            this.uiApplyTemplateButton.Size = new System.Drawing.Size(150, 23);
            this.uiApplyTemplateButton.TabIndex = 0;
            this.uiApplyTemplateButton.Text = "Apply Template";
            this.uiApplyTemplateButton.UseVisualStyleBackColor = true;
            this.uiApplyTemplateButton.Click += new System.EventHandler(this.uiApplyTemplateButton_Click);
            // 
            // uiRefreshListFlowLayoutPanel
            // 
            this.uiRefreshListFlowLayoutPanel.Controls.Add(this.buttonRefreshStyles);
            this.uiRefreshListFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiRefreshListFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.uiRefreshListFlowLayoutPanel.Location = new System.Drawing.Point(3, 536);
            this.uiRefreshListFlowLayoutPanel.Name = "uiRefreshListFlowLayoutPanel";
            this.uiRefreshListFlowLayoutPanel.Size = new System.Drawing.Size(409, 29);
            this.uiRefreshListFlowLayoutPanel.TabIndex = 5;
            // 
            // buttonRefreshStyles
            // 
            this.buttonRefreshStyles.Location = new System.Drawing.Point(285, 3);
            this.buttonRefreshStyles.Margin = new System.Windows.Forms.Padding(103, 3, 3, 3);
            this.buttonRefreshStyles.Name = "buttonRefreshStyles";
            this.buttonRefreshStyles.Size = new System.Drawing.Size(121, 23);
            this.buttonRefreshStyles.TabIndex = 30;
            this.buttonRefreshStyles.Text = "Refresh List";
            this.buttonRefreshStyles.UseVisualStyleBackColor = true;
            this.buttonRefreshStyles.Click += new System.EventHandler(this.ButtonRefreshStyles_Click);
            // 
            // tabPageBasics
            // 
            this.tabPageBasics.BackColor = System.Drawing.Color.Transparent;
            this.tabPageBasics.Controls.Add(this.tableLayoutPanelBasicSetup);
            this.tabPageBasics.Location = new System.Drawing.Point(124, 4);
            this.tabPageBasics.Name = "tabPageBasics";
            this.tabPageBasics.Padding = new System.Windows.Forms.Padding(21, 11, 19, 3);
            this.tabPageBasics.Size = new System.Drawing.Size(857, 582);
            this.tabPageBasics.TabIndex = 10;
            this.tabPageBasics.Text = "Basic Setup";
            this.tabPageBasics.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanelBasicSetup
            // 
            this.tableLayoutPanelBasicSetup.ColumnCount = 3;
            this.tableLayoutPanelBasicSetup.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelBasicSetup.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10F));
            this.tableLayoutPanelBasicSetup.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70F));
            this.tableLayoutPanelBasicSetup.Controls.Add(this.groupBoxPage, 0, 0);
            this.tableLayoutPanelBasicSetup.Controls.Add(this.groupBoxTextBasics, 2, 0);
            this.tableLayoutPanelBasicSetup.Controls.Add(this.tableLayoutPanelOptimization, 2, 1);
            this.tableLayoutPanelBasicSetup.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelBasicSetup.Location = new System.Drawing.Point(21, 11);
            this.tableLayoutPanelBasicSetup.Name = "tableLayoutPanelBasicSetup";
            this.tableLayoutPanelBasicSetup.RowCount = 3;
            this.tableLayoutPanelBasicSetup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70F));
            this.tableLayoutPanelBasicSetup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanelBasicSetup.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelBasicSetup.Size = new System.Drawing.Size(817, 568);
            this.tableLayoutPanelBasicSetup.TabIndex = 0;
            // 
            // groupBoxPage
            // 
            this.groupBoxPage.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxPage.Controls.Add(this.tableLayoutPanelPage);
            this.groupBoxPage.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxPage.Location = new System.Drawing.Point(3, 3);
            this.groupBoxPage.Name = "groupBoxPage";
            this.tableLayoutPanelBasicSetup.SetRowSpan(this.groupBoxPage, 2);
            this.groupBoxPage.Size = new System.Drawing.Size(236, 561);
            this.groupBoxPage.TabIndex = 80;
            this.groupBoxPage.TabStop = false;
            this.groupBoxPage.Text = "Page";
            // 
            // tableLayoutPanelPage
            // 
            this.tableLayoutPanelPage.ColumnCount = 2;
            this.tableLayoutPanelPage.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelPage.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113F));
            this.tableLayoutPanelPage.Controls.Add(this.ppGridStartingPoint, 0, 9);
            this.tableLayoutPanelPage.Controls.Add(this.ppColumnGutterRule, 1, 5);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppPageWidth, 0, 0);
            this.tableLayoutPanelPage.Controls.Add(this.ppPageWidth, 1, 0);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppPageHeight, 0, 1);
            this.tableLayoutPanelPage.Controls.Add(this.ppPageHeight, 1, 1);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppNumberOfColumns, 0, 3);
            this.tableLayoutPanelPage.Controls.Add(this.ppNumberOfColumns, 1, 3);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppColumnGutter, 0, 4);
            this.tableLayoutPanelPage.Controls.Add(this.ppColumnGutter, 1, 4);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppColumnGutterRuleTopOffset, 0, 6);
            this.tableLayoutPanelPage.Controls.Add(this.ppColumnGutterRuleTopOffset, 1, 6);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppColumnGutterRuleBottomOffset, 0, 7);
            this.tableLayoutPanelPage.Controls.Add(this.ppColumnGutterRuleBottomOffset, 1, 7);
            this.tableLayoutPanelPage.Controls.Add(this.labelPageColumns, 0, 2);
            this.tableLayoutPanelPage.Controls.Add(this.labelPageMargins, 0, 8);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppMarginOutside, 0, 13);
            this.tableLayoutPanelPage.Controls.Add(this.ppMarginOutside, 1, 13);
            this.tableLayoutPanelPage.Controls.Add(this.ppMarginInside, 1, 12);
            this.tableLayoutPanelPage.Controls.Add(this.tableLayoutPanelMarginBottom, 1, 11);
            this.tableLayoutPanelPage.Controls.Add(this.tableLayoutPanelMarginTop, 1, 10);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppMarginInside, 0, 12);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppMarginTop, 0, 10);
            this.tableLayoutPanelPage.Controls.Add(this.linkLabelppMarginBottom, 0, 11);
            this.tableLayoutPanelPage.Controls.Add(this.buttonEditPageLayout, 0, 14);
            this.tableLayoutPanelPage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelPage.Location = new System.Drawing.Point(3, 19);
            this.tableLayoutPanelPage.Name = "tableLayoutPanelPage";
            this.tableLayoutPanelPage.RowCount = 16;
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanelPage.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanelPage.Size = new System.Drawing.Size(230, 539);
            this.tableLayoutPanelPage.TabIndex = 1;
            // 
            // ppGridStartingPoint
            // 
            this.ppGridStartingPoint.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanelPage.SetColumnSpan(this.ppGridStartingPoint, 2);
            this.ppGridStartingPoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppGridStartingPoint.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ppGridStartingPoint.FormattingEnabled = true;
            this.ppGridStartingPoint.Location = new System.Drawing.Point(3, 324);
            this.ppGridStartingPoint.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppGridStartingPoint.Name = "ppGridStartingPoint";
            this.ppGridStartingPoint.Size = new System.Drawing.Size(207, 23);
            this.ppGridStartingPoint.TabIndex = 97;
            this.ppGridStartingPoint.SelectedIndexChanged += new System.EventHandler(this.ppComboBox_MarginUpdate);
            // 
            // ppColumnGutterRule
            // 
            this.ppColumnGutterRule.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppColumnGutterRule.AutoSize = true;
            this.ppColumnGutterRule.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppColumnGutterRule.Location = new System.Drawing.Point(120, 191);
            this.ppColumnGutterRule.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ppColumnGutterRule.Name = "ppColumnGutterRule";
            this.ppColumnGutterRule.Size = new System.Drawing.Size(107, 19);
            this.ppColumnGutterRule.TabIndex = 61;
            this.ppColumnGutterRule.Text = "Gutter Rule";
            this.ppColumnGutterRule.UseVisualStyleBackColor = true;
            this.ppColumnGutterRule.CheckedChanged += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppPageWidth
            // 
            this.linkLabelppPageWidth.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppPageWidth.AutoSize = true;
            this.linkLabelppPageWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppPageWidth.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppPageWidth.Location = new System.Drawing.Point(75, 13);
            this.linkLabelppPageWidth.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppPageWidth.Name = "linkLabelppPageWidth";
            this.linkLabelppPageWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppPageWidth.Size = new System.Drawing.Size(39, 15);
            this.linkLabelppPageWidth.TabIndex = 17;
            this.linkLabelppPageWidth.Text = "Width";
            // 
            // ppPageWidth
            // 
            this.ppPageWidth.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppPageWidth.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppPageWidth.ForeColor = System.Drawing.Color.Gray;
            this.ppPageWidth.Location = new System.Drawing.Point(120, 9);
            this.ppPageWidth.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppPageWidth.Name = "ppPageWidth";
            this.ppPageWidth.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppPageWidth.Size = new System.Drawing.Size(90, 23);
            this.ppPageWidth.TabIndex = 50;
            this.ppPageWidth.Leave += new System.EventHandler(this.ppDiglotSecondaryProjectColWidth_Leave);
            this.ppPageWidth.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppPageHeight
            // 
            this.linkLabelppPageHeight.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppPageHeight.AutoSize = true;
            this.linkLabelppPageHeight.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppPageHeight.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppPageHeight.Location = new System.Drawing.Point(71, 48);
            this.linkLabelppPageHeight.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppPageHeight.Name = "linkLabelppPageHeight";
            this.linkLabelppPageHeight.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppPageHeight.Size = new System.Drawing.Size(43, 15);
            this.linkLabelppPageHeight.TabIndex = 51;
            this.linkLabelppPageHeight.Text = "Height";
            // 
            // ppPageHeight
            // 
            this.ppPageHeight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppPageHeight.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppPageHeight.ForeColor = System.Drawing.Color.Gray;
            this.ppPageHeight.Location = new System.Drawing.Point(120, 44);
            this.ppPageHeight.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppPageHeight.Name = "ppPageHeight";
            this.ppPageHeight.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppPageHeight.Size = new System.Drawing.Size(90, 23);
            this.ppPageHeight.TabIndex = 52;
            this.ppPageHeight.Leave += new System.EventHandler(this.ppControl_MarginUpdate);
            this.ppPageHeight.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppNumberOfColumns
            // 
            this.linkLabelppNumberOfColumns.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppNumberOfColumns.AutoSize = true;
            this.linkLabelppNumberOfColumns.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppNumberOfColumns.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppNumberOfColumns.Location = new System.Drawing.Point(59, 118);
            this.linkLabelppNumberOfColumns.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppNumberOfColumns.Name = "linkLabelppNumberOfColumns";
            this.linkLabelppNumberOfColumns.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppNumberOfColumns.Size = new System.Drawing.Size(55, 15);
            this.linkLabelppNumberOfColumns.TabIndex = 53;
            this.linkLabelppNumberOfColumns.Text = "Columns";
            // 
            // ppNumberOfColumns
            // 
            this.ppNumberOfColumns.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppNumberOfColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ppNumberOfColumns.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppNumberOfColumns.FormattingEnabled = true;
            this.ppNumberOfColumns.Location = new System.Drawing.Point(120, 114);
            this.ppNumberOfColumns.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppNumberOfColumns.Name = "ppNumberOfColumns";
            this.ppNumberOfColumns.Size = new System.Drawing.Size(90, 23);
            this.ppNumberOfColumns.TabIndex = 54;
            this.ppNumberOfColumns.SelectedIndexChanged += new System.EventHandler(this.ppControlEnableDisable);
            // 
            // linkLabelppColumnGutter
            // 
            this.linkLabelppColumnGutter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppColumnGutter.AutoSize = true;
            this.linkLabelppColumnGutter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppColumnGutter.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppColumnGutter.Location = new System.Drawing.Point(74, 153);
            this.linkLabelppColumnGutter.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppColumnGutter.Name = "linkLabelppColumnGutter";
            this.linkLabelppColumnGutter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppColumnGutter.Size = new System.Drawing.Size(40, 15);
            this.linkLabelppColumnGutter.TabIndex = 55;
            this.linkLabelppColumnGutter.Text = "Gutter";
            // 
            // ppColumnGutter
            // 
            this.ppColumnGutter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppColumnGutter.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppColumnGutter.ForeColor = System.Drawing.Color.Gray;
            this.ppColumnGutter.Location = new System.Drawing.Point(120, 149);
            this.ppColumnGutter.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppColumnGutter.Name = "ppColumnGutter";
            this.ppColumnGutter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppColumnGutter.Size = new System.Drawing.Size(90, 23);
            this.ppColumnGutter.TabIndex = 56;
            this.ppColumnGutter.Leave += new System.EventHandler(this.ppDiglotSecondaryProjectColWidth_Leave);
            this.ppColumnGutter.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppColumnGutterRuleTopOffset
            // 
            this.linkLabelppColumnGutterRuleTopOffset.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppColumnGutterRuleTopOffset.AutoSize = true;
            this.linkLabelppColumnGutterRuleTopOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppColumnGutterRuleTopOffset.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppColumnGutterRuleTopOffset.Location = new System.Drawing.Point(53, 223);
            this.linkLabelppColumnGutterRuleTopOffset.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppColumnGutterRuleTopOffset.Name = "linkLabelppColumnGutterRuleTopOffset";
            this.linkLabelppColumnGutterRuleTopOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppColumnGutterRuleTopOffset.Size = new System.Drawing.Size(61, 15);
            this.linkLabelppColumnGutterRuleTopOffset.TabIndex = 57;
            this.linkLabelppColumnGutterRuleTopOffset.Text = "Top Offset";
            // 
            // ppColumnGutterRuleTopOffset
            // 
            this.ppColumnGutterRuleTopOffset.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppColumnGutterRuleTopOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppColumnGutterRuleTopOffset.ForeColor = System.Drawing.Color.Gray;
            this.ppColumnGutterRuleTopOffset.Location = new System.Drawing.Point(120, 219);
            this.ppColumnGutterRuleTopOffset.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppColumnGutterRuleTopOffset.Name = "ppColumnGutterRuleTopOffset";
            this.ppColumnGutterRuleTopOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppColumnGutterRuleTopOffset.Size = new System.Drawing.Size(90, 23);
            this.ppColumnGutterRuleTopOffset.TabIndex = 58;
            this.ppColumnGutterRuleTopOffset.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // linkLabelppColumnGutterRuleBottomOffset
            // 
            this.linkLabelppColumnGutterRuleBottomOffset.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.linkLabelppColumnGutterRuleBottomOffset.AutoSize = true;
            this.linkLabelppColumnGutterRuleBottomOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.linkLabelppColumnGutterRuleBottomOffset.ForeColor = System.Drawing.Color.Black;
            this.linkLabelppColumnGutterRuleBottomOffset.Location = new System.Drawing.Point(32, 258);
            this.linkLabelppColumnGutterRuleBottomOffset.Margin = new System.Windows.Forms.Padding(3, 0, 3, 7);
            this.linkLabelppColumnGutterRuleBottomOffset.Name = "linkLabelppColumnGutterRuleBottomOffset";
            this.linkLabelppColumnGutterRuleBottomOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.linkLabelppColumnGutterRuleBottomOffset.Size = new System.Drawing.Size(82, 15);
            this.linkLabelppColumnGutterRuleBottomOffset.TabIndex = 60;
            this.linkLabelppColumnGutterRuleBottomOffset.Text = "Bottom Offset";
            // 
            // ppColumnGutterRuleBottomOffset
            // 
            this.ppColumnGutterRuleBottomOffset.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ppColumnGutterRuleBottomOffset.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ppColumnGutterRuleBottomOffset.ForeColor = System.Drawing.Color.Gray;
            this.ppColumnGutterRuleBottomOffset.Location = new System.Drawing.Point(120, 254);
            this.ppColumnGutterRuleBottomOffset.Margin = new System.Windows.Forms.Padding(3, 3, 20, 3);
            this.ppColumnGutterRuleBottomOffset.Name = "ppColumnGutterRuleBottomOffset";
            this.ppColumnGutterRuleBottomOffset.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ppColumnGutterRuleBottomOffset.Size = new System.Drawing.Size(90, 23);
            this.ppColumnGutterRuleBottomOffset.TabIndex = 61;
            this.ppColumnGutterRuleBottomOffset.Validating += new System.ComponentModel.CancelEventHandler(this.MeasurementTextBox_Validating);
            // 
            // labelPageColumns
            // 
            this.labelPageColumns.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelPageColumns.AutoSize = true;
            this.tableLayoutPanelPage.SetColumnSpan(this.labelPageColumns, 2);
        }

    }
}
