Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart10()

        Me.AdjustJobForPODToolStripMenuItem.Text = "Adjust job for POD..."
        '
        'PrepareAndSubmitPODBundleToolStripMenuItem
        '
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Name = "PrepareAndSubmitPODBundleToolStripMenuItem"
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Text = "Prepare and Submit POD Bundle..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WhatsNewToolStripMenuItem, Me.UserManualToolStripMenuItem, Me.HelpOnMeasurementUnitsToolStripMenuItem, Me.UpdateHelpToolStripMenuItem, Me.ToolStripSeparator3, Me.CreateADebugBackupToolStripMenuItem, Me.ToolStripSeparator7, Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.AboutToolStripMenuItem, Me.AdvancedToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'WhatsNewToolStripMenuItem
        '
        Me.WhatsNewToolStripMenuItem.Name = "WhatsNewToolStripMenuItem"
        Me.WhatsNewToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.WhatsNewToolStripMenuItem.Text = "What's New..."
        '
        'UserManualToolStripMenuItem
        '
        Me.UserManualToolStripMenuItem.Name = "UserManualToolStripMenuItem"
        Me.UserManualToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.UserManualToolStripMenuItem.Text = "User Manual..."
        '
        'HelpOnMeasurementUnitsToolStripMenuItem
        '
        Me.HelpOnMeasurementUnitsToolStripMenuItem.Name = "HelpOnMeasurementUnitsToolStripMenuItem"
        Me.HelpOnMeasurementUnitsToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.HelpOnMeasurementUnitsToolStripMenuItem.Text = "Help on Measurement Units"
        '
        'UpdateHelpToolStripMenuItem
        '
        Me.UpdateHelpToolStripMenuItem.Name = "UpdateHelpToolStripMenuItem"
        Me.UpdateHelpToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.UpdateHelpToolStripMenuItem.Text = "Update Help"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(354, 6)
        '
        'CreateADebugBackupToolStripMenuItem
        '
        Me.CreateADebugBackupToolStripMenuItem.Name = "CreateADebugBackupToolStripMenuItem"
        Me.CreateADebugBackupToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.CreateADebugBackupToolStripMenuItem.Text = "Report a Problem..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(354, 6)
        '
        'AutomaticallyUpdatePublishingAssistantToolStripMenuItem
        '
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Name = "AutomaticallyUpdatePublishingAssistantToolStripMenuItem"
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Text = "Automatically Update Publishing Assistant"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for Updates"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'AdvancedToolStripMenuItem
        '
        Me.AdvancedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewTraceLogToolStripMenuItem, Me.ToolStripMenuItem2})
        Me.AdvancedToolStripMenuItem.Name = "AdvancedToolStripMenuItem"
        Me.AdvancedToolStripMenuItem.Size = New System.Drawing.Size(357, 24)
        Me.AdvancedToolStripMenuItem.Text = "Advanced"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(277, 6)
        '
        'ViewTraceLogToolStripMenuItem
        '
        Me.ViewTraceLogToolStripMenuItem.Name = "ViewTraceLogToolStripMenuItem"
        Me.ViewTraceLogToolStripMenuItem.Size = New System.Drawing.Size(280, 24)
        Me.ViewTraceLogToolStripMenuItem.Text = "View Trace Log..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(277, 6)

        Me.cmdBooks.Location = New System.Drawing.Point(291, 831)
        Me.cmdBooks.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBooks.Name = "cmdBooks"
        Me.cmdBooks.Size = New System.Drawing.Size(268, 30)
        Me.cmdBooks.TabIndex = 76
        Me.cmdBooks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBooks.UseVisualStyleBackColor = True

        Me.ErrorProvider1.ContainerControl = Me
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "NewDataSet"
        '
        'HelpBoxControlJobSpecs
        '

        Me.HelpBoxControlJobSpecs.AllowResizeGuidedForm = False
        Me.HelpBoxControlJobSpecs.BackColor = System.Drawing.Color.Transparent
        Me.HelpBoxControlJobSpecs.ForeColor = System.Drawing.Color.Transparent
        Me.HelpBoxControlJobSpecs.Location = New System.Drawing.Point(907, 31)
        Me.HelpBoxControlJobSpecs.Margin = New System.Windows.Forms.Padding(0)
        Me.HelpBoxControlJobSpecs.Name = "HelpBoxControlJobSpecs"
        Me.HelpBoxControlJobSpecs.OverrideBackgroundColor = System.Drawing.SystemColors.Control
        Me.HelpBoxControlJobSpecs.PollVisibility = True
        Me.HelpBoxControlJobSpecs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpBoxControlJobSpecs.Size = New System.Drawing.Size(119, 37)
        Me.HelpBoxControlJobSpecs.TabIndex = 78

        Me.ButtonOpenJob.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOpenJob.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOpenJob.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOpenJob.Location = New System.Drawing.Point(841, 76)
        Me.ButtonOpenJob.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonOpenJob.Name = "ButtonOpenJob"
        Me.ButtonOpenJob.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOpenJob.Size = New System.Drawing.Size(155, 30)
        Me.ButtonOpenJob.TabIndex = 79
        Me.ButtonOpenJob.Text = "Open Selected Job"
        Me.ButtonOpenJob.UseVisualStyleBackColor = False

        Me.ButtonOpenInDesign.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOpenInDesign.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOpenInDesign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOpenInDesign.Location = New System.Drawing.Point(670, 76)
        Me.ButtonOpenInDesign.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonOpenInDesign.Name = "ButtonOpenInDesign"
        Me.ButtonOpenInDesign.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOpenInDesign.Size = New System.Drawing.Size(155, 30)
        Me.ButtonOpenInDesign.TabIndex = 80
        Me.ButtonOpenInDesign.Text = "Open InDesign"
        Me.ButtonOpenInDesign.UseVisualStyleBackColor = False

        '
        'FrmJobSpecifications
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1035, 868)
        Me.Controls.Add(Me.ButtonOpenInDesign)
        Me.Controls.Add(Me.ButtonOpenJob)
        Me.Controls.Add(Me.HelpBoxControlJobSpecs)
        Me.Controls.Add(Me.ppIDVersionRegion)
        Me.Controls.Add(Me.LabelBooks_To_Typeset)
        Me.Controls.Add(Me.LabelppPtwProject)
        Me.Controls.Add(Me.ppTypesettingJob)
        Me.Controls.Add(Me.LabelppTypesettingJob)
        Me.Controls.Add(Me.ButtonCreate_New_Job)
        Me.Controls.Add(Me.ppPtwProject)
        Me.Controls.Add(Me.ButtonAppendToOpenDocument)
        Me.Controls.Add(Me.ButtonCreateIDDocs)
        Me.Controls.Add(Me.ppIDVersion)
        Me.Controls.Add(Me.TabControlSpecs)
        Me.Controls.Add(Me.LabelppIDVersion)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.cmdBooks)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.Name = "FrmJobSpecifications"
        Me.Text = "Job Specifications"
        Me.TabControlSpecs.ResumeLayout(False)
        Me.TabPageBasics.ResumeLayout(False)
        Me.TabPageBasics.PerformLayout()
        CType(Me.PictureBoxTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageChapterVerse.ResumeLayout(False)
        Me.GroupBoxChapterNumberFormat.ResumeLayout(False)
        Me.GroupBoxChapterNumberFormat.PerformLayout()
        Me.GroupBoxVerse_Number_Format.ResumeLayout(False)
        Me.GroupBoxVerse_Number_Format.PerformLayout()
        Me.GroupBoxCentered_Chapter_Numbers.ResumeLayout(False)
        Me.GroupBoxCentered_Chapter_Numbers.PerformLayout()
        Me.TabPageHeadings.ResumeLayout(False)
        Me.TabPageHeadings.PerformLayout()
        Me.GroupBoxMinor_Section_Headings.ResumeLayout(False)
        Me.GroupBoxMinor_Section_Headings.PerformLayout()
        Me.GroupBoxMinor_Section_Headings_Reference.ResumeLayout(False)
        Me.GroupBoxMinor_Section_Headings_Reference.PerformLayout()
        Me.GroupBoxMajor_Section_Headings.ResumeLayout(False)
        Me.GroupBoxMajor_Section_Headings.PerformLayout()
        Me.GroupBoxMajor_Section_Headings_Reference.ResumeLayout(False)
        Me.GroupBoxMajor_Section_Headings_Reference.PerformLayout()
        Me.GroupBoxSection_Headings.ResumeLayout(False)
        Me.GroupBoxSection_Headings.PerformLayout()
        Me.GroupBoxSection_Headings_Reference.ResumeLayout(False)
        Me.GroupBoxSection_Headings_Reference.PerformLayout()
        Me.TabPageFootNotes.ResumeLayout(False)
        Me.TabPageFootNotes.PerformLayout()
        Me.GroupBoxCalleeHandling.ResumeLayout(False)
        Me.GroupBoxCalleeHandling.PerformLayout()
        Me.GroupBoxMergeNotes.ResumeLayout(False)
        Me.GroupBoxMergeNotes.PerformLayout()
        Me.GroupFootnote_Frame.ResumeLayout(False)
        Me.GroupFootnote_Frame.PerformLayout()
        Me.GroupReference_in_Footnote.ResumeLayout(False)
        Me.GroupReference_in_Footnote.PerformLayout()
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.ResumeLayout(False)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.PerformLayout()
        Me.TabPageTextSpacing.ResumeLayout(False)
        Me.GroupBoxMiscellaneous.ResumeLayout(False)
        Me.GroupBoxMiscellaneous.PerformLayout()
        Me.GroupBoxHyphenation.ResumeLayout(False)
        Me.GroupBoxHyphenation.PerformLayout()
        Me.GroupBoxGlyph_Scaling.ResumeLayout(False)
        Me.GroupBoxGlyph_Scaling.PerformLayout()
        Me.GroupBoxBetween_Letters.ResumeLayout(False)
        Me.GroupBoxBetween_Letters.PerformLayout()
        Me.GroupBetween_Words.ResumeLayout(False)
        Me.GroupBetween_Words.PerformLayout()
        Me.TabPageHeadersFooters.ResumeLayout(False)
        Me.GroupBoxRunningHeaderFooter.ResumeLayout(False)
        Me.GroupBoxRunningHeaderFooter.PerformLayout()
        Me.TabPageOther.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBoxGlossary.ResumeLayout(False)
        Me.GroupBoxGlossary.PerformLayout()
        Me.GroupBoxFigs.ResumeLayout(False)
        Me.GroupBoxFigs.PerformLayout()
        Me.GroupBoxTables.ResumeLayout(False)
        Me.GroupBoxTables.PerformLayout()
        Me.GroupBoxTypeface_Names.ResumeLayout(False)
        Me.GroupBoxTypeface_Names.PerformLayout()
        Me.TabPageLayout.ResumeLayout(False)
        Me.TabPageLayout.PerformLayout()
        Me.GroupBoxCJK.ResumeLayout(False)
        Me.GroupBoxCJK.PerformLayout()
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.ResumeLayout(False)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.PerformLayout()
        Me.GroupBoxDiglot.ResumeLayout(False)
        Me.GroupBoxDiglot.PerformLayout()
        Me.GroupBoxInDesign_Middle_East.ResumeLayout(False)
        Me.GroupBoxInDesign_Middle_East.PerformLayout()
        Me.TabPageCustomLayout.ResumeLayout(False)
        Me.TabPageCustomLayout.PerformLayout()
        Me.PanelCategories.ResumeLayout(False)
        Me.PanelCategories.PerformLayout()
        Me.TabPageAlignmentHelper.ResumeLayout(False)
        Me.TabControlAlignmentTools.ResumeLayout(False)
        Me.TabPageCalculateTopMargin.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPageAlignmentSettingsHelper.ResumeLayout(False)
        Me.gbASHBasics.ResumeLayout(False)
        Me.gbASHBasics.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.gbASHFootnote.ResumeLayout(False)
        Me.gbASHFootnote.PerformLayout()
        Me.gbASHCalculations.ResumeLayout(False)
        Me.gbASHCalculations.PerformLayout()
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.ResumeLayout(False)
        Me.GroupBoxAutoAlignOptionalSettings.ResumeLayout(False)
        Me.GroupBoxAutoAlignOptionalSettings.PerformLayout()
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.ResumeLayout(False)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.PerformLayout()
        Me.GroupBoxAutoAlignBasicTabSettings.ResumeLayout(False)
        Me.GroupBoxAutoAlignBasicTabSettings.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
