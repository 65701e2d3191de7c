/*
 * Builds the always-on-top tool window, with a grid of flat image buttons and a nested context
 * menu, and wires them and two timers to the form's handlers.
 */
#pragma warning disable CS0649

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Threading;
using System.Web;
using System.Windows.Forms;
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using PublishingAssistant.PAForms.Controls;
using PublishingAssistant.Properties;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// The Publishing Assistant's main entry form.
    /// </summary>
    public partial class PublishingAssistantForm : Form
    {
        /// <summary>
        /// Layout stays suspended during setup, so the grid is laid out once at the end.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            TimerUploadUsageData = new System.Windows.Forms.Timer(components);
            TimerCheckForUpdates = new System.Windows.Forms.Timer(components);
            uiMainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            uiCreateNextBookButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiAddAllPagesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiAddPageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiValidateAllPagesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiValidatePageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiThreadNoteFramesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiMoveNoteButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiPlaceNotesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiImportIllustrationsButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiRebuildAllMarginalVersesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiRebuildMarginalVersesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiRebuildAllGuttersButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiRebuildGutterButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiUpdateAllHeadersButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiUpdateHeaderButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiAdjustAllPagesButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiAdjustPageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiExpandPageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiResetPageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiShrinkPageButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiExpandColumnButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiResetColumnButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiShrinkColumnButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiShrinkParagraphButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiResetParagraphButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiExpandParagraphButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiMenuButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiMinimizeButton = new PublishingAssistant.PAForms.Controls.NoFocusCuesButton();
            uiToolTips = new System.Windows.Forms.ToolTip(components);
            FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CreateInDesignDocumentsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            OpenJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            OpenInDesignToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            sendReceiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ScriptsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            InteractiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator14 = new System.Windows.Forms.ToolStripSeparator();
            ToolStripSeparator15 = new System.Windows.Forms.ToolStripSeparator();
            ToolStripSeparator16 = new System.Windows.Forms.ToolStripSeparator();
            ToolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
            sendReceiveThisJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            sendReceiveJobsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            userPermissionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiOverwriteThisJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
            MigrateJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CopyJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            DeleteJobsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            RestoreJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ExportStylesToCurrentStylesheetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ExportToUSFMToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            createJobArchiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            SaveNoteFrameEditsSelectedPageToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            SaveNoteFrameEditsAllPagesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditAllChangesFilesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
            ToolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
            EditChangestxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditUndoChangestxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditFinalChangestxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditHeaderChangestxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EditCaptionChangestxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ViewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ShowIconsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ChangeUserInterfaceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            RefreshToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiShowSmallToolbarIconsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            GoToToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ChapterVerseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CreateDiglotWhiteSpaceReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CreateIllustrationReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ViewIgnoredProblemsLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            AdjustIllustrationsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            IncreaseSizeOfIllustration = new System.Windows.Forms.ToolStripMenuItem();
            DecreaseSizeOfIllustration = new System.Windows.Forms.ToolStripMenuItem();
            LibraryManagerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiInsertReplaceTableOfContentsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiUpdateTableOfContentsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiReflectPagesInDocumentToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiRenumberConditionalTextToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
            OptionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiCreateTemplateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            JobSettingsandAdjustmentOverridesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
            DetermineInDesignFileVersionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            PrepareAndSubmitPODBundleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            HelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            WhatsNewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            UserManualToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            MeasurementUnitsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            showHelpTextsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            ReportAProblemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            BackupJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CheckForUpdatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            updateEmailAddressToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            AboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            AdvancedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ReleaseStageToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiReleaseStageNormal = new System.Windows.Forms.ToolStripMenuItem();
            uiReleaseStageBeta = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
            ViewTraceLogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            UserEditDocumentMetadataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            ProduceAugmentedRealityJSONToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ResetIllustrationTagsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiExperimentalRubyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiSalvageDocumentToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiSupportersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiRestoreBackupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiAdvancedEditDocumentMetadataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiHighlightViolationsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiThrowExceptionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            toolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
            uiCreateSRServerReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiDeleteSRJobToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiDeleteSRCatalogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiAddMissingCatalogLinksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiBackupSRServerDataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            ExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiMenuStrip = new System.Windows.Forms.ContextMenuStrip(components);
            uiRebuildFontCatalogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiQuickRebuildFontCatalogToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiMainTableLayoutPanel.SuspendLayout();
            uiEditCurrentTxtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEditCurrentTxtChildrenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEditCurrentTxtAndChildrenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEditTemplateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEditTemplateChildrenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiEditTemplateAndChildrenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiOpenJobFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiOpenProjectFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiOpenTemplateFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            uiMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // TimerUploadUsageData
            // 
            TimerUploadUsageData.Interval = 5000000;
            TimerUploadUsageData.Tick += TimerUploadUsageData_Tick;
            // 
            // TimerCheckForUpdates
            // 
            TimerCheckForUpdates.Enabled = true;
            TimerCheckForUpdates.Interval = 3600000;
            TimerCheckForUpdates.Tick += TimerCheckForUpdates_Tick;
            // 
            // uiMainTableLayoutPanel
            // 
            uiMainTableLayoutPanel.AutoSize = true;
            uiMainTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiMainTableLayoutPanel.ColumnCount = 6;
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            uiMainTableLayoutPanel.Controls.Add(uiCreateNextBookButton, 0, 13);
            uiMainTableLayoutPanel.Controls.Add(uiAddAllPagesButton, 3, 12);
            uiMainTableLayoutPanel.Controls.Add(uiAddPageButton, 0, 12);
            uiMainTableLayoutPanel.Controls.Add(uiValidateAllPagesButton, 3, 11);
            uiMainTableLayoutPanel.Controls.Add(uiValidatePageButton, 0, 11);
            uiMainTableLayoutPanel.Controls.Add(uiThreadNoteFramesButton, 3, 10);
            uiMainTableLayoutPanel.Controls.Add(uiMoveNoteButton, 0, 10);
            uiMainTableLayoutPanel.Controls.Add(uiPlaceNotesButton, 0, 9);
            uiMainTableLayoutPanel.Controls.Add(uiImportIllustrationsButton, 0, 8);
            uiMainTableLayoutPanel.Controls.Add(uiRebuildAllMarginalVersesButton, 3, 7);
            uiMainTableLayoutPanel.Controls.Add(uiRebuildMarginalVersesButton, 0, 7);
            uiMainTableLayoutPanel.Controls.Add(uiRebuildAllGuttersButton, 3, 6);
            uiMainTableLayoutPanel.Controls.Add(uiRebuildGutterButton, 0, 6);
            uiMainTableLayoutPanel.Controls.Add(uiUpdateAllHeadersButton, 3, 5);
            uiMainTableLayoutPanel.Controls.Add(uiUpdateHeaderButton, 0, 5);
            uiMainTableLayoutPanel.Controls.Add(uiAdjustAllPagesButton, 3, 4);
            uiMainTableLayoutPanel.Controls.Add(uiAdjustPageButton, 0, 4);
            uiMainTableLayoutPanel.Controls.Add(uiExpandPageButton, 4, 3);
            uiMainTableLayoutPanel.Controls.Add(uiResetPageButton, 2, 3);
            uiMainTableLayoutPanel.Controls.Add(uiShrinkPageButton, 0, 3);
            uiMainTableLayoutPanel.Controls.Add(uiExpandColumnButton, 4, 2);
            uiMainTableLayoutPanel.Controls.Add(uiResetColumnButton, 2, 2);
            uiMainTableLayoutPanel.Controls.Add(uiShrinkColumnButton, 0, 2);
            uiMainTableLayoutPanel.Controls.Add(uiShrinkParagraphButton, 0, 1);
            uiMainTableLayoutPanel.Controls.Add(uiResetParagraphButton, 2, 1);
            uiMainTableLayoutPanel.Controls.Add(uiExpandParagraphButton, 4, 1);
            uiMainTableLayoutPanel.Controls.Add(uiMenuButton, 0, 0);
            uiMainTableLayoutPanel.Controls.Add(uiMinimizeButton, 3, 0);
            uiMainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            uiMainTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            uiMainTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            uiMainTableLayoutPanel.Name = "uiMainTableLayoutPanel";
            uiMainTableLayoutPanel.RowCount = 14;
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            uiMainTableLayoutPanel.Size = new System.Drawing.Size(120, 506);
            uiMainTableLayoutPanel.TabIndex = 29;
            // 
            // uiCreateNextBookButton
            // 
            uiCreateNextBookButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiCreateNextBookButton.AutoSize = true;
            uiCreateNextBookButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiCreateNextBookButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiCreateNextBookButton, 6);
            uiCreateNextBookButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiCreateNextBookButton.ForeColor = SystemColors.ControlLightLight;
            uiCreateNextBookButton.Image = (Image)Resources.createNextBookX1;
            uiCreateNextBookButton.Location = new System.Drawing.Point(43, 416);
            uiCreateNextBookButton.Margin = new System.Windows.Forms.Padding(0);
            uiCreateNextBookButton.Name = "uiCreateNextBookButton";
            uiCreateNextBookButton.Size = new System.Drawing.Size(33, 34);
            uiCreateNextBookButton.TabIndex = 25;
            uiCreateNextBookButton.UseVisualStyleBackColor = true;
            uiCreateNextBookButton.Click += ToolStripButtonNextBook_Click;
            // 
            // uiAddAllPagesButton
            // 
            uiAddAllPagesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiAddAllPagesButton.AutoSize = true;
            uiAddAllPagesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiAddAllPagesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiAddAllPagesButton, 3);
            uiAddAllPagesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiAddAllPagesButton.ForeColor = SystemColors.ControlLightLight;
            uiAddAllPagesButton.Image = (Image)Resources.addPageToEndDocumentX1;
            uiAddAllPagesButton.Location = new System.Drawing.Point(62, 382);
            uiAddAllPagesButton.Margin = new System.Windows.Forms.Padding(0);
            uiAddAllPagesButton.Name = "uiAddAllPagesButton";
            uiAddAllPagesButton.Size = new System.Drawing.Size(32, 34);
            uiAddAllPagesButton.TabIndex = 24;
            uiAddAllPagesButton.UseVisualStyleBackColor = true;
            uiAddAllPagesButton.Click += ToolStripButtonAddAllPages_Click;
            // 
            // uiAddPageButton
            // 
            uiAddPageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiAddPageButton.AutoSize = true;
            uiAddPageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiAddPageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiAddPageButton, 3);
            uiAddPageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiAddPageButton.ForeColor = SystemColors.ControlLightLight;
            uiAddPageButton.Image = (Image)Resources.addPageX1;
            uiAddPageButton.Location = new System.Drawing.Point(2, 382);
            uiAddPageButton.Margin = new System.Windows.Forms.Padding(0);
            uiAddPageButton.Name = "uiAddPageButton";
            uiAddPageButton.Size = new System.Drawing.Size(32, 34);
            uiAddPageButton.TabIndex = 23;
            uiAddPageButton.UseVisualStyleBackColor = true;
            uiAddPageButton.Click += ToolStripButtonAddPage_Click;
            // 
            // uiValidateAllPagesButton
            // 
            uiValidateAllPagesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiValidateAllPagesButton.AutoSize = true;
            uiValidateAllPagesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiValidateAllPagesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiValidateAllPagesButton, 3);
            uiValidateAllPagesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiValidateAllPagesButton.ForeColor = SystemColors.ControlLightLight;
            uiValidateAllPagesButton.Image = (Image)Resources.validateAllPagesX1;
            uiValidateAllPagesButton.Location = new System.Drawing.Point(62, 348);
            uiValidateAllPagesButton.Margin = new System.Windows.Forms.Padding(0);
            uiValidateAllPagesButton.Name = "uiValidateAllPagesButton";
            uiValidateAllPagesButton.Size = new System.Drawing.Size(32, 34);
            uiValidateAllPagesButton.TabIndex = 22;
            uiValidateAllPagesButton.UseVisualStyleBackColor = true;
            uiValidateAllPagesButton.Click += ToolStripButtonValidateAll_Click;
            // 
            // uiValidatePageButton
            // 
            uiValidatePageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiValidatePageButton.AutoSize = true;
            uiValidatePageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiValidatePageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiValidatePageButton, 3);
            uiValidatePageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiValidatePageButton.ForeColor = SystemColors.ControlLightLight;
            uiValidatePageButton.Image = (Image)Resources.validateSelectedPageX1;
            uiValidatePageButton.Location = new System.Drawing.Point(2, 348);
            uiValidatePageButton.Margin = new System.Windows.Forms.Padding(0);
            uiValidatePageButton.Name = "uiValidatePageButton";
            uiValidatePageButton.Size = new System.Drawing.Size(32, 34);
            uiValidatePageButton.TabIndex = 21;
            uiValidatePageButton.UseVisualStyleBackColor = true;
            uiValidatePageButton.Click += ToolStripButtonValidatePage_Click;
            // 
            // uiThreadNoteFramesButton
            // 
            uiThreadNoteFramesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiThreadNoteFramesButton.AutoSize = true;
            uiThreadNoteFramesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiThreadNoteFramesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiThreadNoteFramesButton, 3);
            uiThreadNoteFramesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiThreadNoteFramesButton.ForeColor = SystemColors.ControlLightLight;
            uiThreadNoteFramesButton.Image = (Image)Resources.splitNoteX1;
            uiThreadNoteFramesButton.Location = new System.Drawing.Point(62, 314);
            uiThreadNoteFramesButton.Margin = new System.Windows.Forms.Padding(0);
            uiThreadNoteFramesButton.Name = "uiThreadNoteFramesButton";
            uiThreadNoteFramesButton.Size = new System.Drawing.Size(32, 34);
            uiThreadNoteFramesButton.TabIndex = 20;
            uiThreadNoteFramesButton.UseVisualStyleBackColor = true;
            uiThreadNoteFramesButton.Click += ToolStripButtonThreadNoteFrames_Click;
            // 
            // uiMoveNoteButton
            // 
            uiMoveNoteButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiMoveNoteButton.AutoSize = true;
            uiMoveNoteButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiMoveNoteButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiMoveNoteButton, 3);
            uiMoveNoteButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiMoveNoteButton.ForeColor = SystemColors.ControlLightLight;
            uiMoveNoteButton.Image = (Image)Resources.moveNoteX1;
            uiMoveNoteButton.Location = new System.Drawing.Point(2, 314);
            uiMoveNoteButton.Margin = new System.Windows.Forms.Padding(0);
            uiMoveNoteButton.Name = "uiMoveNoteButton";
            uiMoveNoteButton.Size = new System.Drawing.Size(32, 34);
            uiMoveNoteButton.TabIndex = 19;
            uiMoveNoteButton.UseVisualStyleBackColor = true;
            uiMoveNoteButton.Click += ToolStripButtonSBMoveNote_Click;
            // 
            // uiPlaceNotesButton
            // 
            uiPlaceNotesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiPlaceNotesButton.AutoSize = true;
            uiPlaceNotesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiPlaceNotesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiPlaceNotesButton, 6);
            uiPlaceNotesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiPlaceNotesButton.ForeColor = SystemColors.ControlLightLight;
            uiPlaceNotesButton.Image = (Image)Resources.placeNotesX1;
            uiPlaceNotesButton.Location = new System.Drawing.Point(44, 280);
            uiPlaceNotesButton.Margin = new System.Windows.Forms.Padding(0);
            uiPlaceNotesButton.Name = "uiPlaceNotesButton";
            uiPlaceNotesButton.Size = new System.Drawing.Size(32, 34);
            uiPlaceNotesButton.TabIndex = 18;
            uiPlaceNotesButton.UseVisualStyleBackColor = true;
            uiPlaceNotesButton.Click += ToolStripButtonPlaceNotes_Click;
            // 
            // uiImportIllustrationsButton
            // 
            uiImportIllustrationsButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiImportIllustrationsButton.AutoSize = true;
            uiImportIllustrationsButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiImportIllustrationsButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiImportIllustrationsButton, 6);
            uiImportIllustrationsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiImportIllustrationsButton.ForeColor = SystemColors.ControlLightLight;
            uiImportIllustrationsButton.Image = (Image)Resources.importPictureX1;
            uiImportIllustrationsButton.Location = new System.Drawing.Point(42, 252);
            uiImportIllustrationsButton.Margin = new System.Windows.Forms.Padding(0);
            uiImportIllustrationsButton.Name = "uiImportIllustrationsButton";
            uiImportIllustrationsButton.Size = new System.Drawing.Size(36, 28);
            uiImportIllustrationsButton.TabIndex = 17;
            uiImportIllustrationsButton.UseVisualStyleBackColor = true;
            uiImportIllustrationsButton.Click += ToolStripButtonImportPic_Click;
            // 
            // uiRebuildAllMarginalVersesButton
            // 
            uiRebuildAllMarginalVersesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiRebuildAllMarginalVersesButton.AutoSize = true;
            uiRebuildAllMarginalVersesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiRebuildAllMarginalVersesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiRebuildAllMarginalVersesButton, 3);
            uiRebuildAllMarginalVersesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiRebuildAllMarginalVersesButton.ForeColor = SystemColors.ControlLightLight;
            uiRebuildAllMarginalVersesButton.Image = (Image)Resources.rebuildVerseInMarginOnAllPagesX1;
            uiRebuildAllMarginalVersesButton.Location = new System.Drawing.Point(62, 218);
            uiRebuildAllMarginalVersesButton.Margin = new System.Windows.Forms.Padding(0);
            uiRebuildAllMarginalVersesButton.Name = "uiRebuildAllMarginalVersesButton";
            uiRebuildAllMarginalVersesButton.Size = new System.Drawing.Size(32, 34);
            uiRebuildAllMarginalVersesButton.TabIndex = 16;
            uiRebuildAllMarginalVersesButton.UseVisualStyleBackColor = true;
            uiRebuildAllMarginalVersesButton.Click += ToolStripButtonExMarginalVersesAll_Click;
            // 
            // uiRebuildMarginalVersesButton
            // 
            uiRebuildMarginalVersesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiRebuildMarginalVersesButton.AutoSize = true;
            uiRebuildMarginalVersesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiRebuildMarginalVersesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiRebuildMarginalVersesButton, 3);
            uiRebuildMarginalVersesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiRebuildMarginalVersesButton.ForeColor = SystemColors.ControlLightLight;
            uiRebuildMarginalVersesButton.Image = (Image)Resources.rebuildVerseInMarginX1;
            uiRebuildMarginalVersesButton.Location = new System.Drawing.Point(2, 218);
            uiRebuildMarginalVersesButton.Margin = new System.Windows.Forms.Padding(0);
            uiRebuildMarginalVersesButton.Name = "uiRebuildMarginalVersesButton";
            uiRebuildMarginalVersesButton.Size = new System.Drawing.Size(32, 34);
            uiRebuildMarginalVersesButton.TabIndex = 15;
            uiRebuildMarginalVersesButton.UseVisualStyleBackColor = true;
            uiRebuildMarginalVersesButton.Click += ToolStripButtonExMarginalVerses_Click;
            // 
            // uiRebuildAllGuttersButton
            // 
            uiRebuildAllGuttersButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiRebuildAllGuttersButton.AutoSize = true;
            uiRebuildAllGuttersButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiRebuildAllGuttersButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiRebuildAllGuttersButton, 3);
            uiRebuildAllGuttersButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiRebuildAllGuttersButton.ForeColor = SystemColors.ControlLightLight;
            uiRebuildAllGuttersButton.Image = (Image)Resources.rebuildGutterRuleOnAllPagesX1;
            uiRebuildAllGuttersButton.Location = new System.Drawing.Point(62, 184);
            uiRebuildAllGuttersButton.Margin = new System.Windows.Forms.Padding(0);
            uiRebuildAllGuttersButton.Name = "uiRebuildAllGuttersButton";
            uiRebuildAllGuttersButton.Size = new System.Drawing.Size(32, 34);
            uiRebuildAllGuttersButton.TabIndex = 14;
            uiRebuildAllGuttersButton.UseVisualStyleBackColor = true;
            uiRebuildAllGuttersButton.Click += ToolStripButtonRebuildRuleAll_Click;
            // 
            // uiRebuildGutterButton
            // 
            uiRebuildGutterButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiRebuildGutterButton.AutoSize = true;
            uiRebuildGutterButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiRebuildGutterButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiRebuildGutterButton, 3);
            uiRebuildGutterButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiRebuildGutterButton.ForeColor = SystemColors.ControlLightLight;
            uiRebuildGutterButton.Image = (Image)Resources.rebuildGutterRuleX1;
            uiRebuildGutterButton.Location = new System.Drawing.Point(2, 184);
            uiRebuildGutterButton.Margin = new System.Windows.Forms.Padding(0);
            uiRebuildGutterButton.Name = "uiRebuildGutterButton";
            uiRebuildGutterButton.Size = new System.Drawing.Size(32, 34);
            uiRebuildGutterButton.TabIndex = 13;
            uiRebuildGutterButton.UseVisualStyleBackColor = true;
            uiRebuildGutterButton.Click += ToolStripButtonRebuildRulePg_Click;
            // 
            // uiUpdateAllHeadersButton
            // 
            uiUpdateAllHeadersButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiUpdateAllHeadersButton.AutoSize = true;
            uiUpdateAllHeadersButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiUpdateAllHeadersButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiUpdateAllHeadersButton, 3);
            uiUpdateAllHeadersButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiUpdateAllHeadersButton.ForeColor = SystemColors.ControlLightLight;
            uiUpdateAllHeadersButton.Image = (Image)Resources.updateHeaderOnAllPagesX1;
            uiUpdateAllHeadersButton.Location = new System.Drawing.Point(62, 150);
            uiUpdateAllHeadersButton.Margin = new System.Windows.Forms.Padding(0);
            uiUpdateAllHeadersButton.Name = "uiUpdateAllHeadersButton";
            uiUpdateAllHeadersButton.Size = new System.Drawing.Size(32, 34);
            uiUpdateAllHeadersButton.TabIndex = 12;
            uiUpdateAllHeadersButton.UseVisualStyleBackColor = true;
            uiUpdateAllHeadersButton.Click += ToolStripButtonUpdateHeaderAll_Click;
            // 
            // uiUpdateHeaderButton
            // 
            uiUpdateHeaderButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiUpdateHeaderButton.AutoSize = true;
            uiUpdateHeaderButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiUpdateHeaderButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiUpdateHeaderButton, 3);
            uiUpdateHeaderButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiUpdateHeaderButton.ForeColor = SystemColors.ControlLightLight;
            uiUpdateHeaderButton.Image = (Image)Resources.updateHeaderOnSelectedPageX1;
            uiUpdateHeaderButton.Location = new System.Drawing.Point(2, 150);
            uiUpdateHeaderButton.Margin = new System.Windows.Forms.Padding(0);
            uiUpdateHeaderButton.Name = "uiUpdateHeaderButton";
            uiUpdateHeaderButton.Size = new System.Drawing.Size(32, 34);
            uiUpdateHeaderButton.TabIndex = 11;
            uiUpdateHeaderButton.UseVisualStyleBackColor = true;
            uiUpdateHeaderButton.Click += ToolStripButtonUpdateHeaderPage_Click;
            // 
            // uiAdjustAllPagesButton
            // 
            uiAdjustAllPagesButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiAdjustAllPagesButton.AutoSize = true;
            uiAdjustAllPagesButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiAdjustAllPagesButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiAdjustAllPagesButton, 3);
            uiAdjustAllPagesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiAdjustAllPagesButton.ForeColor = SystemColors.ControlLightLight;
            uiAdjustAllPagesButton.Image = (Image)Resources.adjustAllPagesX1;
            uiAdjustAllPagesButton.Location = new System.Drawing.Point(62, 116);
            uiAdjustAllPagesButton.Margin = new System.Windows.Forms.Padding(0);
            uiAdjustAllPagesButton.Name = "uiAdjustAllPagesButton";
            uiAdjustAllPagesButton.Size = new System.Drawing.Size(32, 34);
            uiAdjustAllPagesButton.TabIndex = 10;
            uiAdjustAllPagesButton.UseVisualStyleBackColor = true;
            uiAdjustAllPagesButton.Click += ToolStripButtonAdjustAll_Click;
            // 
            // uiAdjustPageButton
            // 
            uiAdjustPageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiAdjustPageButton.AutoSize = true;
            uiAdjustPageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiAdjustPageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiAdjustPageButton, 3);
            uiAdjustPageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiAdjustPageButton.ForeColor = SystemColors.ControlLightLight;
            uiAdjustPageButton.Image = (Image)Resources.adjustSelectedPageX1;
            uiAdjustPageButton.Location = new System.Drawing.Point(2, 116);
            uiAdjustPageButton.Margin = new System.Windows.Forms.Padding(0);
            uiAdjustPageButton.Name = "uiAdjustPageButton";
            uiAdjustPageButton.Size = new System.Drawing.Size(32, 34);
            uiAdjustPageButton.TabIndex = 9;
            uiAdjustPageButton.UseVisualStyleBackColor = true;
            uiAdjustPageButton.Click += ToolStripButtonAdjustPage_Click;
            // 
            // uiExpandPageButton
            // 
            uiExpandPageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiExpandPageButton.AutoSize = true;
            uiExpandPageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiExpandPageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiExpandPageButton, 2);
            uiExpandPageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiExpandPageButton.ForeColor = SystemColors.ControlLightLight;
            uiExpandPageButton.Image = (Image)Resources.expandPageX1;
            uiExpandPageButton.Location = new System.Drawing.Point(72, 88);
            uiExpandPageButton.Margin = new System.Windows.Forms.Padding(0);
            uiExpandPageButton.Name = "uiExpandPageButton";
            uiExpandPageButton.Size = new System.Drawing.Size(24, 28);
            uiExpandPageButton.TabIndex = 8;
            uiExpandPageButton.UseVisualStyleBackColor = true;
            uiExpandPageButton.Click += ToolStripButtonPageExpand_Click;
            // 
            // uiResetPageButton
            // 
            uiResetPageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiResetPageButton.AutoSize = true;
            uiResetPageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiResetPageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiResetPageButton, 2);
            uiResetPageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiResetPageButton.ForeColor = SystemColors.ControlLightLight;
            uiResetPageButton.Image = (Image)Resources.resetPageX1;
            uiResetPageButton.Location = new System.Drawing.Point(24, 88);
            uiResetPageButton.Margin = new System.Windows.Forms.Padding(0);
            uiResetPageButton.Name = "uiResetPageButton";
            uiResetPageButton.Size = new System.Drawing.Size(24, 28);
            uiResetPageButton.TabIndex = 7;
            uiResetPageButton.UseVisualStyleBackColor = true;
            uiResetPageButton.Click += ToolStripButtonPageReset_Click;
            // 
            // uiShrinkPageButton
            // 
            uiShrinkPageButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiShrinkPageButton.AutoSize = true;
            uiShrinkPageButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiShrinkPageButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiShrinkPageButton, 2);
            uiShrinkPageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiShrinkPageButton.ForeColor = SystemColors.ControlLightLight;
            uiShrinkPageButton.Image = (Image)Resources.shrinkPageX1;
            uiShrinkPageButton.Location = new System.Drawing.Point(0, 88);
            uiShrinkPageButton.Margin = new System.Windows.Forms.Padding(0);
            uiShrinkPageButton.Name = "uiShrinkPageButton";
            uiShrinkPageButton.Size = new System.Drawing.Size(24, 28);
            uiShrinkPageButton.TabIndex = 6;
            uiShrinkPageButton.UseVisualStyleBackColor = true;
            uiShrinkPageButton.Click += ToolStripButtonPageShrink_Click;
            // 
            // uiExpandColumnButton
            // 
            uiExpandColumnButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiExpandColumnButton.AutoSize = true;
            uiExpandColumnButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiExpandColumnButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiExpandColumnButton, 2);
            uiExpandColumnButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiExpandColumnButton.ForeColor = SystemColors.ControlLightLight;
            uiExpandColumnButton.Image = (Image)Resources.expandColumnX1;
            uiExpandColumnButton.Location = new System.Drawing.Point(72, 60);
            uiExpandColumnButton.Margin = new System.Windows.Forms.Padding(0);
            uiExpandColumnButton.Name = "uiExpandColumnButton";
            uiExpandColumnButton.Size = new System.Drawing.Size(24, 28);
            uiExpandColumnButton.TabIndex = 5;
            uiExpandColumnButton.UseVisualStyleBackColor = true;
            uiExpandColumnButton.Click += ToolStripButtonColExpand_Click;
            // 
            // uiResetColumnButton
            // 
            uiResetColumnButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiResetColumnButton.AutoSize = true;
            uiResetColumnButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiResetColumnButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiResetColumnButton, 2);
            uiResetColumnButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiResetColumnButton.ForeColor = SystemColors.ControlLightLight;
            uiResetColumnButton.Image = (Image)Resources.resetColumnX1;
            uiResetColumnButton.Location = new System.Drawing.Point(24, 60);
            uiResetColumnButton.Margin = new System.Windows.Forms.Padding(0);
            uiResetColumnButton.Name = "uiResetColumnButton";
            uiResetColumnButton.Size = new System.Drawing.Size(24, 28);
            uiResetColumnButton.TabIndex = 4;
            uiResetColumnButton.UseVisualStyleBackColor = true;
            uiResetColumnButton.Click += ToolStripButtonColReset_Click;
            // 
            // uiShrinkColumnButton
            // 
            uiShrinkColumnButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiShrinkColumnButton.AutoSize = true;
            uiShrinkColumnButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiShrinkColumnButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiShrinkColumnButton, 2);
            uiShrinkColumnButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiShrinkColumnButton.ForeColor = SystemColors.ControlLightLight;
            uiShrinkColumnButton.Image = (Image)Resources.shrinkColumnX1;
            uiShrinkColumnButton.Location = new System.Drawing.Point(0, 60);
            uiShrinkColumnButton.Margin = new System.Windows.Forms.Padding(0);
            uiShrinkColumnButton.Name = "uiShrinkColumnButton";
            uiShrinkColumnButton.Size = new System.Drawing.Size(24, 28);
            uiShrinkColumnButton.TabIndex = 3;
            uiShrinkColumnButton.UseVisualStyleBackColor = true;
            uiShrinkColumnButton.Click += ToolStripButtonColShrink_Click;
            // 
            // uiShrinkParagraphButton
            // 
            uiShrinkParagraphButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiShrinkParagraphButton.AutoSize = true;
            uiShrinkParagraphButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiShrinkParagraphButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiShrinkParagraphButton, 2);
            uiShrinkParagraphButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiShrinkParagraphButton.ForeColor = SystemColors.ControlLightLight;
            uiShrinkParagraphButton.Image = (Image)Resources.shrinkParagraphX1;
            uiShrinkParagraphButton.Location = new System.Drawing.Point(0, 32);
            uiShrinkParagraphButton.Margin = new System.Windows.Forms.Padding(0);
            uiShrinkParagraphButton.Name = "uiShrinkParagraphButton";
            uiShrinkParagraphButton.Size = new System.Drawing.Size(24, 28);
            uiShrinkParagraphButton.TabIndex = 0;
            uiShrinkParagraphButton.UseVisualStyleBackColor = false;
            uiShrinkParagraphButton.Click += ToolStripButtonParaShrink_Click;
            // 
            // uiResetParagraphButton
            // 
            uiResetParagraphButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiResetParagraphButton.AutoSize = true;
            uiResetParagraphButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiResetParagraphButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiResetParagraphButton, 2);
            uiResetParagraphButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiResetParagraphButton.ForeColor = SystemColors.ControlLightLight;
            uiResetParagraphButton.Image = (Image)Resources.resetParagraphX1;
            uiResetParagraphButton.Location = new System.Drawing.Point(24, 32);
            uiResetParagraphButton.Margin = new System.Windows.Forms.Padding(0);
            uiResetParagraphButton.Name = "uiResetParagraphButton";
            uiResetParagraphButton.Size = new System.Drawing.Size(24, 28);
            uiResetParagraphButton.TabIndex = 1;
            uiResetParagraphButton.UseVisualStyleBackColor = false;
            uiResetParagraphButton.Click += ToolStripButtonParaReset_Click;
            // 
            // uiExpandParagraphButton
            // 
            uiExpandParagraphButton.AutoSize = true;
            uiExpandParagraphButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiExpandParagraphButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiExpandParagraphButton, 2);
            uiExpandParagraphButton.Dock = System.Windows.Forms.DockStyle.Top;
            uiExpandParagraphButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiExpandParagraphButton.ForeColor = SystemColors.ControlLightLight;
            uiExpandParagraphButton.Image = (Image)Resources.expandParagraphX1;
            uiExpandParagraphButton.Location = new System.Drawing.Point(48, 32);
            uiExpandParagraphButton.Margin = new System.Windows.Forms.Padding(0);
            uiExpandParagraphButton.Name = "uiExpandParagraphButton";
            uiExpandParagraphButton.Size = new System.Drawing.Size(72, 28);
            uiExpandParagraphButton.TabIndex = 2;
            uiExpandParagraphButton.UseVisualStyleBackColor = false;
            uiExpandParagraphButton.Click += ToolStripButtonParaExpand_Click;
            // 
            // uiMenuButton
            // 
            uiMenuButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiMenuButton.AutoSize = true;
            uiMenuButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiMenuButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiMenuButton, 3);
            uiMenuButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiMenuButton.ForeColor = SystemColors.ControlLightLight;
            uiMenuButton.Image = (Image)Resources.hamburger;
            uiMenuButton.Location = new System.Drawing.Point(2, 0);
            uiMenuButton.Margin = new System.Windows.Forms.Padding(0);
            uiMenuButton.Name = "uiMenuButton";
            uiMenuButton.Size = new System.Drawing.Size(32, 32);
            uiMenuButton.TabIndex = 26;
            uiMenuButton.UseVisualStyleBackColor = false;
            uiMenuButton.Click += uiMenuButton_Click;
            // 
            // uiMinimizeButton
            // 
            uiMinimizeButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            uiMinimizeButton.AutoSize = true;
            uiMinimizeButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            uiMinimizeButton.BackColor = SystemColors.ControlLightLight;
            uiMainTableLayoutPanel.SetColumnSpan(uiMinimizeButton, 3);
            uiMinimizeButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            uiMinimizeButton.ForeColor = SystemColors.ControlLightLight;
            uiMinimizeButton.Image = (Image)Resources.minimize;
            uiMinimizeButton.Location = new System.Drawing.Point(62, 0);
            uiMinimizeButton.Margin = new System.Windows.Forms.Padding(0);
            uiMinimizeButton.Name = "uiMinimizeButton";
            uiMinimizeButton.Size = new System.Drawing.Size(32, 32);
            uiMinimizeButton.TabIndex = 27;
            uiMinimizeButton.UseVisualStyleBackColor = false;
            uiMinimizeButton.Click += uiMinimizeButton_Click;
            // 
            // FileToolStripMenuItem
            // 
            FileToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            CreateInDesignDocumentsToolStripMenuItem,
            OpenJobToolStripMenuItem,
            OpenInDesignToolStripMenuItem,
            toolStripMenuItem1,
            sendReceiveToolStripMenuItem,
            toolStripMenuItem2,
            MigrateJobToolStripMenuItem,
            CopyJobToolStripMenuItem,
            DeleteJobsToolStripMenuItem,
            RestoreJobToolStripMenuItem,
            ExportStylesToCurrentStylesheetToolStripMenuItem,
            ExportToUSFMToolStripMenuItem,
            createJobArchiveToolStripMenuItem,
            ToolStripSeparator3,
            SaveNoteFrameEditsSelectedPageToolStripMenuItem,
            SaveNoteFrameEditsAllPagesToolStripMenuItem,
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem,
            ToolStripSeparator15,
            uiOpenJobFolderToolStripMenuItem,
            uiOpenProjectFolderToolStripMenuItem,
            uiOpenTemplateFolderToolStripMenuItem});
            FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            FileToolStripMenuItem.Size = new Size(180, 22);
            FileToolStripMenuItem.Text = "&File";
            FileToolStripMenuItem.DropDownOpening += FileToolStripMenuItem_DropDownOpening;
            // 
            // CreateInDesignDocumentsToolStripMenuItem
            // 
            CreateInDesignDocumentsToolStripMenuItem.Name = "CreateInDesignDocumentsToolStripMenuItem";
            CreateInDesignDocumentsToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.A)));
            CreateInDesignDocumentsToolStripMenuItem.Size = new Size(431, 22);
            CreateInDesignDocumentsToolStripMenuItem.Text = "&Open / Edit Job...";
            CreateInDesignDocumentsToolStripMenuItem.Click += CreateInDesignDocumentsToolStripMenuItem_Click;
            // 
            // OpenJobToolStripMenuItem
            // 
            OpenJobToolStripMenuItem.Name = "OpenJobToolStripMenuItem";
            OpenJobToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.O)));
            OpenJobToolStripMenuItem.Size = new Size(431, 22);
            OpenJobToolStripMenuItem.Text = "Open &Job in InDesign...";
            OpenJobToolStripMenuItem.Click += OpenJobToolStripMenuItem_Click;
            // 
            // OpenInDesignToolStripMenuItem
            // 
            OpenInDesignToolStripMenuItem.Name = "OpenInDesignToolStripMenuItem";
            OpenInDesignToolStripMenuItem.Size = new Size(431, 22);
            OpenInDesignToolStripMenuItem.Text = "Open InDesign...";
            OpenInDesignToolStripMenuItem.Click += OpenInDesignToolStripMenuItem_Click;
            // 
            // toolStripMenuItem1
            // 
            toolStripMenuItem1.Name = "toolStripMenuItem1";
            toolStripMenuItem1.Size = new Size(428, 6);
            // 
            // sendReceiveToolStripMenuItem
            // 
            sendReceiveToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            sendReceiveToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            sendReceiveThisJobToolStripMenuItem,
            sendReceiveJobsToolStripMenuItem,
            userPermissionsToolStripMenuItem,
            uiOverwriteThisJobToolStripMenuItem});
            sendReceiveToolStripMenuItem.Name = "sendReceiveToolStripMenuItem";
            sendReceiveToolStripMenuItem.Size = new Size(431, 22);
            sendReceiveToolStripMenuItem.Text = "Send/Receive";
            // 
            // sendReceiveThisJobToolStripMenuItem
            // 
            sendReceiveThisJobToolStripMenuItem.Name = "sendReceiveThisJobToolStripMenuItem";
            sendReceiveThisJobToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.R)));
            sendReceiveThisJobToolStripMenuItem.Size = new Size(237, 22);
            sendReceiveThisJobToolStripMenuItem.Text = "Send/Receive this job...";
            sendReceiveThisJobToolStripMenuItem.Click += sendReceiveThisJobToolStripMenuItem_Click;
            // 
            // sendReceiveJobsToolStripMenuItem
            // 
            sendReceiveJobsToolStripMenuItem.Name = "sendReceiveJobsToolStripMenuItem";
            sendReceiveJobsToolStripMenuItem.Size = new Size(237, 22);
            sendReceiveJobsToolStripMenuItem.Text = "Send/Receive any job...";
            sendReceiveJobsToolStripMenuItem.Click += sendReceiveJobsToolStripMenuItem_Click;
            // 
            // userPermissionsToolStripMenuItem
            // 
            userPermissionsToolStripMenuItem.Name = "userPermissionsToolStripMenuItem";
            userPermissionsToolStripMenuItem.Size = new Size(237, 22);
            userPermissionsToolStripMenuItem.Text = "User permissions...";
            userPermissionsToolStripMenuItem.Click += userPermissionsToolStripMenuItem_Click;
            // 
            // uiOverwriteThisJobToolStripMenuItem
            // 
            uiOverwriteThisJobToolStripMenuItem.Name = "uiOverwriteThisJobToolStripMenuItem";
            uiOverwriteThisJobToolStripMenuItem.Size = new Size(237, 22);
            uiOverwriteThisJobToolStripMenuItem.Text = "Overwrite this job from the cloud repository";
            uiOverwriteThisJobToolStripMenuItem.Click += UiOverwriteThisJobToolStripMenuItem_Click;
            // 
            // toolStripMenuItem2
            // 
            toolStripMenuItem2.Name = "toolStripMenuItem2";
            toolStripMenuItem2.Size = new Size(428, 6);
            // 
            // MigrateJobToolStripMenuItem
            // 
            MigrateJobToolStripMenuItem.Name = "MigrateJobToolStripMenuItem";
            MigrateJobToolStripMenuItem.Size = new Size(431, 22);
            MigrateJobToolStripMenuItem.Text = "Migrate Old PA Job...";
            MigrateJobToolStripMenuItem.Click += MigrateJobToolStripMenuItem_Click;
            // 
            // CopyJobToolStripMenuItem
            // 
            CopyJobToolStripMenuItem.Name = "CopyJobToolStripMenuItem";
            CopyJobToolStripMenuItem.Size = new Size(431, 22);
            CopyJobToolStripMenuItem.Text = "&Copy Job...";
            CopyJobToolStripMenuItem.Click += CopyJobToolStripMenuItem_Click;
            // 
            // DeleteJobsToolStripMenuItem
            // 
            DeleteJobsToolStripMenuItem.Name = "DeleteJobsToolStripMenuItem";
            DeleteJobsToolStripMenuItem.Size = new Size(431, 22);
            DeleteJobsToolStripMenuItem.Text = "Archive Or Delete Job...";
            DeleteJobsToolStripMenuItem.Click += DeleteJobsToolStripMenuItem_Click;
            // 
            // RestoreJobToolStripMenuItem
            // 
            RestoreJobToolStripMenuItem.Name = "RestoreJobToolStripMenuItem";
            RestoreJobToolStripMenuItem.Size = new Size(431, 22);
            RestoreJobToolStripMenuItem.Text = "Restore Job...";
            RestoreJobToolStripMenuItem.Click += RestoreJobToolStripMenuItem_Click;
            // 
            // ExportStylesToCurrentStylesheetToolStripMenuItem
            // 
            ExportStylesToCurrentStylesheetToolStripMenuItem.Name = "ExportStylesToCurrentStylesheetToolStripMenuItem";
            ExportStylesToCurrentStylesheetToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.E)));
            ExportStylesToCurrentStylesheetToolStripMenuItem.Size = new Size(431, 22);
            ExportStylesToCurrentStylesheetToolStripMenuItem.Text = "Export &Styles to Current.txt and ObjectStylesMasterDoc.idml";
            ExportStylesToCurrentStylesheetToolStripMenuItem.Click += ExportStylesToCurrentStylesheetToolStripMenuItem_Click;
            // 
            // ExportToUSFMToolStripMenuItem
            // 
            ExportToUSFMToolStripMenuItem.Name = "ExportToUSFMToolStripMenuItem";
            ExportToUSFMToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.U)));
            ExportToUSFMToolStripMenuItem.Size = new Size(431, 22);
            ExportToUSFMToolStripMenuItem.Text = "Export InDesign &Documents to Paratext project...";
            ExportToUSFMToolStripMenuItem.Click += ExportToUSFMToolStripMenuItem_Click;
            // 
            // createJobArchiveToolStripMenuItem
            // 
            createJobArchiveToolStripMenuItem.Name = "createJobArchiveToolStripMenuItem";
            createJobArchiveToolStripMenuItem.Size = new Size(431, 22);
            createJobArchiveToolStripMenuItem.Text = "Create Job Archive...";
            createJobArchiveToolStripMenuItem.Click += createJobArchiveToolStripMenuItem_Click;
            // 
            // ToolStripSeparator3
            // 
            ToolStripSeparator3.Name = "ToolStripSeparator3";
            ToolStripSeparator3.Size = new Size(428, 6);
            // 
            // SaveNoteFrameEditsSelectedPageToolStripMenuItem
            // 
            SaveNoteFrameEditsSelectedPageToolStripMenuItem.Name = "SaveNoteFrameEditsSelectedPageToolStripMenuItem";
            SaveNoteFrameEditsSelectedPageToolStripMenuItem.Size = new Size(431, 22);
            SaveNoteFrameEditsSelectedPageToolStripMenuItem.Text = "&Save Note Frame Edits - Selected Page";
            SaveNoteFrameEditsSelectedPageToolStripMenuItem.Click += SaveNoteFrameEditsSelectedPageToolStripMenuItem_Click;
            // 
            // SaveNoteFrameEditsAllPagesToolStripMenuItem
            // 
            SaveNoteFrameEditsAllPagesToolStripMenuItem.Name = "SaveNoteFrameEditsAllPagesToolStripMenuItem";
            SaveNoteFrameEditsAllPagesToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.N)));
            SaveNoteFrameEditsAllPagesToolStripMenuItem.Size = new Size(431, 22);
            SaveNoteFrameEditsAllPagesToolStripMenuItem.Text = "Save Note Frame Edits - All Pages";
            SaveNoteFrameEditsAllPagesToolStripMenuItem.Click += SaveNoteFrameEditsAllPagesToolStripMenuItem_Click;
            // 
            // SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem
            // 
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Name = "SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem";
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.C)));
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Size = new Size(431, 22);
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Text = "Save Note Frame Edits - All Pages/Continue to Next Book(s)";
            SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Click += SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem_Click;
            // 
            // EditToolStripMenuItem
            // 
            EditToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            EditAllChangesFilesToolStripMenuItem,
            ToolStripSeparator12,
            EditChangestxtToolStripMenuItem,
            EditUndoChangestxtToolStripMenuItem,
            EditFinalChangestxtToolStripMenuItem,
            EditHeaderChangestxtToolStripMenuItem,
            EditCaptionChangestxtToolStripMenuItem,
            ToolStripSeparator16,
            uiEditCurrentTxtToolStripMenuItem,
            uiEditCurrentTxtChildrenToolStripMenuItem,
            uiEditCurrentTxtAndChildrenToolStripMenuItem,
            ToolStripSeparator17,
            uiEditTemplateToolStripMenuItem,
            uiEditTemplateChildrenToolStripMenuItem,
            uiEditTemplateAndChildrenToolStripMenuItem});
            EditToolStripMenuItem.Name = "EditToolStripMenuItem";
            EditToolStripMenuItem.Size = new Size(180, 22);
            EditToolStripMenuItem.Text = "&Edit";
            EditToolStripMenuItem.DropDownOpening += EditToolStripMenuItem_DropDownOpening;
            // 
            // EditAllChangesFilesToolStripMenuItem
            // 
            EditAllChangesFilesToolStripMenuItem.Name = "EditAllChangesFilesToolStripMenuItem";
            EditAllChangesFilesToolStripMenuItem.Size = new Size(211, 22);
            EditAllChangesFilesToolStripMenuItem.Text = "Edit All Changes Files...";
            EditAllChangesFilesToolStripMenuItem.Click += EditAllChangesFilesToolStripMenuItem_Click;
            // 
            // ToolStripSeparator12
            // 
            ToolStripSeparator12.Name = "ToolStripSeparator12";
            ToolStripSeparator12.Size = new Size(208, 6);
            // 
            // ToolStripSeparator13
            // 
            ToolStripSeparator13.Name = "ToolStripSeparator13";
            ToolStripSeparator13.Size = new Size(208, 6);
            // 
            // EditChangestxtToolStripMenuItem
            // 
            EditChangestxtToolStripMenuItem.Name = "EditChangestxtToolStripMenuItem";
            EditChangestxtToolStripMenuItem.Size = new Size(211, 22);
            EditChangestxtToolStripMenuItem.Text = "Edit Changes.txt...";
            EditChangestxtToolStripMenuItem.Click += EditChangestxtToolStripMenuItem_Click;
            // 
            // EditUndoChangestxtToolStripMenuItem
            // 
            EditUndoChangestxtToolStripMenuItem.Name = "EditUndoChangestxtToolStripMenuItem";
            EditUndoChangestxtToolStripMenuItem.Size = new Size(211, 22);
            EditUndoChangestxtToolStripMenuItem.Text = "Edit UndoChanges.txt...";
            EditUndoChangestxtToolStripMenuItem.Click += EditUndoChangestxtToolStripMenuItem_Click;
            // 
            // EditFinalChangestxtToolStripMenuItem
            // 
            EditFinalChangestxtToolStripMenuItem.Name = "EditFinalChangestxtToolStripMenuItem";
            EditFinalChangestxtToolStripMenuItem.Size = new Size(211, 22);
            EditFinalChangestxtToolStripMenuItem.Text = "Edit FinalChanges.txt...";
            EditFinalChangestxtToolStripMenuItem.Click += EditFinalChangestxtToolStripMenuItem_Click;
            // 
            // EditHeaderChangestxtToolStripMenuItem
            // 
            EditHeaderChangestxtToolStripMenuItem.Name = "EditHeaderChangestxtToolStripMenuItem";
            EditHeaderChangestxtToolStripMenuItem.Size = new Size(211, 22);
            EditHeaderChangestxtToolStripMenuItem.Text = "Edit HeaderChanges.txt...";
            EditHeaderChangestxtToolStripMenuItem.Click += EditHeaderChangestxtToolStripMenuItem_Click;
            // 
            // EditCaptionChangestxtToolStripMenuItem
            // 
            EditCaptionChangestxtToolStripMenuItem.Name = "EditCaptionChangestxtToolStripMenuItem";
            EditCaptionChangestxtToolStripMenuItem.Size = new Size(211, 22);
            EditCaptionChangestxtToolStripMenuItem.Text = "Edit CaptionChanges.txt...";
            EditCaptionChangestxtToolStripMenuItem.Click += EditCaptionChangestxtToolStripMenuItem_Click;
            // 
            // ViewToolStripMenuItem
            // 
            ViewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            ShowIconsToolStripMenuItem,
            ChangeUserInterfaceToolStripMenuItem,
            RefreshToolStripMenuItem,
            uiShowSmallToolbarIconsToolStripMenuItem});
            ViewToolStripMenuItem.Name = "ViewToolStripMenuItem";
            ViewToolStripMenuItem.Size = new Size(180, 22);
            ViewToolStripMenuItem.Text = "&View";
            // 
            // ShowIconsToolStripMenuItem
            // 
            ShowIconsToolStripMenuItem.Checked = true;
            ShowIconsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            ShowIconsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            ShowIconsToolStripMenuItem.Name = "ShowIconsToolStripMenuItem";
            ShowIconsToolStripMenuItem.Size = new Size(254, 22);
            ShowIconsToolStripMenuItem.Text = "Show Icons";
            ShowIconsToolStripMenuItem.Click += ShowIconsToolStripMenuItem_Click;
            // 
            // ChangeUserInterfaceToolStripMenuItem
            // 
            ChangeUserInterfaceToolStripMenuItem.Name = "ChangeUserInterfaceToolStripMenuItem";
            ChangeUserInterfaceToolStripMenuItem.Size = new Size(254, 22);
            ChangeUserInterfaceToolStripMenuItem.Text = "Change User Interface Language...";
            ChangeUserInterfaceToolStripMenuItem.Click += LocalizationToolStripMenuItem_Click;
            // 
            // RefreshToolStripMenuItem
            // 
            RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem";
            RefreshToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.F5)));
            RefreshToolStripMenuItem.Size = new Size(254, 22);
            RefreshToolStripMenuItem.Text = "Refresh Toolbar Icons";
            RefreshToolStripMenuItem.Click += RefreshToolStripMenuItem_Click;
            // 
            // uiShowSmallToolbarIconsToolStripMenuItem
            // 
            uiShowSmallToolbarIconsToolStripMenuItem.Name = "uiShowSmallToolbarIconsToolStripMenuItem";
            uiShowSmallToolbarIconsToolStripMenuItem.Size = new Size(254, 22);
            uiShowSmallToolbarIconsToolStripMenuItem.Text = "Show Small Toolbar Icons";
            uiShowSmallToolbarIconsToolStripMenuItem.Click += showSmallToolbarIconsToolStripMenuItem_Click;
            // 
            // GoToToolStripMenuItem
            // 
            GoToToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            ChapterVerseToolStripMenuItem});
            GoToToolStripMenuItem.Name = "GoToToolStripMenuItem";
            GoToToolStripMenuItem.Size = new Size(180, 22);
            GoToToolStripMenuItem.Text = "&Go To";
            GoToToolStripMenuItem.DropDownOpening += GoToToolStripMenuItem_DropDownOpening;
            // 
            // ChapterVerseToolStripMenuItem
            // 
            ChapterVerseToolStripMenuItem.Name = "ChapterVerseToolStripMenuItem";
            ChapterVerseToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.G)));
            ChapterVerseToolStripMenuItem.Size = new Size(199, 22);
            ChapterVerseToolStripMenuItem.Text = "&Chapter/Verse...";
            ChapterVerseToolStripMenuItem.Click += ChapterVerseToolStripMenuItem_Click;
            // 
            // ToolsToolStripMenuItem
            // 
            ToolsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            ToolsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            CreateDiglotWhiteSpaceReportToolStripMenuItem,
            CreateIllustrationReportToolStripMenuItem,
            ViewIgnoredProblemsLogToolStripMenuItem,
            ToolStripSeparator7,
            AdjustIllustrationsToolStripMenuItem,
            IncreaseSizeOfIllustration,
            DecreaseSizeOfIllustration,
            LibraryManagerToolStripMenuItem,
            uiInsertReplaceTableOfContentsToolStripMenuItem,
            uiUpdateTableOfContentsToolStripMenuItem,
            uiReflectPagesInDocumentToolStripMenuItem,
            ToolStripSeparator11,
            uiCreateTemplateToolStripMenuItem,
            ToolStripSeparator13,
            OptionsToolStripMenuItem,
            JobSettingsandAdjustmentOverridesToolStripMenuItem,
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem,
            ToolStripSeparator10,
            DetermineInDesignFileVersionToolStripMenuItem,
            PrepareAndSubmitPODBundleToolStripMenuItem,
            ToolStripSeparator14,
            ScriptsToolStripMenuItem,
            InteractiveToolStripMenuItem});
            ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem";
            ToolsToolStripMenuItem.Size = new Size(180, 22);
            ToolsToolStripMenuItem.Text = "&Tools";
            ToolsToolStripMenuItem.DropDownOpening += ToolsToolStripMenuItem_DropDownOpening;
            // 
            // CreateDiglotWhiteSpaceReportToolStripMenuItem
            // 
            CreateDiglotWhiteSpaceReportToolStripMenuItem.Name = "CreateDiglotWhiteSpaceReportToolStripMenuItem";
            CreateDiglotWhiteSpaceReportToolStripMenuItem.Size = new Size(318, 22);
            CreateDiglotWhiteSpaceReportToolStripMenuItem.Text = "Create Diglot &White Space Report...";
            CreateDiglotWhiteSpaceReportToolStripMenuItem.Click += CreateDiglotWhiteSpaceReportToolStripMenuItem_Click;
            // 
            // CreateIllustrationReportToolStripMenuItem
            // 
            CreateIllustrationReportToolStripMenuItem.Name = "CreateIllustrationReportToolStripMenuItem";
            CreateIllustrationReportToolStripMenuItem.Size = new Size(318, 22);
            CreateIllustrationReportToolStripMenuItem.Text = "Create &Illustration Report";
            CreateIllustrationReportToolStripMenuItem.Click += CreateIllustrationReportToolStripMenuItem_Click;
            // 
            // ViewIgnoredProblemsLogToolStripMenuItem
            // 
            ViewIgnoredProblemsLogToolStripMenuItem.Name = "ViewIgnoredProblemsLogToolStripMenuItem";
            ViewIgnoredProblemsLogToolStripMenuItem.Size = new Size(318, 22);
            ViewIgnoredProblemsLogToolStripMenuItem.Text = "&View Ignored Problems Log...";
            ViewIgnoredProblemsLogToolStripMenuItem.Click += ViewIgnoredProblemsLogToolStripMenuItem_Click;
            // 
            // ToolStripSeparator7
            // 
            ToolStripSeparator7.Name = "ToolStripSeparator7";
            ToolStripSeparator7.Size = new Size(315, 6);
            // 
            // AdjustIllustrationsToolStripMenuItem
            // 
            AdjustIllustrationsToolStripMenuItem.Name = "AdjustIllustrationsToolStripMenuItem";
            AdjustIllustrationsToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.D)));
            AdjustIllustrationsToolStripMenuItem.Size = new Size(318, 22);
            AdjustIllustrationsToolStripMenuItem.Text = "A&djust Illustrations...";
            AdjustIllustrationsToolStripMenuItem.Click += AdjustIllustrationsToolStripMenuItem_Click;
            // 
            // IncreaseSizeOfIllustration
            // 
            IncreaseSizeOfIllustration.Name = "IncreaseSizeOfIllustration";
            IncreaseSizeOfIllustration.ShortcutKeys = ((Keys)((((Keys.RButton | Keys.MButton) | Keys.Space) | Keys.Control)));
            IncreaseSizeOfIllustration.Size = new Size(318, 22);
            IncreaseSizeOfIllustration.Text = "Increase Size Of Illustration";
            IncreaseSizeOfIllustration.Visible = false;
            IncreaseSizeOfIllustration.Click += IncreaseSizeOfIllustration_Click;
            // 
            // DecreaseSizeOfIllustration
            // 
            DecreaseSizeOfIllustration.Name = "DecreaseSizeOfIllustration";
            DecreaseSizeOfIllustration.ShortcutKeys = ((Keys)((((Keys.Back | Keys.Space) | Keys.Control))));
            DecreaseSizeOfIllustration.Size = new Size(318, 22);
            DecreaseSizeOfIllustration.Text = "Decrease Size Of Illustration";
            DecreaseSizeOfIllustration.Visible = false;
            DecreaseSizeOfIllustration.Click += DecreaseSizeOfIllustration_Click;
            // 
            // LibraryManagerToolStripMenuItem
            // 
            LibraryManagerToolStripMenuItem.Name = "LibraryManagerToolStripMenuItem";
            LibraryManagerToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.L)));
            LibraryManagerToolStripMenuItem.Size = new Size(318, 22);
            LibraryManagerToolStripMenuItem.Text = "Library Manager...";
            LibraryManagerToolStripMenuItem.Click += LibraryManagerToolStripMenuItem_Click;
            // 
            // uiInsertReplaceTableOfContentsToolStripMenuItem
            // 
            uiInsertReplaceTableOfContentsToolStripMenuItem.Name = "uiInsertReplaceTableOfContentsToolStripMenuItem";
            uiInsertReplaceTableOfContentsToolStripMenuItem.Size = new Size(318, 22);
            uiInsertReplaceTableOfContentsToolStripMenuItem.Text = "Insert / Replace Table of Contents...";
            uiInsertReplaceTableOfContentsToolStripMenuItem.Click += InsertReplaceTableOfContentsToolStripMenuItem_Click;
            // 
            // uiUpdateTableOfContentsToolStripMenuItem
            // 
            uiUpdateTableOfContentsToolStripMenuItem.Name = "uiUpdateTableOfContentsToolStripMenuItem";
            uiUpdateTableOfContentsToolStripMenuItem.Size = new Size(318, 22);
            uiUpdateTableOfContentsToolStripMenuItem.Text = "Update Table of Contents Page Numbers";
            uiUpdateTableOfContentsToolStripMenuItem.Click += updateTableOfContentsToolStripMenuItem_Click;
            // 
            // uiReflectPagesInDocumentToolStripMenuItem
            // 
            uiReflectPagesInDocumentToolStripMenuItem.Name = "uiReflectPagesInDocumentToolStripMenuItem";
            uiReflectPagesInDocumentToolStripMenuItem.Size = new Size(318, 22);
            uiReflectPagesInDocumentToolStripMenuItem.Text = "Reflect Pages in Document";
            uiReflectPagesInDocumentToolStripMenuItem.Click += reflectPagesInDocumentToolStripMenuItem_Click;
            // 
            // uiRenumberConditionalTextToolStripMenuItem
            // 
            uiRenumberConditionalTextToolStripMenuItem.Name = "uiRenumberConditionalTextToolStripMenuItem";
            uiRenumberConditionalTextToolStripMenuItem.Size = new Size(304, 22);
            uiRenumberConditionalTextToolStripMenuItem.Text = "Renumber Conditional Text...";
            uiRenumberConditionalTextToolStripMenuItem.Click += UiRenumberConditionalTextToolStripMenuItem_Click;
            // 
            // ToolStripSeparator11
            // 
            ToolStripSeparator11.Name = "ToolStripSeparator11";
            ToolStripSeparator11.Size = new Size(301, 6);
            // 
            // OptionsToolStripMenuItem
            // 
            OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem";
            OptionsToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Alt | Keys.O)));
            OptionsToolStripMenuItem.Size = new Size(318, 22);
            OptionsToolStripMenuItem.Text = "&Options...";
            OptionsToolStripMenuItem.Click += OptionsToolStripMenuItem_Click;
            // 
            // uiCreateTemplateToolStripMenuItem
            // 
            uiCreateTemplateToolStripMenuItem.Name = "uiCreateTemplateToolStripMenuItem";
            uiCreateTemplateToolStripMenuItem.Size = new Size(304, 22);
            uiCreateTemplateToolStripMenuItem.Text = "Create Template from Current Configuration...";
            uiCreateTemplateToolStripMenuItem.Click += UiCreateTemplateToolStripMenuItem_Click;
            // 
            // JobSettingsandAdjustmentOverridesToolStripMenuItem
            // 
            JobSettingsandAdjustmentOverridesToolStripMenuItem.Name = "JobSettingsandAdjustmentOverridesToolStripMenuItem";
            JobSettingsandAdjustmentOverridesToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl-J";
            JobSettingsandAdjustmentOverridesToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.J)));
            JobSettingsandAdjustmentOverridesToolStripMenuItem.Size = new Size(318, 22);
            JobSettingsandAdjustmentOverridesToolStripMenuItem.Text = "&Job Settings / Shrink-Expand Limits...";
            JobSettingsandAdjustmentOverridesToolStripMenuItem.Click += JobSettingsToolStripMenuItem_Click;
            // 
            // uiEnableToolbarKeyboardShortcutsToolStripMenuItem
            // 
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Name = "uiEnableToolbarKeyboardShortcutsToolStripMenuItem";
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Size = new Size(318, 22);
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Text = "Enable toolbar keyboard shortcuts";
            uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Click += enableToolbarKeyboardShortcutsToolStripMenuItem_Click;
            // 
            // ToolStripSeparator10
            // 
            ToolStripSeparator10.Name = "ToolStripSeparator10";
            ToolStripSeparator10.Size = new Size(315, 6);
            // 
            // DetermineInDesignFileVersionToolStripMenuItem
            // 
            DetermineInDesignFileVersionToolStripMenuItem.Name = "DetermineInDesignFileVersionToolStripMenuItem";
            DetermineInDesignFileVersionToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.F11)));
            DetermineInDesignFileVersionToolStripMenuItem.Size = new Size(318, 22);
            DetermineInDesignFileVersionToolStripMenuItem.Text = "Report InDesign File Version...";
            DetermineInDesignFileVersionToolStripMenuItem.Click += DetermineInDesignFileVersionToolStripMenuItem_Click;
            // 
            // PrepareAndSubmitPODBundleToolStripMenuItem
            // 
            PrepareAndSubmitPODBundleToolStripMenuItem.Name = "PrepareAndSubmitPODBundleToolStripMenuItem";
            PrepareAndSubmitPODBundleToolStripMenuItem.Size = new Size(318, 22);
            PrepareAndSubmitPODBundleToolStripMenuItem.Text = "Prepare and Submit POD Bundle...";
            PrepareAndSubmitPODBundleToolStripMenuItem.Visible = false;
            PrepareAndSubmitPODBundleToolStripMenuItem.Click += PrepareAndSubmitPODBundleToolStripMenuItem_Click;
            // 
            // ScriptsToolStripMenuItem
            // 
            ScriptsToolStripMenuItem.Name = "ScriptsToolStripMenuItem";
            ScriptsToolStripMenuItem.Size = new Size(304, 22);
            ScriptsToolStripMenuItem.Text = "Run Script...";
            ScriptsToolStripMenuItem.Visible = false;
            ScriptsToolStripMenuItem.Click += ScriptsToolStripMenuItem_Click;
            // 
            // InteractiveToolStripMenuItem
            // 
            InteractiveToolStripMenuItem.Name = "InteractiveToolStripMenuItem";
            InteractiveToolStripMenuItem.Size = new Size(304, 22);
            InteractiveToolStripMenuItem.Text = "Interactive...";
            InteractiveToolStripMenuItem.Visible = false;
            InteractiveToolStripMenuItem.Click += InteractiveToolStripMenuItem_Click;
            // 
            // HelpToolStripMenuItem
            // 
            HelpToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            HelpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            WhatsNewToolStripMenuItem,
            UserManualToolStripMenuItem,
            MeasurementUnitsToolStripMenuItem,
            showHelpTextsToolStripMenuItem,
            ToolStripSeparator5,
            ReportAProblemToolStripMenuItem,
            BackupJobToolStripMenuItem,
            ToolStripSeparator6,
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem,
            CheckForUpdatesToolStripMenuItem,
            updateEmailAddressToolStripMenuItem,
            AboutToolStripMenuItem,
            AdvancedToolStripMenuItem,
            uiSupportersToolStripMenuItem});
            HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
            HelpToolStripMenuItem.Size = new Size(180, 22);
            HelpToolStripMenuItem.Text = "&Help";
            HelpToolStripMenuItem.DropDownOpening += HelpToolStripMenuItem_DropDownOpening;
            // 
            // WhatsNewToolStripMenuItem
            // 
            WhatsNewToolStripMenuItem.Name = "WhatsNewToolStripMenuItem";
            WhatsNewToolStripMenuItem.Size = new Size(298, 22);
            WhatsNewToolStripMenuItem.Text = "What's New...";
            WhatsNewToolStripMenuItem.Click += WhatsNewToolStripMenuItem_Click;
            // 
            // UserManualToolStripMenuItem
            // 
            UserManualToolStripMenuItem.Name = "UserManualToolStripMenuItem";
            UserManualToolStripMenuItem.Size = new Size(298, 22);
            UserManualToolStripMenuItem.Text = "&User Manual...";
            UserManualToolStripMenuItem.Click += UserManualStripMenuItem_Click;
            // 
            // MeasurementUnitsToolStripMenuItem
            // 
            MeasurementUnitsToolStripMenuItem.Name = "MeasurementUnitsToolStripMenuItem";
            MeasurementUnitsToolStripMenuItem.Size = new Size(298, 22);
            MeasurementUnitsToolStripMenuItem.Text = "Help on Measurement Units...";
            MeasurementUnitsToolStripMenuItem.Click += MeasurementUnitsToolStripMenuItem_Click;
            // 
            // showHelpTextsToolStripMenuItem
            // 
            showHelpTextsToolStripMenuItem.Name = "showHelpTextsToolStripMenuItem";
            showHelpTextsToolStripMenuItem.Size = new Size(298, 22);
            showHelpTextsToolStripMenuItem.Text = "Show Help Texts";
            showHelpTextsToolStripMenuItem.Click += showHelpTextsToolStripMenuItem_Click;
            // 
            // ToolStripSeparator5
            // 
            ToolStripSeparator5.Name = "ToolStripSeparator5";
            ToolStripSeparator5.Size = new Size(295, 6);
            // 
            // ReportAProblemToolStripMenuItem
            // 
            ReportAProblemToolStripMenuItem.Name = "ReportAProblemToolStripMenuItem";
            ReportAProblemToolStripMenuItem.Size = new Size(298, 22);
            ReportAProblemToolStripMenuItem.Text = "Report a Problem...";
            ReportAProblemToolStripMenuItem.Click += ReportAProblemToolStripMenuItem_Click;
            // 
            // BackupJobToolStripMenuItem
            // 
            BackupJobToolStripMenuItem.Name = "BackupJobToolStripMenuItem";
            BackupJobToolStripMenuItem.Size = new Size(298, 22);
            BackupJobToolStripMenuItem.Text = "Create Debug Backup...";
            BackupJobToolStripMenuItem.Click += BackupJobToolStripMenuItem_Click;
            // 
            // ToolStripSeparator6
            // 
            ToolStripSeparator6.Name = "ToolStripSeparator6";
            ToolStripSeparator6.Size = new Size(295, 6);
            // 
            // AutomaticallyUpdatePublishingAssistantToolStripMenuItem
            // 
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Name = "AutomaticallyUpdatePublishingAssistantToolStripMenuItem";
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Size = new Size(298, 22);
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Text = "Automatically Update Publishing Assistant";
            AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Click += AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click;
            // 
            // CheckForUpdatesToolStripMenuItem
            // 
            CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem";
            CheckForUpdatesToolStripMenuItem.Size = new Size(298, 22);
            CheckForUpdatesToolStripMenuItem.Text = "Check for Program Updates";
            CheckForUpdatesToolStripMenuItem.Click += CheckForUpdatesToolStripMenuItem_Click;
            // 
            // updateEmailAddressToolStripMenuItem
            // 
            updateEmailAddressToolStripMenuItem.Name = "updateEmailAddressToolStripMenuItem";
            updateEmailAddressToolStripMenuItem.Size = new Size(298, 22);
            updateEmailAddressToolStripMenuItem.Text = "Update Email Address...";
            updateEmailAddressToolStripMenuItem.Click += updateEmailAddressToolStripMenuItem_Click;
            // 
            // AboutToolStripMenuItem
            // 
            AboutToolStripMenuItem.Name = "AboutToolStripMenuItem";
            AboutToolStripMenuItem.Size = new Size(298, 22);
            AboutToolStripMenuItem.Text = "&About Publishing Assistant...";
            AboutToolStripMenuItem.Click += AboutToolStripMenuItem_Click;
            // 
            // AdvancedToolStripMenuItem
            // 
            AdvancedToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            ReleaseStageToolStripMenuItem,
            ToolStripSeparator9,
            ViewTraceLogToolStripMenuItem,
            UserEditDocumentMetadataToolStripMenuItem,
            ToolStripSeparator8,
            ProduceAugmentedRealityJSONToolStripMenuItem,
            ResetIllustrationTagsToolStripMenuItem,
            uiExperimentalRubyToolStripMenuItem,
            uiSalvageDocumentToolStripMenuItem,
            uiRebuildFontCatalogToolStripMenuItem,
            uiQuickRebuildFontCatalogToolStripMenuItem,
            uiRenumberConditionalTextToolStripMenuItem});
            AdvancedToolStripMenuItem.Name = "AdvancedToolStripMenuItem";
            AdvancedToolStripMenuItem.Size = new Size(298, 22);
            AdvancedToolStripMenuItem.Text = "Advanced";
            // 
            // ReleaseStageToolStripMenuItem
            // 
            ReleaseStageToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            uiReleaseStageNormal,
            uiReleaseStageBeta});
            ReleaseStageToolStripMenuItem.Name = "ReleaseStageToolStripMenuItem";
            ReleaseStageToolStripMenuItem.Size = new Size(253, 22);
            ReleaseStageToolStripMenuItem.Text = "Release Stage";
            ReleaseStageToolStripMenuItem.DropDownOpening += releaseStageToolStripMenuItem_DropDownOpening;
            // 
            // uiReleaseStageNormal
            // 
            uiReleaseStageNormal.Name = "uiReleaseStageNormal";
            uiReleaseStageNormal.Size = new Size(242, 22);
            uiReleaseStageNormal.Text = "Normal";
            uiReleaseStageNormal.Click += uiReleaseStageNormal_Click;
            // 
            // uiReleaseStageBeta
            // 
            uiReleaseStageBeta.Name = "uiReleaseStageBeta";
            uiReleaseStageBeta.Size = new Size(242, 22);
            uiReleaseStageBeta.Text = "Pre-release (for advanced users)";
            uiReleaseStageBeta.Click += uiReleaseStageBeta_Click;
            // 
            // ToolStripSeparator9
            // 
            ToolStripSeparator9.Name = "ToolStripSeparator9";
            ToolStripSeparator9.Size = new Size(250, 6);
            // 
            // ViewTraceLogToolStripMenuItem
            // 
            ViewTraceLogToolStripMenuItem.Name = "ViewTraceLogToolStripMenuItem";
            ViewTraceLogToolStripMenuItem.Size = new Size(253, 22);
            ViewTraceLogToolStripMenuItem.Text = "View Trace Log...";
            ViewTraceLogToolStripMenuItem.Click += ViewTraceLogToolStripMenuItem_Click;
            // 
            // UserEditDocumentMetadataToolStripMenuItem
            // 
            UserEditDocumentMetadataToolStripMenuItem.Name = "UserEditDocumentMetadataToolStripMenuItem";
            UserEditDocumentMetadataToolStripMenuItem.Size = new Size(253, 22);
            UserEditDocumentMetadataToolStripMenuItem.Text = "Edit Document Metadata...";
            UserEditDocumentMetadataToolStripMenuItem.Click += UserEditDocumentMetadataToolStripMenuItem_Click;
            // 
            // ToolStripSeparator8
            // 
            ToolStripSeparator8.Name = "ToolStripSeparator8";
            ToolStripSeparator8.Size = new Size(250, 6);
            // 
            // ProduceAugmentedRealityJSONToolStripMenuItem
            // 
            ProduceAugmentedRealityJSONToolStripMenuItem.Name = "ProduceAugmentedRealityJSONToolStripMenuItem";
            ProduceAugmentedRealityJSONToolStripMenuItem.Size = new Size(253, 22);
            ProduceAugmentedRealityJSONToolStripMenuItem.Text = "Produce Augmented Reality JSON";
            ProduceAugmentedRealityJSONToolStripMenuItem.Click += ProduceAugmentedRealityJSONToolStripMenuItem_Click;
            // 
            // ResetIllustrationTagsToolStripMenuItem
            // 
            ResetIllustrationTagsToolStripMenuItem.Name = "ResetIllustrationTagsToolStripMenuItem";
            ResetIllustrationTagsToolStripMenuItem.Size = new Size(253, 22);
            ResetIllustrationTagsToolStripMenuItem.Text = "Reset Illustration Tags";
            ResetIllustrationTagsToolStripMenuItem.Click += ResetIllustrationTags_Click;
            // 
            // uiExperimentalRubyToolStripMenuItem
            // 
            uiExperimentalRubyToolStripMenuItem.Name = "uiExperimentalRubyToolStripMenuItem";
            uiExperimentalRubyToolStripMenuItem.Size = new Size(253, 22);
            uiExperimentalRubyToolStripMenuItem.Text = "Experimental Ruby";
            uiExperimentalRubyToolStripMenuItem.Click += experimentalRubyToolStripMenuItem_Click;
            // 
            // uiSalvageDocumentToolStripMenuItem
            // 
            uiSalvageDocumentToolStripMenuItem.Name = "uiSalvageDocumentToolStripMenuItem";
            uiSalvageDocumentToolStripMenuItem.Size = new Size(253, 22);
            uiSalvageDocumentToolStripMenuItem.Text = "Salvage Corrupted Document";
            uiSalvageDocumentToolStripMenuItem.Click += uiSalvageDocumentToolStripMenuItem_Click;
            // 
            // uiSupportersToolStripMenuItem
            // 
            uiSupportersToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            uiRestoreBackupToolStripMenuItem,
            uiAdvancedEditDocumentMetadataToolStripMenuItem,
            uiHighlightViolationsToolStripMenuItem,
            uiThrowExceptionToolStripMenuItem,
            toolStripMenuItem3,
            uiCreateSRServerReportToolStripMenuItem,
            uiDeleteSRJobToolStripMenuItem,
            uiDeleteSRCatalogToolStripMenuItem,
            uiAddMissingCatalogLinksToolStripMenuItem,
            uiBackupSRServerDataToolStripMenuItem});
            uiSupportersToolStripMenuItem.Name = "uiSupportersToolStripMenuItem";
            uiSupportersToolStripMenuItem.Size = new Size(298, 22);
            uiSupportersToolStripMenuItem.Text = "Supporters";
            // 
            // uiRestoreBackupToolStripMenuItem
            // 
            uiRestoreBackupToolStripMenuItem.Name = "uiRestoreBackupToolStripMenuItem";
            uiRestoreBackupToolStripMenuItem.ShortcutKeys = ((Keys)((((Keys.R | Keys.Shift) | Keys.Control) | Keys.Alt)));
            uiRestoreBackupToolStripMenuItem.Size = new Size(371, 22);
            uiRestoreBackupToolStripMenuItem.Text = "Restore Debug Backup (Dangerous)...";
            uiRestoreBackupToolStripMenuItem.Click += RestoreBackupToolStripMenuItem_Click;
            // 
            // uiAdvancedEditDocumentMetadataToolStripMenuItem
            // 
            uiAdvancedEditDocumentMetadataToolStripMenuItem.Name = "uiAdvancedEditDocumentMetadataToolStripMenuItem";
            uiAdvancedEditDocumentMetadataToolStripMenuItem.ShortcutKeys = ((Keys)((((Keys.M | Keys.Shift) | Keys.Control) | Keys.Alt)));
            uiAdvancedEditDocumentMetadataToolStripMenuItem.Size = new Size(371, 22);
            uiAdvancedEditDocumentMetadataToolStripMenuItem.Text = "Advanced Edit Document Metadata...";
            uiAdvancedEditDocumentMetadataToolStripMenuItem.Click += AdvancedEditDocumentMetadataToolStripMenuItem_Click;
            // 
            // uiHighlightViolationsToolStripMenuItem
            // 
            uiHighlightViolationsToolStripMenuItem.Name = "uiHighlightViolationsToolStripMenuItem";
            uiHighlightViolationsToolStripMenuItem.ShortcutKeys = ((Keys)((((Keys.H | Keys.Shift) | Keys.Control) | Keys.Alt)));
            uiHighlightViolationsToolStripMenuItem.Size = new Size(371, 22);
            uiHighlightViolationsToolStripMenuItem.Text = "Highlight Violations";
            uiHighlightViolationsToolStripMenuItem.Click += HighlightViolationsToolStripMenuItem_Click;
            // 
            // uiThrowExceptionToolStripMenuItem
            // 
            uiThrowExceptionToolStripMenuItem.Name = "uiThrowExceptionToolStripMenuItem";
            uiThrowExceptionToolStripMenuItem.ShortcutKeys = ((Keys)((((Keys.X | Keys.Shift) | Keys.Control) | Keys.Alt)));
            uiThrowExceptionToolStripMenuItem.Size = new Size(371, 22);
            uiThrowExceptionToolStripMenuItem.Text = "Throw Exception...";
            uiThrowExceptionToolStripMenuItem.Click += ThrowExceptionToolStripMenuItem_Click;
            // 
            // toolStripMenuItem3
            // 
            toolStripMenuItem3.Name = "toolStripMenuItem3";
            toolStripMenuItem3.Size = new Size(368, 6);
            // 
            // uiCreateSRServerReportToolStripMenuItem
            // 
            uiCreateSRServerReportToolStripMenuItem.Name = "uiCreateSRServerReportToolStripMenuItem";
            uiCreateSRServerReportToolStripMenuItem.Size = new Size(371, 22);
            uiCreateSRServerReportToolStripMenuItem.Text = "Create S/R Server Report";
            uiCreateSRServerReportToolStripMenuItem.Click += createSRServerReportToolStripMenuItem_Click;
            // 
            // uiDeleteSRJobToolStripMenuItem
            // 
            uiDeleteSRJobToolStripMenuItem.Name = "uiDeleteSRJobToolStripMenuItem";
            uiDeleteSRJobToolStripMenuItem.Size = new Size(371, 22);
            uiDeleteSRJobToolStripMenuItem.Text = "Delete S/R Job from server...";
            uiDeleteSRJobToolStripMenuItem.Click += deleteSRJobToolStripMenuItem_Click;
            // 
            // uiDeleteSRCatalogToolStripMenuItem
            // 
            uiDeleteSRCatalogToolStripMenuItem.Name = "uiDeleteSRCatalogToolStripMenuItem";
            uiDeleteSRCatalogToolStripMenuItem.Size = new Size(371, 22);
            uiDeleteSRCatalogToolStripMenuItem.Text = "Delete S/R Catalog from server...";
            uiDeleteSRCatalogToolStripMenuItem.Click += deleteSRCatalogToolStripMenuItem_Click;
            // 
            // uiAddMissingCatalogLinksToolStripMenuItem
            // 
            uiAddMissingCatalogLinksToolStripMenuItem.Name = "uiAddMissingCatalogLinksToolStripMenuItem";
            uiAddMissingCatalogLinksToolStripMenuItem.Size = new Size(371, 22);
            uiAddMissingCatalogLinksToolStripMenuItem.Text = "Add Missing S/R Catalog Links";
            uiAddMissingCatalogLinksToolStripMenuItem.Click += AddMissingCatalogLinksToolStripMenuItem_Click;
            // 
            // uiBackupSRServerDataToolStripMenuItem
            // 
            uiBackupSRServerDataToolStripMenuItem.Name = "uiBackupSRServerDataToolStripMenuItem";
            uiBackupSRServerDataToolStripMenuItem.Size = new Size(244, 22);
            uiBackupSRServerDataToolStripMenuItem.Text = "Backup S/R Server Data...";
            uiBackupSRServerDataToolStripMenuItem.Click += BackupSRServerDataToolStripMenuItem_Click;
            // 
            // ToolStripSeparator4
            // 
            ToolStripSeparator4.Name = "ToolStripSeparator4";
            ToolStripSeparator4.Size = new Size(177, 6);
            // 
            // ExitToolStripMenuItem
            // 
            ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
            ExitToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.Q)));
            ExitToolStripMenuItem.Size = new Size(180, 22);
            ExitToolStripMenuItem.Text = "&Quit";
            ExitToolStripMenuItem.Click += ExitToolStripMenuItem_Click;
            // 
            // uiMenuStrip
            // 
            uiMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            FileToolStripMenuItem,
            EditToolStripMenuItem,
            ViewToolStripMenuItem,
            GoToToolStripMenuItem,
            ToolsToolStripMenuItem,
            HelpToolStripMenuItem,
            ToolStripSeparator4,
            ExitToolStripMenuItem});
            uiMenuStrip.Name = "uiMenuStrip";
            uiMenuStrip.Size = new Size(181, 186);
            uiMenuStrip.Closed += contextMenuStrip1_Closed;
            uiMenuStrip.Opened += MenuToolStripMenuItem_DropDownOpened;
            // 
            // uiRebuildFontCatalogToolStripMenuItem
            // 
            uiRebuildFontCatalogToolStripMenuItem.Name = "uiRebuildFontCatalogToolStripMenuItem";
            uiRebuildFontCatalogToolStripMenuItem.Size = new Size(253, 22);
            uiRebuildFontCatalogToolStripMenuItem.Text = "Rebuild Font Catalog (Thorough)";
            uiRebuildFontCatalogToolStripMenuItem.Click += rebuildFontCatalogToolStripMenuItem_Click;
            // 
            // uiQuickRebuildFontCatalogToolStripMenuItem
            // 
            uiQuickRebuildFontCatalogToolStripMenuItem.Name = "uiQuickRebuildFontCatalogToolStripMenuItem";
            uiQuickRebuildFontCatalogToolStripMenuItem.Size = new Size(253, 22);
            uiQuickRebuildFontCatalogToolStripMenuItem.Text = "Rebuild Font Catalog (Quick)";
            uiQuickRebuildFontCatalogToolStripMenuItem.Click += quickRebuildFontCatalogToolStripMenuItem_Click;
            // 
            // uiEditCurrentTxtToolStripMenuItem
            // 
            uiEditCurrentTxtToolStripMenuItem.Name = "uiEditCurrentTxtToolStripMenuItem";
            uiEditCurrentTxtToolStripMenuItem.Size = new Size(210, 22);
            uiEditCurrentTxtToolStripMenuItem.Text = "Edit Current.txt";
            uiEditCurrentTxtToolStripMenuItem.Click += uiEditCurrentTxtToolStripMenuItem_Click;
            // 
            // uiEditCurrentTxtChildrenToolStripMenuItem
            // 
            uiEditCurrentTxtChildrenToolStripMenuItem.Name = "uiEditCurrentTxtChildrenToolStripMenuItem";
            uiEditCurrentTxtChildrenToolStripMenuItem.Size = new Size(210, 22);
            uiEditCurrentTxtChildrenToolStripMenuItem.Text = "Edit Current.txt Children";
            uiEditCurrentTxtChildrenToolStripMenuItem.Click += uiEditCurrentTxtChildrenToolStripMenuItem_Click;
            // 
            // uiEditCurrentTxtAndChildrenToolStripMenuItem
            // 
            uiEditCurrentTxtAndChildrenToolStripMenuItem.Name = "uiEditCurrentTxtAndChildrenToolStripMenuItem";
            uiEditCurrentTxtAndChildrenToolStripMenuItem.Size = new Size(210, 22);
            uiEditCurrentTxtAndChildrenToolStripMenuItem.Text = "Edit Current.txt And Children";
            uiEditCurrentTxtAndChildrenToolStripMenuItem.Click += uiEditCurrentTxtAndChildrenToolStripMenuItem_Click;
            // 
            // uiEditTemplateToolStripMenuItem
            // 
            uiEditTemplateToolStripMenuItem.Name = "uiEditTemplateToolStripMenuItem";
            uiEditTemplateToolStripMenuItem.Size = new Size(210, 22);
            uiEditTemplateToolStripMenuItem.Text = "Edit Template";
            uiEditTemplateToolStripMenuItem.Click += uiEditTemplateToolStripMenuItem_Click;
            // 
            // uiEditTemplateChildrenToolStripMenuItem
            // 
            uiEditTemplateChildrenToolStripMenuItem.Name = "uiEditTemplateChildrenToolStripMenuItem";
            uiEditTemplateChildrenToolStripMenuItem.Size = new Size(210, 22);
            uiEditTemplateChildrenToolStripMenuItem.Text = "Edit Template Children";
            uiEditTemplateChildrenToolStripMenuItem.Click += uiEditTemplateChildrenToolStripMenuItem_Click;
            // 
            // uiEditTemplateAndChildrenToolStripMenuItem
            // 
            uiEditTemplateAndChildrenToolStripMenuItem.Name = "uiEditTemplateAndChildrenToolStripMenuItem";
            uiEditTemplateAndChildrenToolStripMenuItem.Size = new Size(210, 22);
            uiEditTemplateAndChildrenToolStripMenuItem.Text = "Edit Template And Children";
            uiEditTemplateAndChildrenToolStripMenuItem.Click += uiEditTemplateAndChildrenToolStripMenuItem_Click;
            // 
            // uiOpenJobFolderToolStripMenuItem
            // 
            uiOpenJobFolderToolStripMenuItem.Name = "uiOpenJobFolderToolStripMenuItem";
            uiOpenJobFolderToolStripMenuItem.Size = new Size(430, 22);
            uiOpenJobFolderToolStripMenuItem.Text = "Open Job Folder";
            uiOpenJobFolderToolStripMenuItem.Click += uiOpenJobFolderToolStripMenuItem_Click;
            // 
            // uiOpenProjectFolderToolStripMenuItem
            // 
            uiOpenProjectFolderToolStripMenuItem.Name = "uiOpenProjectFolderToolStripMenuItem";
            uiOpenProjectFolderToolStripMenuItem.Size = new Size(430, 22);
            uiOpenProjectFolderToolStripMenuItem.Text = "Open Project Folder";
            uiOpenProjectFolderToolStripMenuItem.Click += uiOpenProjectFolderToolStripMenuItem_Click;
            // 
            // uiOpenTemplateFolderToolStripMenuItem
            // 
            uiOpenTemplateFolderToolStripMenuItem.Name = "uiOpenTemplateFolderToolStripMenuItem";
            uiOpenTemplateFolderToolStripMenuItem.Size = new Size(430, 22);
            uiOpenTemplateFolderToolStripMenuItem.Text = "Open Template Folder";
            uiOpenTemplateFolderToolStripMenuItem.Click += uiOpenTemplateFolderToolStripMenuItem_Click;
            // 
            // PublishingAssistantForm
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            AutoSize = true;
            AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(120, 506);
            Controls.Add(uiMainTableLayoutPanel);
            Font = new Font("Segoe UI", 9F);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            KeyPreview = true;
            MaximizeBox = false;
            Name = "PublishingAssistantForm";
            Text = "Publishing Assistant";
            TopMost = true;
            FormClosed += PublishingAssistantForm_FormClosed;
            Load += PublishingAssistantForm_Load;
            Shown += PublishingAssistantForm_Shown;
            KeyDown += PublishingAssistantForm_KeyDown;
            uiMainTableLayoutPanel.ResumeLayout(false);
            uiMainTableLayoutPanel.PerformLayout();
            uiMenuStrip.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
