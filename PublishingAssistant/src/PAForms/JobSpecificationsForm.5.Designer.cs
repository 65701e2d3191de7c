#pragma warning disable 108

namespace PublishingAssistant.PAForms
{
    partial class JobSpecificationsForm
    {
        private void InitializeComponentPart12()
        {
            this.textBoxPrimaryPageNumSource.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.textBoxPrimaryPageNumSource.Name = "textBoxPrimaryPageNumSource";
            this.textBoxPrimaryPageNumSource.Size = new System.Drawing.Size(165, 23);
            this.textBoxPrimaryPageNumSource.TabIndex = 11;
            //
            // menuStripForm
            //
            this.menuStripForm.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.menuStripForm.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.fileToolStripMenuItem,
            this.editToolStripMenuItem,
            this.uiViewToolStripMenuItem,
            this.toolsToolStripMenuItem,
            this.helpToolStripMenuItem});
            this.menuStripForm.Location = new System.Drawing.Point(0, 0);
            this.menuStripForm.Name = "menuStripForm";
            this.menuStripForm.Size = new System.Drawing.Size(1008, 24);
            this.menuStripForm.TabIndex = 1;
            this.menuStripForm.Text = "menuStrip1";
            // 
            // fileToolStripMenuItem
            // 
            this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.saveToolStripMenuItem,
            this.toolStripMenuItem1,
            this.sendReceiveToolStripMenuItem,
            this.toolStripSeparator1,
            this.deleteJobsToolStripMenuItem,
            this.migrateJobToolStripMenuItem,
            this.copyJobToolStripMenuItem,
            this.uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem,
            this.toolStripMenuItem2,
            this.uiOpenJobFolderToolStripMenuItem,
            this.uiOpenProjectFolderToolStripMenuItem,
            this.uiOpenTemplateFolderToolStripMenuItem,
            this.toolStripSeparator2,
            this.exitPublishingAssistantProgramToolStripMenuItem,
            this.closeToolStripMenuItem});
            this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
            this.fileToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
            this.fileToolStripMenuItem.Text = "&File";
            this.fileToolStripMenuItem.DropDownOpening += new System.EventHandler(this.FileToolStripMenuItem_DropDownOpening);
            // 
            // saveToolStripMenuItem
            // 
            this.saveToolStripMenuItem.Name = "saveToolStripMenuItem";
            this.saveToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.saveToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.saveToolStripMenuItem.Text = "&Save";
            this.saveToolStripMenuItem.Click += new System.EventHandler(this.SaveToolStripMenuItem_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(385, 6);
            // 
            // sendReceiveToolStripMenuItem
            // 
            this.sendReceiveToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.userPermissionsToolStripMenuItem,
            this.uiSendReceiveThisJobToolStripMenuItem,
            this.uiSendReceiveThisJobForceUpdateToolStripMenuItem,
            this.toolStripMenuItem10,
            this.uiGetNewJobForProjectToolStripMenuItem});
            this.sendReceiveToolStripMenuItem.Name = "sendReceiveToolStripMenuItem";
            this.sendReceiveToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.sendReceiveToolStripMenuItem.Text = "Send/Receive";
            // 
            // userPermissionsToolStripMenuItem
            // 
            this.userPermissionsToolStripMenuItem.Name = "userPermissionsToolStripMenuItem";
            this.userPermissionsToolStripMenuItem.Size = new System.Drawing.Size(305, 22);
            this.userPermissionsToolStripMenuItem.Text = "User permissions...";
            this.userPermissionsToolStripMenuItem.Click += new System.EventHandler(this.userPermissionsToolStripMenuItem_Click);
            // 
            // uiSendReceiveThisJobToolStripMenuItem
            // 
            this.uiSendReceiveThisJobToolStripMenuItem.Name = "uiSendReceiveThisJobToolStripMenuItem";
            this.uiSendReceiveThisJobToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.R)));
            this.uiSendReceiveThisJobToolStripMenuItem.Size = new System.Drawing.Size(305, 22);
            this.uiSendReceiveThisJobToolStripMenuItem.Text = "Send/Receive this job...";
            this.uiSendReceiveThisJobToolStripMenuItem.Click += new System.EventHandler(this.sendReceiveThisJobToolStripMenuItem_Click);
            // 
            // uiSendReceiveThisJobForceUpdateToolStripMenuItem
            // 
            this.uiSendReceiveThisJobForceUpdateToolStripMenuItem.Name = "uiSendReceiveThisJobForceUpdateToolStripMenuItem";
            this.uiSendReceiveThisJobForceUpdateToolStripMenuItem.Size = new System.Drawing.Size(305, 22);
            this.uiSendReceiveThisJobForceUpdateToolStripMenuItem.Text = "Overwrite this job from the cloud repository";
            this.uiSendReceiveThisJobForceUpdateToolStripMenuItem.Click += new System.EventHandler(this.sendReceiveThisJobForceUpdateToolStripMenuItem_Click);
            // 
            // toolStripMenuItem10
            // 
            this.toolStripMenuItem10.Name = "toolStripMenuItem10";
            this.toolStripMenuItem10.Size = new System.Drawing.Size(302, 6);
            // 
            // uiGetNewJobForProjectToolStripMenuItem
            // 
            this.uiGetNewJobForProjectToolStripMenuItem.Name = "uiGetNewJobForProjectToolStripMenuItem";
            this.uiGetNewJobForProjectToolStripMenuItem.Size = new System.Drawing.Size(305, 22);
            this.uiGetNewJobForProjectToolStripMenuItem.Text = "Get new job for <Project>";
            this.uiGetNewJobForProjectToolStripMenuItem.Click += new System.EventHandler(this.getNewJobForProjectToolStripMenuItem_Click);
            this.uiGetNewJobForProjectToolStripMenuItem.Paint += new System.Windows.Forms.PaintEventHandler(this.getNewJobForProjectToolStripMenuItem_VisibleChanged);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(385, 6);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(385, 6);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(385, 6);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(385, 6);
            // 
            // deleteJobsToolStripMenuItem
            // 
            this.deleteJobsToolStripMenuItem.Name = "deleteJobsToolStripMenuItem";
            this.deleteJobsToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.deleteJobsToolStripMenuItem.Text = "Archive or Delete Job...";
            this.deleteJobsToolStripMenuItem.Click += new System.EventHandler(this.DeleteJobToolStripMenuItem_Click);
            // 
            // migrateJobToolStripMenuItem
            // 
            this.migrateJobToolStripMenuItem.Name = "migrateJobToolStripMenuItem";
            this.migrateJobToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.migrateJobToolStripMenuItem.Text = "Migrate PA Job...";
            this.migrateJobToolStripMenuItem.Click += new System.EventHandler(this.MigrateJobToolStripMenuItem_Click);
            // 
            // copyJobToolStripMenuItem
            // 
            this.copyJobToolStripMenuItem.Name = "copyJobToolStripMenuItem";
            this.copyJobToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.copyJobToolStripMenuItem.Text = "Copy Job...";
            this.copyJobToolStripMenuItem.Click += new System.EventHandler(this.CopyJobToolStripMenuItem_Click);
            // 
            // uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem
            // 
            this.uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem.Name = "uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem";
            this.uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem.Text = "Export Styles to current.txt and ObjectStylesMasterDoc.idml";
            this.uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem.Click += new System.EventHandler(this.exportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem_Click);
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(385, 6);
            // 
            // exitPublishingAssistantProgramToolStripMenuItem
            // 
            this.exitPublishingAssistantProgramToolStripMenuItem.Name = "exitPublishingAssistantProgramToolStripMenuItem";
            this.exitPublishingAssistantProgramToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Q)));
            this.exitPublishingAssistantProgramToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.exitPublishingAssistantProgramToolStripMenuItem.Text = "&Quit Publishing Assistant";
            this.exitPublishingAssistantProgramToolStripMenuItem.Click += new System.EventHandler(this.ExitToolStripMenuItem_Click);
            // 
            // closeToolStripMenuItem
            // 
            this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
            this.closeToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.W)));
            this.closeToolStripMenuItem.Size = new System.Drawing.Size(388, 22);
            this.closeToolStripMenuItem.Text = "&Close";
            this.closeToolStripMenuItem.Click += new System.EventHandler(this.CloseToolStripMenuItem_Click);
            // 
            // editToolStripMenuItem
            // 
            this.editToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.editAllChangesFilesToolStripMenuItem,
            this.toolStripMenuItem3,
            this.editChangestxtToolStripMenuItem,
            this.editUndoChangestxtToolStripMenuItem,
            this.editFinalChangestxtToolStripMenuItem,
            this.editHeaderChangestxtToolStripMenuItem,
            this.editCaptionChangestxtToolStripMenuItem,
            this.toolStripSeparator3,
            this.uiEditCurrentTxtToolStripMenuItem,
            this.uiEditCurrentTxtChildrenToolStripMenuItem,
            this.uiEditCurrentTxtAndChildrenToolStripMenuItem,
            this.toolStripSeparator4,
            this.uiEditTemplateToolStripMenuItem,
            this.uiEditTemplateChildrenToolStripMenuItem,
            this.uiEditTemplateAndChildrenToolStripMenuItem});
            this.editToolStripMenuItem.Name = "editToolStripMenuItem";
            this.editToolStripMenuItem.Size = new System.Drawing.Size(39, 20);
            this.editToolStripMenuItem.Text = "&Edit";
            this.editToolStripMenuItem.DropDownOpening += new System.EventHandler(this.EditToolStripMenuItem_DropDownOpening);
            // 
            // editAllChangesFilesToolStripMenuItem
            // 
            this.editAllChangesFilesToolStripMenuItem.Name = "editAllChangesFilesToolStripMenuItem";
            this.editAllChangesFilesToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editAllChangesFilesToolStripMenuItem.Text = "Edit All Changes Files...";
            this.editAllChangesFilesToolStripMenuItem.Click += new System.EventHandler(this.EditAllChangesFilesToolStripMenuItem_Click);
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            this.toolStripMenuItem3.Size = new System.Drawing.Size(199, 6);
            // 
            // editChangestxtToolStripMenuItem
            // 
            this.editChangestxtToolStripMenuItem.Name = "editChangestxtToolStripMenuItem";
            this.editChangestxtToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editChangestxtToolStripMenuItem.Text = "&Edit Changes.txt...";
            this.editChangestxtToolStripMenuItem.Click += new System.EventHandler(this.EditChangestxtToolStripMenuItem_Click);
            // 
            // editUndoChangestxtToolStripMenuItem
            // 
            this.editUndoChangestxtToolStripMenuItem.Name = "editUndoChangestxtToolStripMenuItem";
            this.editUndoChangestxtToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editUndoChangestxtToolStripMenuItem.Text = "Edit &UndoChanges.txt...";
            this.editUndoChangestxtToolStripMenuItem.Click += new System.EventHandler(this.EditUndoChangestxtToolStripMenuItem_Click);
            // 
            // editFinalChangestxtToolStripMenuItem
            // 
            this.editFinalChangestxtToolStripMenuItem.Name = "editFinalChangestxtToolStripMenuItem";
            this.editFinalChangestxtToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editFinalChangestxtToolStripMenuItem.Text = "Edit &FinalChanges.txt...";
            this.editFinalChangestxtToolStripMenuItem.Click += new System.EventHandler(this.EditFinalChangestxtToolStripMenuItem_Click);
            // 
            // editHeaderChangestxtToolStripMenuItem
            // 
            this.editHeaderChangestxtToolStripMenuItem.Name = "editHeaderChangestxtToolStripMenuItem";
            this.editHeaderChangestxtToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editHeaderChangestxtToolStripMenuItem.Text = "Edit &HeaderChanges.txt";
            this.editHeaderChangestxtToolStripMenuItem.Click += new System.EventHandler(this.EditHeaderChangestxtToolStripMenuItem_Click);
            // 
            // editCaptionChangestxtToolStripMenuItem
            // 
            this.editCaptionChangestxtToolStripMenuItem.Name = "editCaptionChangestxtToolStripMenuItem";
            this.editCaptionChangestxtToolStripMenuItem.Size = new System.Drawing.Size(202, 22);
            this.editCaptionChangestxtToolStripMenuItem.Text = "Edit CaptionChanges.txt";
            this.editCaptionChangestxtToolStripMenuItem.Click += new System.EventHandler(this.EditCaptionChangestxtToolStripMenuItem_Click);
            // 
            // uiViewToolStripMenuItem
            // 
            this.uiViewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.changeUserInterfaceLanguageToolStripMenuItem});
            this.uiViewToolStripMenuItem.Name = "uiViewToolStripMenuItem";
            this.uiViewToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.uiViewToolStripMenuItem.Text = "View";
            // 
            // changeUserInterfaceLanguageToolStripMenuItem
            // 
            this.changeUserInterfaceLanguageToolStripMenuItem.Name = "changeUserInterfaceLanguageToolStripMenuItem";
            this.changeUserInterfaceLanguageToolStripMenuItem.Size = new System.Drawing.Size(245, 22);
            this.changeUserInterfaceLanguageToolStripMenuItem.Text = "Change User Interface &Language";
            this.changeUserInterfaceLanguageToolStripMenuItem.Click += new System.EventHandler(this.LocalizationToolStripMenuItem_Click);
            // 
            // toolsToolStripMenuItem
            // 
            this.toolsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.createInDesignDocumentsToolStripMenuItem,
            this.appendToOpenDocumentToolStripMenuItem,
            this.uiSelectBooksToolStripMenuItem,
            this.toolStripMenuItem4,
            this.createTemplateFromCurrentConfigurationToolStripMenuItem,
            this.toolStripMenuItem5,
            this.jobSettingsAndAdjustOverridesToolStripMenuItem,
            this.optionsToolStripMenuItem,
            this.uiEnableToolbarKeyboardShortcutsToolStripMenuItem,
            this.toolStripMenuItem6,
            this.adjustJobForPODToolStripMenuItem,
            this.prepareAndSubmitPODBundleToolStripMenuItem});
            this.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem";
            this.toolsToolStripMenuItem.Size = new System.Drawing.Size(46, 20);
            this.toolsToolStripMenuItem.Text = "&Tools";
            this.toolsToolStripMenuItem.DropDownOpening += new System.EventHandler(this.ToolsToolStripMenuItem_DropDownOpening);
            // 
            // createInDesignDocumentsToolStripMenuItem
            // 
            this.createInDesignDocumentsToolStripMenuItem.Name = "createInDesignDocumentsToolStripMenuItem";
            this.createInDesignDocumentsToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.createInDesignDocumentsToolStripMenuItem.Text = "&Create InDesign Documents...";
            this.createInDesignDocumentsToolStripMenuItem.Click += new System.EventHandler(this.CreateInDesignDocumentsToolStripMenuItem_Click);
            // 
            // appendToOpenDocumentToolStripMenuItem
            // 
            this.appendToOpenDocumentToolStripMenuItem.Name = "appendToOpenDocumentToolStripMenuItem";
            this.appendToOpenDocumentToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.appendToOpenDocumentToolStripMenuItem.Text = "&Append to Open Document...";
            this.appendToOpenDocumentToolStripMenuItem.Click += new System.EventHandler(this.AppendToolStripMenuItem_Click);
            // 
            // uiSelectBooksToolStripMenuItem
            // 
            this.uiSelectBooksToolStripMenuItem.Name = "uiSelectBooksToolStripMenuItem";
            this.uiSelectBooksToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.uiSelectBooksToolStripMenuItem.Text = "Select Books...";
            this.uiSelectBooksToolStripMenuItem.Click += new System.EventHandler(this.selectBooksToolStripMenuItem_Click);
            // 
            // toolStripMenuItem4
            // 
            this.toolStripMenuItem4.Name = "toolStripMenuItem4";
            this.toolStripMenuItem4.Size = new System.Drawing.Size(314, 6);
            // 
            // createTemplateFromCurrentConfigurationToolStripMenuItem
            // 
            this.createTemplateFromCurrentConfigurationToolStripMenuItem.Name = "createTemplateFromCurrentConfigurationToolStripMenuItem";
            this.createTemplateFromCurrentConfigurationToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.createTemplateFromCurrentConfigurationToolStripMenuItem.Text = "Create &Template from Current Configuration...";
            this.createTemplateFromCurrentConfigurationToolStripMenuItem.Click += new System.EventHandler(this.CreateTemplateFromCurrentConfigurationToolStripMenuItem_Click);
            // 
            // toolStripMenuItem5
            // 
            this.toolStripMenuItem5.Name = "toolStripMenuItem5";
            this.toolStripMenuItem5.Size = new System.Drawing.Size(314, 6);
            // 
            // jobSettingsAndAdjustOverridesToolStripMenuItem
            // 
            this.jobSettingsAndAdjustOverridesToolStripMenuItem.Name = "jobSettingsAndAdjustOverridesToolStripMenuItem";
            this.jobSettingsAndAdjustOverridesToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.jobSettingsAndAdjustOverridesToolStripMenuItem.Text = "&Job Settings / Shrink-Expand Limits...";
            this.jobSettingsAndAdjustOverridesToolStripMenuItem.Click += new System.EventHandler(this.JobSettingsToolStripMenuItem_Click);
            // 
            // optionsToolStripMenuItem
            // 
            this.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem";
            this.optionsToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.O)));
            this.optionsToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.optionsToolStripMenuItem.Text = "&Options...";
            this.optionsToolStripMenuItem.Click += new System.EventHandler(this.OptionsToolStripMenuItem_Click);
            // 
            // uiEnableToolbarKeyboardShortcutsToolStripMenuItem
            // 
            this.uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Name = "uiEnableToolbarKeyboardShortcutsToolStripMenuItem";
            this.uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Text = "Enable toolbar keyboard shortcuts";
            this.uiEnableToolbarKeyboardShortcutsToolStripMenuItem.Click += new System.EventHandler(this.enableToolbarKeyboardShortcutsToolStripMenuItem_Click);
            // 
            // toolStripMenuItem6
            // 
            this.toolStripMenuItem6.Name = "toolStripMenuItem6";
            this.toolStripMenuItem6.Size = new System.Drawing.Size(314, 6);
            // 
            // adjustJobForPODToolStripMenuItem
            // 
            this.adjustJobForPODToolStripMenuItem.Name = "adjustJobForPODToolStripMenuItem";
            this.adjustJobForPODToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.adjustJobForPODToolStripMenuItem.Text = "Adjust job for POD...";
            this.adjustJobForPODToolStripMenuItem.Click += new System.EventHandler(this.AdjustJobForPODToolStripMenuItem_Click);
            // 
            // prepareAndSubmitPODBundleToolStripMenuItem
            // 
            this.prepareAndSubmitPODBundleToolStripMenuItem.Name = "prepareAndSubmitPODBundleToolStripMenuItem";
            this.prepareAndSubmitPODBundleToolStripMenuItem.Size = new System.Drawing.Size(317, 22);
            this.prepareAndSubmitPODBundleToolStripMenuItem.Text = "Prepare and Submit POD Bundle...";
            this.prepareAndSubmitPODBundleToolStripMenuItem.Visible = false;
            this.prepareAndSubmitPODBundleToolStripMenuItem.Click += new System.EventHandler(this.PrepareAndSubmitPODBundleToolStripMenuItem_Click);
            // 
            // helpToolStripMenuItem
            // 
            this.helpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.whatsNewToolStripMenuItem,
            this.userManualToolStripMenuItem,
            this.helpOnMeasurementUnitsToolStripMenuItem,
            this.showHelpTextsToolStripMenuItem,
            this.toolStripMenuItem7,
            this.reportAProblemToolStripMenuItem,
            this.toolStripMenuItem8,
            this.automaticallyUpdatePublishingAssistantToolStripMenuItem,
            this.checkForUpdatesToolStripMenuItem,
            this.aboutToolStripMenuItem,
            this.advancedToolStripMenuItem,
            this.uiSupportersToolStripMenuItem});
            this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
            this.helpToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.helpToolStripMenuItem.Text = "&Help";
            this.helpToolStripMenuItem.DropDownOpening += new System.EventHandler(this.HelpToolStripMenuItem_DropDownOpening);
            // 
            // whatsNewToolStripMenuItem
            // 
            this.whatsNewToolStripMenuItem.Name = "whatsNewToolStripMenuItem";
            this.whatsNewToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.whatsNewToolStripMenuItem.Text = "What\'s New...";
            this.whatsNewToolStripMenuItem.Click += new System.EventHandler(this.WhatsNewToolStripMenuItem_Click);
            // 
            // userManualToolStripMenuItem
            // 
            this.userManualToolStripMenuItem.Name = "userManualToolStripMenuItem";
            this.userManualToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.userManualToolStripMenuItem.Text = "User Manual...";
            this.userManualToolStripMenuItem.Click += new System.EventHandler(this.UserManualToolStripMenuItem_Click);
            // 
            // helpOnMeasurementUnitsToolStripMenuItem
            // 
            this.helpOnMeasurementUnitsToolStripMenuItem.Name = "helpOnMeasurementUnitsToolStripMenuItem";
            this.helpOnMeasurementUnitsToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.helpOnMeasurementUnitsToolStripMenuItem.Text = "Help on Measurement Units";
            this.helpOnMeasurementUnitsToolStripMenuItem.Click += new System.EventHandler(this.HelpOnMeasurementUnitsToolStripMenuItem_Click);
            // 
            // showHelpTextsToolStripMenuItem
            // 
            this.showHelpTextsToolStripMenuItem.Name = "showHelpTextsToolStripMenuItem";
            this.showHelpTextsToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.showHelpTextsToolStripMenuItem.Text = "Show Help Texts";
            this.showHelpTextsToolStripMenuItem.Click += new System.EventHandler(this.showHelpTextsToolStripMenuItem_Click);
            // 
            // toolStripMenuItem7
            // 
            this.toolStripMenuItem7.Name = "toolStripMenuItem7";
            this.toolStripMenuItem7.Size = new System.Drawing.Size(295, 6);
            // 
            // reportAProblemToolStripMenuItem
            // 
            this.reportAProblemToolStripMenuItem.Name = "reportAProblemToolStripMenuItem";
            this.reportAProblemToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.reportAProblemToolStripMenuItem.Text = "Report a Problem...";
            this.reportAProblemToolStripMenuItem.Click += new System.EventHandler(this.ReportAProblemToolStripMenuItem_Click);
            // 
            // toolStripMenuItem8
            // 
            this.toolStripMenuItem8.Name = "toolStripMenuItem8";
            this.toolStripMenuItem8.Size = new System.Drawing.Size(295, 6);
            // 
            // automaticallyUpdatePublishingAssistantToolStripMenuItem
            // 
            this.automaticallyUpdatePublishingAssistantToolStripMenuItem.Name = "automaticallyUpdatePublishingAssistantToolStripMenuItem";
            this.automaticallyUpdatePublishingAssistantToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.automaticallyUpdatePublishingAssistantToolStripMenuItem.Text = "Automatically Update Publishing Assistant";
            this.automaticallyUpdatePublishingAssistantToolStripMenuItem.Click += new System.EventHandler(this.AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click);
            // 
            // checkForUpdatesToolStripMenuItem
            // 
            this.checkForUpdatesToolStripMenuItem.Name = "checkForUpdatesToolStripMenuItem";
            this.checkForUpdatesToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.checkForUpdatesToolStripMenuItem.Text = "Check for Updates";
            this.checkForUpdatesToolStripMenuItem.Click += new System.EventHandler(this.CheckForUpdatesToolStripMenuItem_Click);
            // 
            // aboutToolStripMenuItem
            // 
            this.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem";
            this.aboutToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.aboutToolStripMenuItem.Text = "About...";
            this.aboutToolStripMenuItem.Click += new System.EventHandler(this.AboutToolStripMenuItem_Click);
            // 
            // advancedToolStripMenuItem
            // 
            this.advancedToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem9,
            this.viewTraceLogToolStripMenuItem,
            this.uiSalvageDocumentToolStripMenuItem,
            this.uiRebuildFontCatalogToolStripMenuItem,
            this.uiQuickRebuildFontCatalogToolStripMenuItem});
            this.advancedToolStripMenuItem.Name = "advancedToolStripMenuItem";
            this.advancedToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.advancedToolStripMenuItem.Text = "Advanced";
            // 
            // toolStripMenuItem9
            // 
            this.toolStripMenuItem9.Name = "toolStripMenuItem9";
            this.toolStripMenuItem9.Size = new System.Drawing.Size(182, 6);
            // 
            // viewTraceLogToolStripMenuItem
            // 
            this.viewTraceLogToolStripMenuItem.Name = "viewTraceLogToolStripMenuItem";
            this.viewTraceLogToolStripMenuItem.Size = new System.Drawing.Size(185, 22);
            this.viewTraceLogToolStripMenuItem.Text = "View Trace Log...";
            this.viewTraceLogToolStripMenuItem.Click += new System.EventHandler(this.ViewTraceLogToolStripMenuItem_Click);
            // 
            // uiSalvageDocumentToolStripMenuItem
            // 
            this.uiSalvageDocumentToolStripMenuItem.Name = "uiSalvageDocumentToolStripMenuItem";
            this.uiSalvageDocumentToolStripMenuItem.Size = new System.Drawing.Size(185, 22);
            this.uiSalvageDocumentToolStripMenuItem.Text = "Salvage Corrupted Document";
            this.uiSalvageDocumentToolStripMenuItem.Click += new System.EventHandler(this.uiSalvageDocumentToolStripMenuItem_Click);
            // 
            // uiRebuildFontCatalogToolStripMenuItem
            // 
            this.uiRebuildFontCatalogToolStripMenuItem.Name = "uiRebuildFontCatalogToolStripMenuItem";
            this.uiRebuildFontCatalogToolStripMenuItem.Size = new System.Drawing.Size(185, 22);
            this.uiRebuildFontCatalogToolStripMenuItem.Text = "Rebuild Font Catalog (Thorough)";
            this.uiRebuildFontCatalogToolStripMenuItem.Click += new System.EventHandler(this.rebuildFontCatalogToolStripMenuItem_Click);
            // 
            // uiQuickRebuildFontCatalogToolStripMenuItem
            // 
            this.uiQuickRebuildFontCatalogToolStripMenuItem.Name = "uiQuickRebuildFontCatalogToolStripMenuItem";
            this.uiQuickRebuildFontCatalogToolStripMenuItem.Size = new System.Drawing.Size(185, 22);
            this.uiQuickRebuildFontCatalogToolStripMenuItem.Text = "Rebuild Font Catalog (Quick)";
            this.uiQuickRebuildFontCatalogToolStripMenuItem.Click += new System.EventHandler(this.uiQuickRebuildFontCatalogToolStripMenuItem_Click);
            // 
            // uiSupportersToolStripMenuItem
            // 
            this.uiSupportersToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.uiCreateSRServerReportToolStripMenuItem,
            this.uiDeleteSRJobToolStripMenuItem,
            this.uiDeleteSRCatalogToolStripMenuItem,
            this.uiAddMissingCatalogLinksToolStripMenuItem,
            this.uiBackupSRServerDataToolStripMenuItem});
            this.uiSupportersToolStripMenuItem.Name = "uiSupportersToolStripMenuItem";
            this.uiSupportersToolStripMenuItem.Size = new System.Drawing.Size(298, 22);
            this.uiSupportersToolStripMenuItem.Text = "Supporters";
            // 
            // uiCreateSRServerReportToolStripMenuItem
            // 
            this.uiCreateSRServerReportToolStripMenuItem.Name = "uiCreateSRServerReportToolStripMenuItem";
            this.uiCreateSRServerReportToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.uiCreateSRServerReportToolStripMenuItem.Text = "Create S/R Server Report";
            this.uiCreateSRServerReportToolStripMenuItem.Click += new System.EventHandler(this.createSRServerReportToolStripMenuItem_Click);
            // 
            // uiDeleteSRJobToolStripMenuItem
            // 
            this.uiDeleteSRJobToolStripMenuItem.Name = "uiDeleteSRJobToolStripMenuItem";
            this.uiDeleteSRJobToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.uiDeleteSRJobToolStripMenuItem.Text = "Delete S/R Job from server...";
            this.uiDeleteSRJobToolStripMenuItem.Click += new System.EventHandler(this.deleteSRJobToolStripMenuItem_Click);
            // 
            // uiDeleteSRCatalogToolStripMenuItem
            // 
            this.uiDeleteSRCatalogToolStripMenuItem.Name = "uiDeleteSRCatalogToolStripMenuItem";
            this.uiDeleteSRCatalogToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.uiDeleteSRCatalogToolStripMenuItem.Text = "Delete S/R Catalog from server...";
            this.uiDeleteSRCatalogToolStripMenuItem.Click += new System.EventHandler(this.deleteSRCatalogToolStripMenuItem_Click);
            // 
            // uiAddMissingCatalogLinksToolStripMenuItem
            // 
            this.uiAddMissingCatalogLinksToolStripMenuItem.Name = "uiAddMissingCatalogLinksToolStripMenuItem";
            this.uiAddMissingCatalogLinksToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.uiAddMissingCatalogLinksToolStripMenuItem.Text = "Add Missing S/R Catalog Links";
            this.uiAddMissingCatalogLinksToolStripMenuItem.Click += new System.EventHandler(this.AddMissingCatalogLinksToolStripMenuItem_Click);
            // 
            // uiBackupSRServerDataToolStripMenuItem
            // 
            this.uiBackupSRServerDataToolStripMenuItem.Name = "uiBackupSRServerDataToolStripMenuItem";
            this.uiBackupSRServerDataToolStripMenuItem.Size = new System.Drawing.Size(244, 22);
            this.uiBackupSRServerDataToolStripMenuItem.Text = "Backup S/R Server Data...";
            this.uiBackupSRServerDataToolStripMenuItem.Click += new System.EventHandler(this.BackupSRServerDataToolStripMenuItem_Click);
            // 
            // uiEditCurrentTxtToolStripMenuItem
            // 
            this.uiEditCurrentTxtToolStripMenuItem.Name = "uiEditCurrentTxtToolStripMenuItem";
            this.uiEditCurrentTxtToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditCurrentTxtToolStripMenuItem.Text = "Edit Current.txt";
            this.uiEditCurrentTxtToolStripMenuItem.Click += new System.EventHandler(this.uiEditCurrentTxtToolStripMenuItem_Click);
            // 
            // uiEditCurrentTxtChildrenToolStripMenuItem
            // 
            this.uiEditCurrentTxtChildrenToolStripMenuItem.Name = "uiEditCurrentTxtChildrenToolStripMenuItem";
            this.uiEditCurrentTxtChildrenToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditCurrentTxtChildrenToolStripMenuItem.Text = "Edit Current.txt Children";
            this.uiEditCurrentTxtChildrenToolStripMenuItem.Click += new System.EventHandler(this.uiEditCurrentTxtChildrenToolStripMenuItem_Click);
            // 
            // uiEditCurrentTxtAndChildrenToolStripMenuItem
            // 
            this.uiEditCurrentTxtAndChildrenToolStripMenuItem.Name = "uiEditCurrentTxtAndChildrenToolStripMenuItem";
            this.uiEditCurrentTxtAndChildrenToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditCurrentTxtAndChildrenToolStripMenuItem.Text = "Edit Current.txt And Children";
            this.uiEditCurrentTxtAndChildrenToolStripMenuItem.Click += new System.EventHandler(this.uiEditCurrentTxtAndChildrenToolStripMenuItem_Click);
            // 
            // uiEditTemplateToolStripMenuItem
            // 
            this.uiEditTemplateToolStripMenuItem.Name = "uiEditTemplateToolStripMenuItem";
            this.uiEditTemplateToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditTemplateToolStripMenuItem.Text = "Edit Template";
            this.uiEditTemplateToolStripMenuItem.Click += new System.EventHandler(this.uiEditTemplateToolStripMenuItem_Click);
            // 
            // uiEditTemplateChildrenToolStripMenuItem
            // 
            this.uiEditTemplateChildrenToolStripMenuItem.Name = "uiEditTemplateChildrenToolStripMenuItem";
            this.uiEditTemplateChildrenToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditTemplateChildrenToolStripMenuItem.Text = "Edit Template Children";
            this.uiEditTemplateChildrenToolStripMenuItem.Click += new System.EventHandler(this.uiEditTemplateChildrenToolStripMenuItem_Click);
            // 
            // uiEditTemplateAndChildrenToolStripMenuItem
            // 
            this.uiEditTemplateAndChildrenToolStripMenuItem.Name = "uiEditTemplateAndChildrenToolStripMenuItem";
            this.uiEditTemplateAndChildrenToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.uiEditTemplateAndChildrenToolStripMenuItem.Text = "Edit Template And Children";
            this.uiEditTemplateAndChildrenToolStripMenuItem.Click += new System.EventHandler(this.uiEditTemplateAndChildrenToolStripMenuItem_Click);
            // 
            // uiOpenJobFolderToolStripMenuItem
            // 
            this.uiOpenJobFolderToolStripMenuItem.Name = "uiOpenJobFolderToolStripMenuItem";
            this.uiOpenJobFolderToolStripMenuItem.Size = new System.Drawing.Size(430, 22);
            this.uiOpenJobFolderToolStripMenuItem.Text = "Open Job Folder";
            this.uiOpenJobFolderToolStripMenuItem.Click += new System.EventHandler(this.uiOpenJobFolderToolStripMenuItem_Click);
            // 
            // uiOpenProjectFolderToolStripMenuItem
            // 
            this.uiOpenProjectFolderToolStripMenuItem.Name = "uiOpenProjectFolderToolStripMenuItem";
            this.uiOpenProjectFolderToolStripMenuItem.Size = new System.Drawing.Size(430, 22);
            this.uiOpenProjectFolderToolStripMenuItem.Text = "Open Project Folder";
            this.uiOpenProjectFolderToolStripMenuItem.Click += new System.EventHandler(this.uiOpenProjectFolderToolStripMenuItem_Click);
            // 
            // uiOpenTemplateFolderToolStripMenuItem
            // 
            this.uiOpenTemplateFolderToolStripMenuItem.Name = "uiOpenTemplateFolderToolStripMenuItem";
            this.uiOpenTemplateFolderToolStripMenuItem.Size = new System.Drawing.Size(430, 22);
            this.uiOpenTemplateFolderToolStripMenuItem.Text = "Open Template Folder";
            this.uiOpenTemplateFolderToolStripMenuItem.Click += new System.EventHandler(this.uiOpenTemplateFolderToolStripMenuItem_Click);
            // 
            // errorProviderForm
            // 
            this.errorProviderForm.ContainerControl = this;
            // 
            // JobSpecificationsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(1008, 777);
            this.Controls.Add(this.tableLayoutPanelGlobal);
            this.Controls.Add(this.menuStripForm);
            this.Font = new System.Drawing.Font("Segoe UI", 9F);
			this.MainMenuStrip = this.menuStripForm;
			this.Name = "JobSpecificationsForm";
			this.Text = "Job Specifications";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.JobSpecificationsForm_FormClosing);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.JobSpecificationsForm_FormClosed);
		    this.Load += new System.EventHandler(this.JobSpecificationsForm_Load);
			this.Shown += new System.EventHandler(this.JobSpecificationsForm_Shown);
			this.tableLayoutPanelGlobal.ResumeLayout(false);
			this.tableLayoutPanelProject.ResumeLayout(false);
			this.tableLayoutPanelProject.PerformLayout();
			this.tableLayoutPanelVersion.ResumeLayout(false);
			this.tableLayoutPanelTypesettingJob.ResumeLayout(false);
			this.tableLayoutPanelExecution.ResumeLayout(false);
			this.tableLayoutPanelExecution.PerformLayout();
			this.tabControlJobSpecifications.ResumeLayout(false);
			this.tabPageStylesTemplates.ResumeLayout(false);
			this.tableLayoutPanelStylesTemplates.ResumeLayout(false);
			this.uiOptionsTableLayoutPanel.ResumeLayout(false);
			this.uiOptionsTableLayoutPanel.PerformLayout();
			this.groupBoxTemplates.ResumeLayout(false);
			this.uiTemplateDetailsTabControl.ResumeLayout(false);
			this.uiSummaryTabPage.ResumeLayout(false);
			this.uiImageTabPage.ResumeLayout(false);
			this.uiTemplateDetailsPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.uiTemplatePictureBox)).EndInit();
			this.uiApplyTemplateFlowLayoutPanel.ResumeLayout(false);
			this.uiRefreshListFlowLayoutPanel.ResumeLayout(false);
			this.tabPageBasics.ResumeLayout(false);
			this.tableLayoutPanelBasicSetup.ResumeLayout(false);
			this.groupBoxPage.ResumeLayout(false);
			this.tableLayoutPanelPage.ResumeLayout(false);
			this.tableLayoutPanelPage.PerformLayout();
			this.tableLayoutPanelMarginBottom.ResumeLayout(false);
			this.tableLayoutPanelMarginBottom.PerformLayout();
			this.tableLayoutPanelMarginTop.ResumeLayout(false);
			this.tableLayoutPanelMarginTop.PerformLayout();
			this.groupBoxTextBasics.ResumeLayout(false);
			this.tableLayoutPanelText.ResumeLayout(false);
			this.tableLayoutPanelText.PerformLayout();
			this.tableLayoutPanelSpaceBelow.ResumeLayout(false);
			this.tableLayoutPanelSpaceBelow.PerformLayout();
			this.tableLayoutPanelBodyLeading.ResumeLayout(false);
			this.tableLayoutPanelBodyLeading.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ppGridLines)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ppGridCharacters)).EndInit();
			this.uiHeaderLocationFlowLayoutPanel.ResumeLayout(false);
			this.uiHeaderLocationFlowLayoutPanel.PerformLayout();
			this.tableLayoutPanelOptimization.ResumeLayout(false);
			this.tableLayoutPanelOptimization.PerformLayout();
			this.tableLayoutPanelKeepFit.ResumeLayout(false);
			this.tableLayoutPanelKeepFit.PerformLayout();
			this.uiAdjustResetFlowLayoutPanel.ResumeLayout(false);
			this.tabPageChapterVerse.ResumeLayout(false);
			this.tableLayoutPanelChapterVerseFormat.ResumeLayout(false);
			this.groupBoxVerseNumberFormat.ResumeLayout(false);
			this.tableLayoutPanelVerseOptions.ResumeLayout(false);
			this.tableLayoutPanelMarginalText.ResumeLayout(false);
			this.tableLayoutPanelMarginalText.PerformLayout();
			this.tableLayoutPanelVerseNumberFormat.ResumeLayout(false);
			this.tableLayoutPanelVerseNumberFormat.PerformLayout();
			this.groupBoxChapterNumFormat.ResumeLayout(false);
			this.tableLayoutPanelChapterNumbers.ResumeLayout(false);
			this.tableLayoutPanelChapterNumberFormat.ResumeLayout(false);
			this.tableLayoutPanelChapterNumberFormat.PerformLayout();
			this.tableLayoutPanelHeadingFormat.ResumeLayout(false);
			this.tableLayoutPanelHeadingFormat.PerformLayout();
			this.tabPageHeadings.ResumeLayout(false);
			this.tableLayoutPanelHeadings.ResumeLayout(false);
			this.tableLayoutPanelHeadings.PerformLayout();
			this.groupBoxSection.ResumeLayout(false);
			this.tableLayoutPanelSection.ResumeLayout(false);
			this.tableLayoutPanelSection.PerformLayout();
			this.groupBoxMinorSection.ResumeLayout(false);
			this.tableLayoutPanelMinorSection.ResumeLayout(false);
			this.tableLayoutPanelMinorSection.PerformLayout();
			this.groupBoxMajorSection.ResumeLayout(false);
			this.tableLayoutPanelMajorSection.ResumeLayout(false);
			this.tableLayoutPanelMajorSection.PerformLayout();
			this.tableLayoutPanelMainFonts.ResumeLayout(false);
			this.tableLayoutPanelMainFonts.PerformLayout();
			this.tabPageFootnotes.ResumeLayout(false);
			this.tableLayoutPanelFootnotesXRefs.ResumeLayout(false);
			this.ppTypesetFNotes.ResumeLayout(false);
			this.tableLayoutPanelFootnotes.ResumeLayout(false);
			this.tableLayoutPanelFootnotes.PerformLayout();
			this.ppTypesetXRefs.ResumeLayout(false);
			this.tableLayoutPanelCrossReferences.ResumeLayout(false);
			this.tableLayoutPanelCrossReferences.PerformLayout();
			this.groupBoxGlossaryWords.ResumeLayout(false);
			this.tableLayoutPanelGlossaryWords.ResumeLayout(false);
			this.tableLayoutPanelGlossaryWords.PerformLayout();
			this.groupBoxNoteFrame.ResumeLayout(false);
			this.tableLayoutPanelNoteFrame.ResumeLayout(false);
			this.tableLayoutPanelNoteFrame.PerformLayout();
			this.tabPageCustomLayout.ResumeLayout(false);
			this.tableLayoutPanelCustomLayout.ResumeLayout(false);
			this.groupBoxNoteCategories.ResumeLayout(false);
			this.tableLayoutPanelNoteCategories.ResumeLayout(false);
			this.uiNoteCategoryHeadersTableLayoutPanel.ResumeLayout(false);
			this.uiNoteCategoryHeadersTableLayoutPanel.PerformLayout();
			this.groupBoxExtendedNotes.ResumeLayout(false);
			this.tableLayoutPanelExtendedNotes.ResumeLayout(false);
			this.tableLayoutPanelExtendedNotes.PerformLayout();
			this.tabPageTextFormat.ResumeLayout(false);
			this.tableLayoutPanelTextFormat.ResumeLayout(false);
			this.tableLayoutPanelMiscellaneous.ResumeLayout(false);
			this.tableLayoutPanelMiscellaneous.PerformLayout();
			this.groupBoxME.ResumeLayout(false);
			this.tableLayoutPanelME.ResumeLayout(false);
			this.tableLayoutPanelME.PerformLayout();
			this.groupBoxWordAndLetterSpacing.ResumeLayout(false);
			this.tableLayoutPanelWordAndLetterSpacing.ResumeLayout(false);
			this.tableLayoutPanelWordAndLetterSpacing.PerformLayout();
			this.groupBoxHyphenation.ResumeLayout(false);
			this.tableLayoutPanelHyphenation.ResumeLayout(false);
			this.tableLayoutPanelHyphenation.PerformLayout();
			this.tabPageHeadersFooters.ResumeLayout(false);
			this.tableLayoutPanelHeaderFooter.ResumeLayout(false);
			this.tableLayoutPanelPageNumber.ResumeLayout(false);
			this.tableLayoutPanelPageNumber.PerformLayout();
			this.groupBoxHeader.ResumeLayout(false);
			this.tableLayoutPanel3.ResumeLayout(false);
			this.tableLayoutPanel3.PerformLayout();
			this.groupBoxFooters.ResumeLayout(false);
			this.tableLayoutPanelFooter.ResumeLayout(false);
			this.tableLayoutPanelFooter.PerformLayout();
			this.groupBoxReferenceSettings.ResumeLayout(false);
			this.tableLayoutPanelReferenceSettings.ResumeLayout(false);
			this.tableLayoutPanelReferenceSettings.PerformLayout();
			this.tabPageOther.ResumeLayout(false);
			this.tableLayoutPanelOther.ResumeLayout(false);
			this.ppConcordance.ResumeLayout(false);
			this.tableLayoutPanelConcordance.ResumeLayout(false);
			this.tableLayoutPanelConcordance.PerformLayout();
			this.groupBoxTypefaceNames.ResumeLayout(false);
			this.tableLayoutPanelTypeface.ResumeLayout(false);
			this.tableLayoutPanelTypeface.PerformLayout();
			this.groupBoxIllustrations.ResumeLayout(false);
			this.tableLayoutPanelIllustrations.ResumeLayout(false);
			this.tableLayoutPanelIllustrations.PerformLayout();
			this.groupBoxTables.ResumeLayout(false);
			this.tableLayoutPanelTables.ResumeLayout(false);
			this.tableLayoutPanelTables.PerformLayout();
			this.tabPageDiglot.ResumeLayout(false);
			this.tableLayoutPanelDiglotTab.ResumeLayout(false);
			this.tableLayoutPanelDiglotTab.PerformLayout();
			this.groupBoxDiglotLayout.ResumeLayout(false);
			this.tableLayoutPanelDiglotLayout.ResumeLayout(false);
			this.tableLayoutPanelDiglotLayout.PerformLayout();
			this.groupBoxDiglot.ResumeLayout(false);
			this.tableLayoutPanelSecondaryProject.ResumeLayout(false);
			this.tableLayoutPanelSecondaryProject.PerformLayout();
			this.tableLayoutPanelSwitchButton.ResumeLayout(false);
			this.tableLayoutPanelSwitchButton.PerformLayout();
			this.uiPrimaryTableLayoutPanel.ResumeLayout(false);
			this.tableLayoutPanelPrimaryProject.ResumeLayout(false);
			this.tableLayoutPanelPrimaryProject.PerformLayout();
			this.tableLayoutPanelReturnButton.ResumeLayout(false);
			this.tableLayoutPanelReturnButton.PerformLayout();
			this.tableLayoutPanelPrimaryLayout.ResumeLayout(false);
			this.tableLayoutPanelPrimaryLayout.PerformLayout();
			this.menuStripForm.ResumeLayout(false);
			this.menuStripForm.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProviderForm)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
    }
}
