Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports Paratext.PubsAssistInterface
Imports Paratext.PubsAssistInterface.Enums
Imports Paratext.Scripture.Usfm
Imports PublishingAssistant.Resources.Localizations
Imports PublishingAssistant.Scripture.Extensions
Imports SIL.Reporting

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> 
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmJobSpecifications))
        Me.TextBoxTTMFontRunningHeaderSize.Name = "TextBoxTTMFontRunningHeaderSize"
        Me.TextBoxTTMFontRunningHeaderSize.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxTTMFontRunningHeaderSize.TabIndex = 7
        Me.TextBoxTTMFontRunningHeaderSize.WordWrap = False
        '
        'LinkLabelTTMTextBoxFontRunningHeaderSize
        '
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.AutoSize = True
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Location = New System.Drawing.Point(20, 65)
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Name = "LinkLabelTTMTextBoxFontRunningHeaderSize"
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Size = New System.Drawing.Size(289, 17)
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.TabIndex = 97
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.TabStop = True
        Me.LinkLabelTTMTextBoxFontRunningHeaderSize.Text = "Header Font Size (from Headers / Footers tab)"
        '
        'TextBoxTTMRunningHeaderSpaceBelow
        '
        Me.TextBoxTTMRunningHeaderSpaceBelow.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxTTMRunningHeaderSpaceBelow.Location = New System.Drawing.Point(528, 124)
        Me.TextBoxTTMRunningHeaderSpaceBelow.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTTMRunningHeaderSpaceBelow.Name = "TextBoxTTMRunningHeaderSpaceBelow"
        Me.TextBoxTTMRunningHeaderSpaceBelow.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxTTMRunningHeaderSpaceBelow.TabIndex = 9
        Me.TextBoxTTMRunningHeaderSpaceBelow.WordWrap = False
        '
        'LinkLabelAlignmentHelperRunningHeaderSpaceBelow
        '
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Location = New System.Drawing.Point(20, 124)
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Name = "LinkLabelAlignmentHelperRunningHeaderSpaceBelow"
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Size = New System.Drawing.Size(499, 40)
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.TabIndex = 94
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.TabStop = True
        Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Text = "Space between bottom of header and top of body frame (from Headers / Footers tab - Space Between Header and Text)"
        '
        'ppTTMMarginToTopOfHeaderOffset
        '
        Me.ppTTMMarginToTopOfHeaderOffset.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppTTMMarginToTopOfHeaderOffset.Location = New System.Drawing.Point(528, 34)
        Me.ppTTMMarginToTopOfHeaderOffset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTTMMarginToTopOfHeaderOffset.Name = "ppTTMMarginToTopOfHeaderOffset"
        Me.ppTTMMarginToTopOfHeaderOffset.Size = New System.Drawing.Size(185, 25)
        Me.ppTTMMarginToTopOfHeaderOffset.TabIndex = 6
        Me.ppTTMMarginToTopOfHeaderOffset.WordWrap = False
        '
        'LinkLabelppMarginToTopOfHeaderOffset
        '
        Me.LinkLabelppMarginToTopOfHeaderOffset.AutoSize = True
        Me.LinkLabelppMarginToTopOfHeaderOffset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginToTopOfHeaderOffset.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginToTopOfHeaderOffset.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginToTopOfHeaderOffset.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginToTopOfHeaderOffset.Location = New System.Drawing.Point(20, 37)
        Me.LinkLabelppMarginToTopOfHeaderOffset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginToTopOfHeaderOffset.Name = "LinkLabelppMarginToTopOfHeaderOffset"
        Me.LinkLabelppMarginToTopOfHeaderOffset.Size = New System.Drawing.Size(290, 17)
        Me.LinkLabelppMarginToTopOfHeaderOffset.TabIndex = 74
        Me.LinkLabelppMarginToTopOfHeaderOffset.TabStop = True
        Me.LinkLabelppMarginToTopOfHeaderOffset.Text = "Space between top of page and top of header"
        '
        'TabPageAlignmentSettingsHelper
        '
        Me.TabPageAlignmentSettingsHelper.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPageAlignmentSettingsHelper.Controls.Add(Me.gbASHBasics)
        Me.TabPageAlignmentSettingsHelper.Controls.Add(Me.gbASHFootnote)
        Me.TabPageAlignmentSettingsHelper.Controls.Add(Me.gbASHCalculations)
        Me.TabPageAlignmentSettingsHelper.Location = New System.Drawing.Point(4, 30)
        Me.TabPageAlignmentSettingsHelper.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageAlignmentSettingsHelper.Name = "TabPageAlignmentSettingsHelper"
        Me.TabPageAlignmentSettingsHelper.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageAlignmentSettingsHelper.Size = New System.Drawing.Size(965, 567)
        Me.TabPageAlignmentSettingsHelper.TabIndex = 1
        Me.TabPageAlignmentSettingsHelper.Text = "   Alignment Settings Helper   "
        Me.TabPageAlignmentSettingsHelper.UseVisualStyleBackColor = True
        '
        'gbASHBasics
        '
        Me.gbASHBasics.Controls.Add(Me.TextBoxASHppMarginBottom)
        Me.gbASHBasics.Controls.Add(Me.LinkLabelASHppMarginBottom)
        Me.gbASHBasics.Controls.Add(Me.TextBoxASHppMarginTop)
        Me.gbASHBasics.Controls.Add(Me.LinkLabelASHppMarginTop)
        Me.gbASHBasics.Controls.Add(Me.LinkLabelASHppPageHeight)
        Me.gbASHBasics.Controls.Add(Me.TextBoxASHppPageHeight)
        Me.gbASHBasics.Controls.Add(Me.TextBoxASHppSpacingInterline)
        Me.gbASHBasics.Controls.Add(Me.LinkLabelASHppSpacingInterline)
        Me.gbASHBasics.Controls.Add(Me.TextBoxASHppFontSize)
        Me.gbASHBasics.Controls.Add(Me.LinkLabelASHppFontSize)
        Me.gbASHBasics.Controls.Add(Me.GroupBox5)
        Me.gbASHBasics.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.gbASHBasics.Location = New System.Drawing.Point(21, 10)
        Me.gbASHBasics.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHBasics.Name = "gbASHBasics"
        Me.gbASHBasics.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHBasics.Size = New System.Drawing.Size(923, 130)
        Me.gbASHBasics.TabIndex = 7
        Me.gbASHBasics.TabStop = False
        Me.gbASHBasics.Text = "Basics Tab Settings"
        '
        'TextBoxASHppMarginBottom
        '
        Me.TextBoxASHppMarginBottom.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHppMarginBottom.Location = New System.Drawing.Point(675, 59)
        Me.TextBoxASHppMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHppMarginBottom.Name = "TextBoxASHppMarginBottom"
        Me.TextBoxASHppMarginBottom.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHppMarginBottom.TabIndex = 12
        Me.TextBoxASHppMarginBottom.WordWrap = False
        '
        'LinkLabelASHppMarginBottom
        '
        Me.LinkLabelASHppMarginBottom.AutoSize = True
        Me.LinkLabelASHppMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHppMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHppMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppMarginBottom.Location = New System.Drawing.Point(493, 63)
        Me.LinkLabelASHppMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHppMarginBottom.Name = "LinkLabelASHppMarginBottom"
        Me.LinkLabelASHppMarginBottom.Size = New System.Drawing.Size(98, 17)
        Me.LinkLabelASHppMarginBottom.TabIndex = 91
        Me.LinkLabelASHppMarginBottom.TabStop = True
        Me.LinkLabelASHppMarginBottom.Text = "Bottom Margin"
        '
        'TextBoxASHppMarginTop
        '
        Me.TextBoxASHppMarginTop.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHppMarginTop.Location = New System.Drawing.Point(675, 30)
        Me.TextBoxASHppMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHppMarginTop.Name = "TextBoxASHppMarginTop"
        Me.TextBoxASHppMarginTop.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHppMarginTop.TabIndex = 11
        Me.TextBoxASHppMarginTop.WordWrap = False
        '
        'LinkLabelASHppMarginTop
        '
        Me.LinkLabelASHppMarginTop.AutoSize = True
        Me.LinkLabelASHppMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHppMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHppMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppMarginTop.Location = New System.Drawing.Point(493, 34)
        Me.LinkLabelASHppMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHppMarginTop.Name = "LinkLabelASHppMarginTop"
        Me.LinkLabelASHppMarginTop.Size = New System.Drawing.Size(76, 17)
        Me.LinkLabelASHppMarginTop.TabIndex = 89
        Me.LinkLabelASHppMarginTop.TabStop = True
        Me.LinkLabelASHppMarginTop.Text = "Top Margin"
        '
        'LinkLabelASHppPageHeight
        '
        Me.LinkLabelASHppPageHeight.AutoSize = True
        Me.LinkLabelASHppPageHeight.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHppPageHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHppPageHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppPageHeight.Location = New System.Drawing.Point(16, 91)
        Me.LinkLabelASHppPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHppPageHeight.Name = "LinkLabelASHppPageHeight"
        Me.LinkLabelASHppPageHeight.Size = New System.Drawing.Size(81, 17)
        Me.LinkLabelASHppPageHeight.TabIndex = 88
        Me.LinkLabelASHppPageHeight.TabStop = True
        Me.LinkLabelASHppPageHeight.Text = "Page Height"
        '
        'TextBoxASHppPageHeight
        '
        Me.TextBoxASHppPageHeight.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHppPageHeight.Location = New System.Drawing.Point(200, 89)
        Me.TextBoxASHppPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHppPageHeight.Name = "TextBoxASHppPageHeight"
        Me.TextBoxASHppPageHeight.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHppPageHeight.TabIndex = 10
        Me.TextBoxASHppPageHeight.WordWrap = False
        '
        'TextBoxASHppSpacingInterline
        '
        Me.TextBoxASHppSpacingInterline.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHppSpacingInterline.Location = New System.Drawing.Point(200, 59)
        Me.TextBoxASHppSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHppSpacingInterline.Name = "TextBoxASHppSpacingInterline"
        Me.TextBoxASHppSpacingInterline.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHppSpacingInterline.TabIndex = 9
        Me.TextBoxASHppSpacingInterline.WordWrap = False
        '
        'LinkLabelASHppSpacingInterline
        '
        Me.LinkLabelASHppSpacingInterline.AutoSize = True
        Me.LinkLabelASHppSpacingInterline.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHppSpacingInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHppSpacingInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppSpacingInterline.Location = New System.Drawing.Point(16, 63)
        Me.LinkLabelASHppSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHppSpacingInterline.Name = "LinkLabelASHppSpacingInterline"
        Me.LinkLabelASHppSpacingInterline.Size = New System.Drawing.Size(149, 17)
        Me.LinkLabelASHppSpacingInterline.TabIndex = 82
        Me.LinkLabelASHppSpacingInterline.TabStop = True
        Me.LinkLabelASHppSpacingInterline.Text = "Line Spacing (Leading) "
        '
        'TextBoxASHppFontSize
        '
        Me.TextBoxASHppFontSize.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHppFontSize.Location = New System.Drawing.Point(200, 30)
        Me.TextBoxASHppFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHppFontSize.Name = "TextBoxASHppFontSize"
        Me.TextBoxASHppFontSize.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHppFontSize.TabIndex = 8
        Me.TextBoxASHppFontSize.WordWrap = False
        '
        'LinkLabelASHppFontSize
        '
        Me.LinkLabelASHppFontSize.AutoSize = True
        Me.LinkLabelASHppFontSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelASHppFontSize.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppFontSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHppFontSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHppFontSize.Location = New System.Drawing.Point(16, 34)
        Me.LinkLabelASHppFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHppFontSize.Name = "LinkLabelASHppFontSize"
        Me.LinkLabelASHppFontSize.Size = New System.Drawing.Size(63, 17)
        Me.LinkLabelASHppFontSize.TabIndex = 73
        Me.LinkLabelASHppFontSize.TabStop = True
        Me.LinkLabelASHppFontSize.Text = "Font Size"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ppASHDescenderPadding)
        Me.GroupBox5.Controls.Add(Me.LinkLabelppASHDescenderPadding)
        Me.GroupBox5.Location = New System.Drawing.Point(469, 78)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox5.Size = New System.Drawing.Size(453, 52)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        '
        'ppASHDescenderPadding
        '
        Me.ppASHDescenderPadding.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppASHDescenderPadding.Location = New System.Drawing.Point(209, 18)
        Me.ppASHDescenderPadding.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppASHDescenderPadding.Name = "ppASHDescenderPadding"
        Me.ppASHDescenderPadding.Size = New System.Drawing.Size(204, 25)
        Me.ppASHDescenderPadding.TabIndex = 14
        Me.ppASHDescenderPadding.WordWrap = False
        '
        'LinkLabelppASHDescenderPadding
        '
        Me.LinkLabelppASHDescenderPadding.AutoSize = True
        Me.LinkLabelppASHDescenderPadding.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelppASHDescenderPadding.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppASHDescenderPadding.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppASHDescenderPadding.Location = New System.Drawing.Point(24, 22)
        Me.LinkLabelppASHDescenderPadding.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppASHDescenderPadding.Name = "LinkLabelppASHDescenderPadding"
        Me.LinkLabelppASHDescenderPadding.Size = New System.Drawing.Size(126, 17)
        Me.LinkLabelppASHDescenderPadding.TabIndex = 93
        Me.LinkLabelppASHDescenderPadding.TabStop = True
        Me.LinkLabelppASHDescenderPadding.Text = "Descender padding"
        '
        'gbASHFootnote
        '
        Me.gbASHFootnote.Controls.Add(Me.ButtonASHApplyFootnoteRecommendations)
        Me.gbASHFootnote.Controls.Add(Me.TextBoxNoteframeRuleLeading)
        Me.gbASHFootnote.Controls.Add(Me.LinkLabelNoteframeRuleLeading)
        Me.gbASHFootnote.Controls.Add(Me.TextBoxASHNoteLeading)
        Me.gbASHFootnote.Controls.Add(Me.LinkLabelASHNoteLeading)
        Me.gbASHFootnote.Controls.Add(Me.TextBoxASHNoteFontsize)
        Me.gbASHFootnote.Controls.Add(Me.LinkLabelASHNoteFontsize)
        Me.gbASHFootnote.Controls.Add(Me.ppASHNotePercentage)
        Me.gbASHFootnote.Controls.Add(Me.LinkLabelppASHNotePercentage)
        Me.gbASHFootnote.Location = New System.Drawing.Point(21, 453)
        Me.gbASHFootnote.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHFootnote.Name = "gbASHFootnote"
        Me.gbASHFootnote.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHFootnote.Size = New System.Drawing.Size(921, 103)
        Me.gbASHFootnote.TabIndex = 9
        Me.gbASHFootnote.TabStop = False
        Me.gbASHFootnote.Text = "Footnote Recommendations"
        '
        'ButtonASHApplyFootnoteRecommendations
        '
        Me.ButtonASHApplyFootnoteRecommendations.Location = New System.Drawing.Point(781, 42)
        Me.ButtonASHApplyFootnoteRecommendations.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonASHApplyFootnoteRecommendations.Name = "ButtonASHApplyFootnoteRecommendations"
        Me.ButtonASHApplyFootnoteRecommendations.Size = New System.Drawing.Size(117, 30)
        Me.ButtonASHApplyFootnoteRecommendations.TabIndex = 23
        Me.ButtonASHApplyFootnoteRecommendations.Text = "Apply"
        Me.ButtonASHApplyFootnoteRecommendations.UseVisualStyleBackColor = True
        '
        'TextBoxNoteframeRuleLeading
        '
        Me.TextBoxNoteframeRuleLeading.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxNoteframeRuleLeading.Location = New System.Drawing.Point(545, 59)
        Me.TextBoxNoteframeRuleLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxNoteframeRuleLeading.Name = "TextBoxNoteframeRuleLeading"
        Me.TextBoxNoteframeRuleLeading.Size = New System.Drawing.Size(116, 25)
        Me.TextBoxNoteframeRuleLeading.TabIndex = 22
        Me.TextBoxNoteframeRuleLeading.WordWrap = False
        '
        'LinkLabelNoteframeRuleLeading
        '
        Me.LinkLabelNoteframeRuleLeading.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelNoteframeRuleLeading.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelNoteframeRuleLeading.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelNoteframeRuleLeading.Location = New System.Drawing.Point(325, 62)
        Me.LinkLabelNoteframeRuleLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelNoteframeRuleLeading.Name = "LinkLabelNoteframeRuleLeading"
        Me.LinkLabelNoteframeRuleLeading.Size = New System.Drawing.Size(216, 17)
        Me.LinkLabelNoteframeRuleLeading.TabIndex = 97
        Me.LinkLabelNoteframeRuleLeading.TabStop = True
        Me.LinkLabelNoteframeRuleLeading.Text = "Note frame rule leading"
        Me.LinkLabelNoteframeRuleLeading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxASHNoteLeading
        '
        Me.TextBoxASHNoteLeading.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHNoteLeading.Location = New System.Drawing.Point(545, 30)
        Me.TextBoxASHNoteLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHNoteLeading.Name = "TextBoxASHNoteLeading"
        Me.TextBoxASHNoteLeading.Size = New System.Drawing.Size(116, 25)
        Me.TextBoxASHNoteLeading.TabIndex = 21
        Me.TextBoxASHNoteLeading.WordWrap = False
        '
        'LinkLabelASHNoteLeading
        '
        Me.LinkLabelASHNoteLeading.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHNoteLeading.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHNoteLeading.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHNoteLeading.Location = New System.Drawing.Point(322, 38)
        Me.LinkLabelASHNoteLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHNoteLeading.Name = "LinkLabelASHNoteLeading"
        Me.LinkLabelASHNoteLeading.Size = New System.Drawing.Size(219, 17)
        Me.LinkLabelASHNoteLeading.TabIndex = 95
        Me.LinkLabelASHNoteLeading.TabStop = True
        Me.LinkLabelASHNoteLeading.Text = "Leading for notes"
        Me.LinkLabelASHNoteLeading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxASHNoteFontsize
        '
        Me.TextBoxASHNoteFontsize.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHNoteFontsize.Location = New System.Drawing.Point(200, 59)
        Me.TextBoxASHNoteFontsize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHNoteFontsize.Name = "TextBoxASHNoteFontsize"
        Me.TextBoxASHNoteFontsize.Size = New System.Drawing.Size(116, 25)
        Me.TextBoxASHNoteFontsize.TabIndex = 20
        Me.TextBoxASHNoteFontsize.WordWrap = False
        '
        'LinkLabelASHNoteFontsize
        '
        Me.LinkLabelASHNoteFontsize.AutoSize = True
        Me.LinkLabelASHNoteFontsize.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelASHNoteFontsize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHNoteFontsize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHNoteFontsize.Location = New System.Drawing.Point(19, 57)
        Me.LinkLabelASHNoteFontsize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHNoteFontsize.Name = "LinkLabelASHNoteFontsize"
        Me.LinkLabelASHNoteFontsize.Size = New System.Drawing.Size(120, 17)
        Me.LinkLabelASHNoteFontsize.TabIndex = 93
        Me.LinkLabelASHNoteFontsize.TabStop = True
        Me.LinkLabelASHNoteFontsize.Text = "Font size for notes"
        '
        'ppASHNotePercentage
        '
        Me.ppASHNotePercentage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppASHNotePercentage.Location = New System.Drawing.Point(200, 30)
        Me.ppASHNotePercentage.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppASHNotePercentage.Name = "ppASHNotePercentage"
        Me.ppASHNotePercentage.Size = New System.Drawing.Size(116, 25)
        Me.ppASHNotePercentage.TabIndex = 19
        Me.ppASHNotePercentage.Text = "75"
        Me.ppASHNotePercentage.WordWrap = False
        '
        'LinkLabelppASHNotePercentage
        '
        Me.LinkLabelppASHNotePercentage.AutoSize = True
        Me.LinkLabelppASHNotePercentage.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelppASHNotePercentage.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppASHNotePercentage.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppASHNotePercentage.Location = New System.Drawing.Point(19, 33)
        Me.LinkLabelppASHNotePercentage.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppASHNotePercentage.Name = "LinkLabelppASHNotePercentage"
        Me.LinkLabelppASHNotePercentage.Size = New System.Drawing.Size(126, 17)
        Me.LinkLabelppASHNotePercentage.TabIndex = 91
        Me.LinkLabelppASHNotePercentage.TabStop = True
        Me.LinkLabelppASHNotePercentage.Text = "Desired Percentage"
        '
        'gbASHCalculations
        '
        Me.gbASHCalculations.Controls.Add(Me.ButtonASHApplySettingMargins)
        Me.gbASHCalculations.Controls.Add(Me.ButtonASHApplySettingReduceLeading)
        Me.gbASHCalculations.Controls.Add(Me.ButtonASHApplySettingExpandLeading)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendNewBottomMargin)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHRecommendNewBottomMargin)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabel1ASHRecommendNewTopMarginB)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHRecommendNewTopMargin)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendNewTopMarginA)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendNewMargins)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabel1ASHRecommendedExpandLeadingB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendPossibleLineCountB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHCurrentLineCountB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabel1ASHRecommendPossibleLineCountA)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHRecommendPossibleLineCount)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHCurrentLineCount)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendReducedLeadingB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHCurrentLineCountA)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendReducedLeadingA)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendedExpandLeadingA)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHRecommendReducedLeading)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHRecommendedExpandLeading)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHRecommendations)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHAnotherLineShortageB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHAnotherLineShortageA)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHAnotherLineShortage)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints)
        Me.gbASHCalculations.Controls.Add(Me.LinkLabelASHBodyFrameHeight)
        Me.gbASHCalculations.Controls.Add(Me.TextBoxASHBodyFrameHeight)
        Me.gbASHCalculations.Controls.Add(Me.ComboBoxASHBodyFrameHeightUnits)
        Me.gbASHCalculations.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.gbASHCalculations.Location = New System.Drawing.Point(21, 151)
        Me.gbASHCalculations.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHCalculations.Name = "gbASHCalculations"
        Me.gbASHCalculations.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.gbASHCalculations.Size = New System.Drawing.Size(923, 295)
        Me.gbASHCalculations.TabIndex = 8
        Me.gbASHCalculations.TabStop = False
        Me.gbASHCalculations.Text = "Calculated Values"
        '
        'ButtonASHApplySettingMargins
        '
        Me.ButtonASHApplySettingMargins.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonASHApplySettingMargins.Location = New System.Drawing.Point(781, 256)
        Me.ButtonASHApplySettingMargins.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonASHApplySettingMargins.Name = "ButtonASHApplySettingMargins"
        Me.ButtonASHApplySettingMargins.Size = New System.Drawing.Size(117, 30)
        Me.ButtonASHApplySettingMargins.TabIndex = 18
        Me.ButtonASHApplySettingMargins.Text = "Apply"
        Me.ButtonASHApplySettingMargins.UseVisualStyleBackColor = True
        '
        'ButtonASHApplySettingReduceLeading
        '
        Me.ButtonASHApplySettingReduceLeading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonASHApplySettingReduceLeading.Location = New System.Drawing.Point(781, 200)
        Me.ButtonASHApplySettingReduceLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonASHApplySettingReduceLeading.Name = "ButtonASHApplySettingReduceLeading"
        Me.ButtonASHApplySettingReduceLeading.Size = New System.Drawing.Size(117, 30)
        Me.ButtonASHApplySettingReduceLeading.TabIndex = 17
        Me.ButtonASHApplySettingReduceLeading.Text = "Apply"
        Me.ButtonASHApplySettingReduceLeading.UseVisualStyleBackColor = True
        '
        'ButtonASHApplySettingExpandLeading
        '
        Me.ButtonASHApplySettingExpandLeading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonASHApplySettingExpandLeading.Location = New System.Drawing.Point(781, 158)
        Me.ButtonASHApplySettingExpandLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonASHApplySettingExpandLeading.Name = "ButtonASHApplySettingExpandLeading"
        Me.ButtonASHApplySettingExpandLeading.Size = New System.Drawing.Size(117, 30)
        Me.ButtonASHApplySettingExpandLeading.TabIndex = 16
        Me.ButtonASHApplySettingExpandLeading.Text = "Apply"
        Me.ButtonASHApplySettingExpandLeading.UseVisualStyleBackColor = True
        '
        'LinkLabelASHRecommendNewBottomMargin
        '
        Me.LinkLabelASHRecommendNewBottomMargin.AutoSize = True
        Me.LinkLabelASHRecommendNewBottomMargin.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHRecommendNewBottomMargin.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHRecommendNewBottomMargin.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHRecommendNewBottomMargin.Location = New System.Drawing.Point(643, 261)
        Me.LinkLabelASHRecommendNewBottomMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendNewBottomMargin.Name = "LinkLabelASHRecommendNewBottomMargin"
        Me.LinkLabelASHRecommendNewBottomMargin.Size = New System.Drawing.Size(36, 17)
        Me.LinkLabelASHRecommendNewBottomMargin.TabIndex = 132
        Me.LinkLabelASHRecommendNewBottomMargin.TabStop = True
        Me.LinkLabelASHRecommendNewBottomMargin.Text = "mm."
        '
        'TextBoxASHRecommendNewBottomMargin
        '
        Me.TextBoxASHRecommendNewBottomMargin.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHRecommendNewBottomMargin.Location = New System.Drawing.Point(585, 257)
        Me.TextBoxASHRecommendNewBottomMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHRecommendNewBottomMargin.Name = "TextBoxASHRecommendNewBottomMargin"
        Me.TextBoxASHRecommendNewBottomMargin.ReadOnly = True
        Me.TextBoxASHRecommendNewBottomMargin.Size = New System.Drawing.Size(51, 25)
        Me.TextBoxASHRecommendNewBottomMargin.TabIndex = 131
        Me.TextBoxASHRecommendNewBottomMargin.TabStop = False
        Me.TextBoxASHRecommendNewBottomMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHRecommendNewBottomMargin.WordWrap = False
        '
        'LinkLabel1ASHRecommendNewTopMarginB
        '
        Me.LinkLabel1ASHRecommendNewTopMarginB.AutoSize = True
        Me.LinkLabel1ASHRecommendNewTopMarginB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabel1ASHRecommendNewTopMarginB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1ASHRecommendNewTopMarginB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabel1ASHRecommendNewTopMarginB.Location = New System.Drawing.Point(359, 261)
        Me.LinkLabel1ASHRecommendNewTopMarginB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabel1ASHRecommendNewTopMarginB.Name = "LinkLabel1ASHRecommendNewTopMarginB"
        Me.LinkLabel1ASHRecommendNewTopMarginB.Size = New System.Drawing.Size(205, 17)
        Me.LinkLabel1ASHRecommendNewTopMarginB.TabIndex = 130
        Me.LinkLabel1ASHRecommendNewTopMarginB.TabStop = True
        Me.LinkLabel1ASHRecommendNewTopMarginB.Text = "mm and your bottom margin to"
        '
        'TextBoxASHRecommendNewTopMargin
        '
        Me.TextBoxASHRecommendNewTopMargin.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHRecommendNewTopMargin.Location = New System.Drawing.Point(297, 257)
        Me.TextBoxASHRecommendNewTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHRecommendNewTopMargin.Name = "TextBoxASHRecommendNewTopMargin"
        Me.TextBoxASHRecommendNewTopMargin.ReadOnly = True
        Me.TextBoxASHRecommendNewTopMargin.Size = New System.Drawing.Size(56, 25)
        Me.TextBoxASHRecommendNewTopMargin.TabIndex = 129
        Me.TextBoxASHRecommendNewTopMargin.TabStop = False
        Me.TextBoxASHRecommendNewTopMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHRecommendNewTopMargin.WordWrap = False
        '
        'LinkLabelASHRecommendNewTopMarginA
        '
        Me.LinkLabelASHRecommendNewTopMarginA.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHRecommendNewTopMarginA.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHRecommendNewTopMarginA.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHRecommendNewTopMarginA.Location = New System.Drawing.Point(5, 261)
        Me.LinkLabelASHRecommendNewTopMarginA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendNewTopMarginA.Name = "LinkLabelASHRecommendNewTopMarginA"
        Me.LinkLabelASHRecommendNewTopMarginA.Size = New System.Drawing.Size(285, 21)
        Me.LinkLabelASHRecommendNewTopMarginA.TabIndex = 128
        Me.LinkLabelASHRecommendNewTopMarginA.TabStop = True
        Me.LinkLabelASHRecommendNewTopMarginA.Text = "For example, set your top margin to"
        Me.LinkLabelASHRecommendNewTopMarginA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LinkLabelASHRecommendNewMargins
        '
        Me.LinkLabelASHRecommendNewMargins.Font = New System.Drawing.Font("Arial Narrow", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelASHRecommendNewMargins.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHRecommendNewMargins.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHRecommendNewMargins.Location = New System.Drawing.Point(19, 233)
        Me.LinkLabelASHRecommendNewMargins.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendNewMargins.Name = "LinkLabelASHRecommendNewMargins"
        Me.LinkLabelASHRecommendNewMargins.Size = New System.Drawing.Size(605, 21)
        Me.LinkLabelASHRecommendNewMargins.TabIndex = 124
        Me.LinkLabelASHRecommendNewMargins.TabStop = True
        Me.LinkLabelASHRecommendNewMargins.Text = "c) Add the extra space to your top and/or bottom margins.  "
        '
        'LinkLabel1ASHRecommendedExpandLeadingB
        '
        Me.LinkLabel1ASHRecommendedExpandLeadingB.AutoSize = True
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabel1ASHRecommendedExpandLeadingB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1ASHRecommendedExpandLeadingB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Location = New System.Drawing.Point(359, 162)
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Name = "LinkLabel1ASHRecommendedExpandLeadingB"
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Size = New System.Drawing.Size(25, 17)
        Me.LinkLabel1ASHRecommendedExpandLeadingB.TabIndex = 123
        Me.LinkLabel1ASHRecommendedExpandLeadingB.TabStop = True
        Me.LinkLabel1ASHRecommendedExpandLeadingB.Text = "pt."
        '
        'LinkLabelASHRecommendPossibleLineCountB
        '
        Me.LinkLabelASHRecommendPossibleLineCountB.AutoSize = True
        Me.LinkLabelASHRecommendPossibleLineCountB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHRecommendPossibleLineCountB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHRecommendPossibleLineCountB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHRecommendPossibleLineCountB.Location = New System.Drawing.Point(569, 201)
        Me.LinkLabelASHRecommendPossibleLineCountB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendPossibleLineCountB.Name = "LinkLabelASHRecommendPossibleLineCountB"
        Me.LinkLabelASHRecommendPossibleLineCountB.Size = New System.Drawing.Size(177, 17)
        Me.LinkLabelASHRecommendPossibleLineCountB.TabIndex = 122
        Me.LinkLabelASHRecommendPossibleLineCountB.TabStop = True
        Me.LinkLabelASHRecommendPossibleLineCountB.Text = "lines of verse text per page."
        '
        'LinkLabelASHCurrentLineCountB
        '
        Me.LinkLabelASHCurrentLineCountB.AutoSize = True
        Me.LinkLabelASHCurrentLineCountB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHCurrentLineCountB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHCurrentLineCountB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHCurrentLineCountB.Location = New System.Drawing.Point(571, 162)
        Me.LinkLabelASHCurrentLineCountB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHCurrentLineCountB.Name = "LinkLabelASHCurrentLineCountB"
        Me.LinkLabelASHCurrentLineCountB.Size = New System.Drawing.Size(177, 17)
        Me.LinkLabelASHCurrentLineCountB.TabIndex = 121
        Me.LinkLabelASHCurrentLineCountB.TabStop = True
        Me.LinkLabelASHCurrentLineCountB.Text = "lines of verse text per page."
        '
        'LinkLabel1ASHRecommendPossibleLineCountA
        '
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabel1ASHRecommendPossibleLineCountA.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1ASHRecommendPossibleLineCountA.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Location = New System.Drawing.Point(392, 201)
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Name = "LinkLabel1ASHRecommendPossibleLineCountA"
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Size = New System.Drawing.Size(117, 17)
        Me.LinkLabel1ASHRecommendPossibleLineCountA.TabIndex = 120
        Me.LinkLabel1ASHRecommendPossibleLineCountA.TabStop = True
        Me.LinkLabel1ASHRecommendPossibleLineCountA.Text = "You will then have"
        Me.LinkLabel1ASHRecommendPossibleLineCountA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxASHRecommendPossibleLineCount
        '
        Me.TextBoxASHRecommendPossibleLineCount.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHRecommendPossibleLineCount.Location = New System.Drawing.Point(512, 197)
        Me.TextBoxASHRecommendPossibleLineCount.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHRecommendPossibleLineCount.Name = "TextBoxASHRecommendPossibleLineCount"
        Me.TextBoxASHRecommendPossibleLineCount.ReadOnly = True
        Me.TextBoxASHRecommendPossibleLineCount.Size = New System.Drawing.Size(51, 25)
        Me.TextBoxASHRecommendPossibleLineCount.TabIndex = 119
        Me.TextBoxASHRecommendPossibleLineCount.TabStop = False
        Me.TextBoxASHRecommendPossibleLineCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHRecommendPossibleLineCount.WordWrap = False
        '
        'TextBoxASHCurrentLineCount
        '
        Me.TextBoxASHCurrentLineCount.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHCurrentLineCount.Location = New System.Drawing.Point(512, 159)
        Me.TextBoxASHCurrentLineCount.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHCurrentLineCount.Name = "TextBoxASHCurrentLineCount"
        Me.TextBoxASHCurrentLineCount.ReadOnly = True
        Me.TextBoxASHCurrentLineCount.Size = New System.Drawing.Size(51, 25)
        Me.TextBoxASHCurrentLineCount.TabIndex = 118
        Me.TextBoxASHCurrentLineCount.TabStop = False
        Me.TextBoxASHCurrentLineCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHCurrentLineCount.WordWrap = False
        '
        'LinkLabelASHRecommendReducedLeadingB
        '
        Me.LinkLabelASHRecommendReducedLeadingB.AutoSize = True
        Me.LinkLabelASHRecommendReducedLeadingB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHRecommendReducedLeadingB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHRecommendReducedLeadingB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHRecommendReducedLeadingB.Location = New System.Drawing.Point(359, 201)
        Me.LinkLabelASHRecommendReducedLeadingB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendReducedLeadingB.Name = "LinkLabelASHRecommendReducedLeadingB"
        Me.LinkLabelASHRecommendReducedLeadingB.Size = New System.Drawing.Size(25, 17)
        Me.LinkLabelASHRecommendReducedLeadingB.TabIndex = 117
        Me.LinkLabelASHRecommendReducedLeadingB.TabStop = True
        Me.LinkLabelASHRecommendReducedLeadingB.Text = "pt."
        '
        'LinkLabelASHCurrentLineCountA
        '
        Me.LinkLabelASHCurrentLineCountA.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHCurrentLineCountA.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHCurrentLineCountA.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHCurrentLineCountA.Location = New System.Drawing.Point(389, 162)
        Me.LinkLabelASHCurrentLineCountA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHCurrentLineCountA.Name = "LinkLabelASHCurrentLineCountA"
        Me.LinkLabelASHCurrentLineCountA.Size = New System.Drawing.Size(120, 17)
        Me.LinkLabelASHCurrentLineCountA.TabIndex = 116
        Me.LinkLabelASHCurrentLineCountA.TabStop = True
        Me.LinkLabelASHCurrentLineCountA.Text = "You will still have"
        Me.LinkLabelASHCurrentLineCountA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LinkLabelASHRecommendReducedLeadingA
        '
        Me.LinkLabelASHRecommendReducedLeadingA.Font = New System.Drawing.Font("Arial Narrow", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelASHRecommendReducedLeadingA.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHRecommendReducedLeadingA.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHRecommendReducedLeadingA.Location = New System.Drawing.Point(19, 198)
        Me.LinkLabelASHRecommendReducedLeadingA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendReducedLeadingA.Name = "LinkLabelASHRecommendReducedLeadingA"
        Me.LinkLabelASHRecommendReducedLeadingA.Size = New System.Drawing.Size(272, 21)
        Me.LinkLabelASHRecommendReducedLeadingA.TabIndex = 115
        Me.LinkLabelASHRecommendReducedLeadingA.TabStop = True
        Me.LinkLabelASHRecommendReducedLeadingA.Text = "b) If it's possible to reduce your leading to"
        '
        'LinkLabelASHRecommendedExpandLeadingA
        '
        Me.LinkLabelASHRecommendedExpandLeadingA.Font = New System.Drawing.Font("Arial Narrow", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelASHRecommendedExpandLeadingA.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHRecommendedExpandLeadingA.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHRecommendedExpandLeadingA.Location = New System.Drawing.Point(19, 161)
        Me.LinkLabelASHRecommendedExpandLeadingA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendedExpandLeadingA.Name = "LinkLabelASHRecommendedExpandLeadingA"
        Me.LinkLabelASHRecommendedExpandLeadingA.Size = New System.Drawing.Size(272, 21)
        Me.LinkLabelASHRecommendedExpandLeadingA.TabIndex = 114
        Me.LinkLabelASHRecommendedExpandLeadingA.TabStop = True
        Me.LinkLabelASHRecommendedExpandLeadingA.Text = "a) Expand your leading to"
        '
        'TextBoxASHRecommendReducedLeading
        '
        Me.TextBoxASHRecommendReducedLeading.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHRecommendReducedLeading.Location = New System.Drawing.Point(297, 197)
        Me.TextBoxASHRecommendReducedLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHRecommendReducedLeading.Name = "TextBoxASHRecommendReducedLeading"
        Me.TextBoxASHRecommendReducedLeading.ReadOnly = True
        Me.TextBoxASHRecommendReducedLeading.Size = New System.Drawing.Size(56, 25)
        Me.TextBoxASHRecommendReducedLeading.TabIndex = 113
        Me.TextBoxASHRecommendReducedLeading.TabStop = False
        Me.TextBoxASHRecommendReducedLeading.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHRecommendReducedLeading.WordWrap = False
        '
        'TextBoxASHRecommendedExpandLeading
        '
        Me.TextBoxASHRecommendedExpandLeading.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHRecommendedExpandLeading.Location = New System.Drawing.Point(297, 159)
        Me.TextBoxASHRecommendedExpandLeading.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHRecommendedExpandLeading.Name = "TextBoxASHRecommendedExpandLeading"
        Me.TextBoxASHRecommendedExpandLeading.ReadOnly = True
        Me.TextBoxASHRecommendedExpandLeading.Size = New System.Drawing.Size(56, 25)
        Me.TextBoxASHRecommendedExpandLeading.TabIndex = 112
        Me.TextBoxASHRecommendedExpandLeading.TabStop = False
        Me.TextBoxASHRecommendedExpandLeading.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHRecommendedExpandLeading.WordWrap = False
        '
        'LinkLabelASHRecommendations
        '
        Me.LinkLabelASHRecommendations.AutoSize = True
        Me.LinkLabelASHRecommendations.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.LinkLabelASHRecommendations.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHRecommendations.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHRecommendations.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHRecommendations.Location = New System.Drawing.Point(15, 126)
        Me.LinkLabelASHRecommendations.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHRecommendations.Name = "LinkLabelASHRecommendations"
        Me.LinkLabelASHRecommendations.Size = New System.Drawing.Size(413, 19)
        Me.LinkLabelASHRecommendations.TabIndex = 111
        Me.LinkLabelASHRecommendations.TabStop = True
        Me.LinkLabelASHRecommendations.Text = "It is recommended that you do one of the following:"
        '
        'LinkLabelASHAnotherLineShortageB
        '
        Me.LinkLabelASHAnotherLineShortageB.AutoSize = True
        Me.LinkLabelASHAnotherLineShortageB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHAnotherLineShortageB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHAnotherLineShortageB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHAnotherLineShortageB.Location = New System.Drawing.Point(360, 89)
        Me.LinkLabelASHAnotherLineShortageB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHAnotherLineShortageB.Name = "LinkLabelASHAnotherLineShortageB"
        Me.LinkLabelASHAnotherLineShortageB.Size = New System.Drawing.Size(359, 17)
        Me.LinkLabelASHAnotherLineShortageB.TabIndex = 109
        Me.LinkLabelASHAnotherLineShortageB.TabStop = True
        Me.LinkLabelASHAnotherLineShortageB.Text = "points less than what you'd need for another line of text.)"
        '
        'LinkLabelASHAnotherLineShortageA
        '
        Me.LinkLabelASHAnotherLineShortageA.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHAnotherLineShortageA.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHAnotherLineShortageA.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHAnotherLineShortageA.Location = New System.Drawing.Point(5, 89)
        Me.LinkLabelASHAnotherLineShortageA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHAnotherLineShortageA.Name = "LinkLabelASHAnotherLineShortageA"
        Me.LinkLabelASHAnotherLineShortageA.Size = New System.Drawing.Size(285, 17)
        Me.LinkLabelASHAnotherLineShortageA.TabIndex = 108
        Me.LinkLabelASHAnotherLineShortageA.TabStop = True
        Me.LinkLabelASHAnotherLineShortageA.Text = "( This is "
        Me.LinkLabelASHAnotherLineShortageA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxASHAnotherLineShortage
        '
        Me.TextBoxASHAnotherLineShortage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHAnotherLineShortage.Location = New System.Drawing.Point(299, 84)
        Me.TextBoxASHAnotherLineShortage.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHAnotherLineShortage.Name = "TextBoxASHAnotherLineShortage"
        Me.TextBoxASHAnotherLineShortage.ReadOnly = True
        Me.TextBoxASHAnotherLineShortage.Size = New System.Drawing.Size(56, 25)
        Me.TextBoxASHAnotherLineShortage.TabIndex = 107
        Me.TextBoxASHAnotherLineShortage.TabStop = False
        Me.TextBoxASHAnotherLineShortage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHAnotherLineShortage.WordWrap = False
        '
        'LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB
        '
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.AutoSize = True
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Location = New System.Drawing.Point(360, 59)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Name = "LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB"
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Size = New System.Drawing.Size(417, 17)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.TabIndex = 106
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.TabStop = True
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB.Text = "extra points from the verse baseline down to the footnote baseline."
        '
        'LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA
        '
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Location = New System.Drawing.Point(5, 59)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Name = "LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA"
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Size = New System.Drawing.Size(285, 17)
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.TabIndex = 105
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.TabStop = True
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.Text = "You currently have "
        Me.LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxASHAvailableWhiteSpaceAtBottomInPoints
        '
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Location = New System.Drawing.Point(299, 55)
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Name = "TextBoxASHAvailableWhiteSpaceAtBottomInPoints"
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.ReadOnly = True
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Size = New System.Drawing.Size(56, 25)
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.TabIndex = 104
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.TabStop = False
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHAvailableWhiteSpaceAtBottomInPoints.WordWrap = False
        '
        'LinkLabelASHBodyFrameHeight
        '
        Me.LinkLabelASHBodyFrameHeight.AutoSize = True
        Me.LinkLabelASHBodyFrameHeight.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelASHBodyFrameHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelASHBodyFrameHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelASHBodyFrameHeight.Location = New System.Drawing.Point(16, 25)
        Me.LinkLabelASHBodyFrameHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelASHBodyFrameHeight.Name = "LinkLabelASHBodyFrameHeight"
        Me.LinkLabelASHBodyFrameHeight.Size = New System.Drawing.Size(164, 17)
        Me.LinkLabelASHBodyFrameHeight.TabIndex = 91
        Me.LinkLabelASHBodyFrameHeight.TabStop = True
        Me.LinkLabelASHBodyFrameHeight.Text = "Usable BodyFrame Height"
        '
        'TextBoxASHBodyFrameHeight
        '
        Me.TextBoxASHBodyFrameHeight.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxASHBodyFrameHeight.Location = New System.Drawing.Point(200, 16)
        Me.TextBoxASHBodyFrameHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxASHBodyFrameHeight.Name = "TextBoxASHBodyFrameHeight"
        Me.TextBoxASHBodyFrameHeight.ReadOnly = True
        Me.TextBoxASHBodyFrameHeight.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxASHBodyFrameHeight.TabIndex = 90
        Me.TextBoxASHBodyFrameHeight.TabStop = False
        Me.TextBoxASHBodyFrameHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxASHBodyFrameHeight.WordWrap = False
        '
        'ComboBoxASHBodyFrameHeightUnits
        '
        Me.ComboBoxASHBodyFrameHeightUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxASHBodyFrameHeightUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxASHBodyFrameHeightUnits.FormattingEnabled = True
        Me.ComboBoxASHBodyFrameHeightUnits.Location = New System.Drawing.Point(411, 16)
        Me.ComboBoxASHBodyFrameHeightUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxASHBodyFrameHeightUnits.Name = "ComboBoxASHBodyFrameHeightUnits"
        Me.ComboBoxASHBodyFrameHeightUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxASHBodyFrameHeightUnits.TabIndex = 15
        '
        'TabPageCalculateNoteFramesBottomInsetSpacing
        '
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Controls.Add(Me.HelpBoxControlNoteframeBIS)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Controls.Add(Me.GroupBoxAutoAlignOptionalSettings)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Controls.Add(Me.GroupBoxGroupBoxAutoAlignCalculatedSettings)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Controls.Add(Me.GroupBoxAutoAlignBasicTabSettings)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(4, 30)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Name = "TabPageCalculateNoteFramesBottomInsetSpacing"
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(965, 567)
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.TabIndex = 0
        Me.TabPageCalculateNoteFramesBottomInsetSpacing.Text = "   Calculate NoteFrame's Bottom Inset Spacing    "
        '
        'HelpBoxControlNoteframeBIS
        '
        Me.HelpBoxControlNoteframeBIS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpBoxControlNoteframeBIS.HelpText = resources.GetString("HelpBoxControlNoteframeBIS.HelpText")
        Me.HelpBoxControlNoteframeBIS.Location = New System.Drawing.Point(0, 495)
        Me.HelpBoxControlNoteframeBIS.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.HelpBoxControlNoteframeBIS.Name = "HelpBoxControlNoteframeBIS"
        Me.HelpBoxControlNoteframeBIS.Size = New System.Drawing.Size(965, 68)
        Me.HelpBoxControlNoteframeBIS.TabIndex = 95
        Me.HelpBoxControlNoteframeBIS.TabStop = False
        '
        'GroupBoxAutoAlignOptionalSettings
        '
        Me.GroupBoxAutoAlignOptionalSettings.Controls.Add(Me.ppBISFootnoteBaselineOffset)
        Me.GroupBoxAutoAlignOptionalSettings.Controls.Add(Me.LinkLabelBISFootnoteBaselineLocation)
    End Sub
End Class
End Namespace
