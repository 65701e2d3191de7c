Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart9()
        '
        'GroupBoxAutoAlignOptionalSettings
        '
        Me.GroupBoxAutoAlignOptionalSettings.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupBoxAutoAlignOptionalSettings.Location = New System.Drawing.Point(488, 12)
        Me.GroupBoxAutoAlignOptionalSettings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAutoAlignOptionalSettings.Name = "GroupBoxAutoAlignOptionalSettings"
        Me.GroupBoxAutoAlignOptionalSettings.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAutoAlignOptionalSettings.Size = New System.Drawing.Size(436, 167)
        Me.GroupBoxAutoAlignOptionalSettings.TabIndex = 2
        Me.GroupBoxAutoAlignOptionalSettings.TabStop = False
        Me.GroupBoxAutoAlignOptionalSettings.Text = "Optional Settings"
        '
        'ppBISFootnoteBaselineOffset
        '
        Me.ppBISFootnoteBaselineOffset.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppBISFootnoteBaselineOffset.Location = New System.Drawing.Point(131, 82)
        Me.ppBISFootnoteBaselineOffset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppBISFootnoteBaselineOffset.Name = "ppBISFootnoteBaselineOffset"
        Me.ppBISFootnoteBaselineOffset.Size = New System.Drawing.Size(149, 25)
        Me.ppBISFootnoteBaselineOffset.TabIndex = 10
        Me.ppBISFootnoteBaselineOffset.Text = "0"
        Me.ppBISFootnoteBaselineOffset.WordWrap = False
        '
        'LinkLabelBISFootnoteBaselineLocation
        '
        Me.LinkLabelBISFootnoteBaselineLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelBISFootnoteBaselineLocation.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISFootnoteBaselineLocation.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISFootnoteBaselineLocation.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISFootnoteBaselineLocation.Location = New System.Drawing.Point(33, 23)
        Me.LinkLabelBISFootnoteBaselineLocation.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISFootnoteBaselineLocation.Name = "LinkLabelBISFootnoteBaselineLocation"
        Me.LinkLabelBISFootnoteBaselineLocation.Size = New System.Drawing.Size(371, 34)
        Me.LinkLabelBISFootnoteBaselineLocation.TabIndex = 73
        Me.LinkLabelBISFootnoteBaselineLocation.TabStop = True
        Me.LinkLabelBISFootnoteBaselineLocation.Text = "Make the last note's baseline lower than the last body frame baseline by adding a" &
    "n offset of:"
        Me.LinkLabelBISFootnoteBaselineLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBoxGroupBoxAutoAlignCalculatedSettings
        '
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxCurrentBIS)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelCurrentBIS)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ButtonBISProposedNoteFramesBottomInsetSpacing)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISProposedNoteFramesBottomInsetSpacing)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISBottomBodyBaseline)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISBottomBodyBaseline)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ComboBoxBISBottomBodyBaselineUnits)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISNoteFramesBottomInsetSpacing)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISNoteFramesBottomInsetSpacing)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISLowestNotesBaseline)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ComboBoxBISLowestNotesBaselineUnits)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISLowestNotesBaseline)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISLineCount)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISLineCount)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.LinkLabelBISBodyFrameHeight)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.TextBoxBISBodyFrameHeight)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Controls.Add(Me.ComboBoxBISBodyFrameHeightUnits)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Location = New System.Drawing.Point(35, 191)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Name = "GroupBoxGroupBoxAutoAlignCalculatedSettings"
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Size = New System.Drawing.Size(889, 305)
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.TabIndex = 3
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.TabStop = False
        Me.GroupBoxGroupBoxAutoAlignCalculatedSettings.Text = "Calculated Values"
        '
        'TextBoxCurrentBIS
        '
        Me.TextBoxCurrentBIS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCurrentBIS.Location = New System.Drawing.Point(489, 234)
        Me.TextBoxCurrentBIS.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxCurrentBIS.Name = "TextBoxCurrentBIS"
        Me.TextBoxCurrentBIS.ReadOnly = True
        Me.TextBoxCurrentBIS.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxCurrentBIS.TabIndex = 141
        Me.TextBoxCurrentBIS.TabStop = False
        Me.TextBoxCurrentBIS.WordWrap = False
        '
        'LinkLabelCurrentBIS
        '
        Me.LinkLabelCurrentBIS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelCurrentBIS.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelCurrentBIS.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelCurrentBIS.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelCurrentBIS.Location = New System.Drawing.Point(19, 237)
        Me.LinkLabelCurrentBIS.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelCurrentBIS.Name = "LinkLabelCurrentBIS"
        Me.LinkLabelCurrentBIS.Size = New System.Drawing.Size(464, 17)
        Me.LinkLabelCurrentBIS.TabIndex = 140
        Me.LinkLabelCurrentBIS.TabStop = True
        Me.LinkLabelCurrentBIS.Text = "Current NoteFrame's Bottom Inset Spacing (BIS)"
        Me.LinkLabelCurrentBIS.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButtonBISProposedNoteFramesBottomInsetSpacing
        '
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(739, 264)
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Name = "ButtonBISProposedNoteFramesBottomInsetSpacing"
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(121, 30)
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.TabIndex = 17
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.Text = "Apply"
        Me.ButtonBISProposedNoteFramesBottomInsetSpacing.UseVisualStyleBackColor = True
        '
        'TextBoxBISProposedNoteFramesBottomInsetSpacing
        '
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(489, 267)
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.Name = "TextBoxBISProposedNoteFramesBottomInsetSpacing"
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.TabIndex = 16
        Me.TextBoxBISProposedNoteFramesBottomInsetSpacing.WordWrap = False
        '
        'LinkLabelBISProposedNoteFramesBottomInsetSpacing
        '
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(19, 270)
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Name = "LinkLabelBISProposedNoteFramesBottomInsetSpacing"
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(463, 19)
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.TabIndex = 137
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.TabStop = True
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.Text = "Proposed NoteFrame's Bottom Inset Spacing (BIS)"
        Me.LinkLabelBISProposedNoteFramesBottomInsetSpacing.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LinkLabelBISBottomBodyBaseline
        '
        Me.LinkLabelBISBottomBodyBaseline.AutoSize = True
        Me.LinkLabelBISBottomBodyBaseline.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelBISBottomBodyBaseline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISBottomBodyBaseline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISBottomBodyBaseline.Location = New System.Drawing.Point(16, 95)
        Me.LinkLabelBISBottomBodyBaseline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISBottomBodyBaseline.Name = "LinkLabelBISBottomBodyBaseline"
        Me.LinkLabelBISBottomBodyBaseline.Size = New System.Drawing.Size(189, 17)
        Me.LinkLabelBISBottomBodyBaseline.TabIndex = 105
        Me.LinkLabelBISBottomBodyBaseline.TabStop = True
        Me.LinkLabelBISBottomBodyBaseline.Text = "Baseline of last bodyframe line"
        '
        'TextBoxBISBottomBodyBaseline
        '
        Me.TextBoxBISBottomBodyBaseline.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISBottomBodyBaseline.Location = New System.Drawing.Point(489, 91)
        Me.TextBoxBISBottomBodyBaseline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISBottomBodyBaseline.Name = "TextBoxBISBottomBodyBaseline"
        Me.TextBoxBISBottomBodyBaseline.ReadOnly = True
        Me.TextBoxBISBottomBodyBaseline.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISBottomBodyBaseline.TabIndex = 104
        Me.TextBoxBISBottomBodyBaseline.TabStop = False
        Me.TextBoxBISBottomBodyBaseline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISBottomBodyBaseline.WordWrap = False
        '
        'ComboBoxBISBottomBodyBaselineUnits
        '
        Me.ComboBoxBISBottomBodyBaselineUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBISBottomBodyBaselineUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxBISBottomBodyBaselineUnits.FormattingEnabled = True
        Me.ComboBoxBISBottomBodyBaselineUnits.Location = New System.Drawing.Point(739, 91)
        Me.ComboBoxBISBottomBodyBaselineUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBISBottomBodyBaselineUnits.Name = "ComboBoxBISBottomBodyBaselineUnits"
        Me.ComboBoxBISBottomBodyBaselineUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxBISBottomBodyBaselineUnits.TabIndex = 12
        '
        'LinkLabelBISNoteFramesBottomInsetSpacing
        '
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.AutoSize = True
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(16, 182)
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Name = "LinkLabelBISNoteFramesBottomInsetSpacing"
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(311, 18)
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.TabIndex = 103
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.TabStop = True
        Me.LinkLabelBISNoteFramesBottomInsetSpacing.Text = "NoteFrame's Bottom Inset Spacing (BIS)"
        '
        'TextBoxBISNoteFramesBottomInsetSpacing
        '
        Me.TextBoxBISNoteFramesBottomInsetSpacing.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TextBoxBISNoteFramesBottomInsetSpacing.Location = New System.Drawing.Point(489, 178)
        Me.TextBoxBISNoteFramesBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISNoteFramesBottomInsetSpacing.Name = "TextBoxBISNoteFramesBottomInsetSpacing"
        Me.TextBoxBISNoteFramesBottomInsetSpacing.ReadOnly = True
        Me.TextBoxBISNoteFramesBottomInsetSpacing.Size = New System.Drawing.Size(244, 27)
        Me.TextBoxBISNoteFramesBottomInsetSpacing.TabIndex = 101
        Me.TextBoxBISNoteFramesBottomInsetSpacing.TabStop = False
        Me.TextBoxBISNoteFramesBottomInsetSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISNoteFramesBottomInsetSpacing.WordWrap = False
        '
        'ComboBoxBISNoteFramesBottomInsetSpacingUnits
        '
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.FormattingEnabled = True
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.Location = New System.Drawing.Point(739, 178)
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.Name = "ComboBoxBISNoteFramesBottomInsetSpacingUnits"
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxBISNoteFramesBottomInsetSpacingUnits.TabIndex = 15
        '
        'TextBoxBISNoteBaselinesDistanceFromBottomMargin
        '
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.Location = New System.Drawing.Point(489, 149)
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.Name = "TextBoxBISNoteBaselinesDistanceFromBottomMargin"
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.ReadOnly = True
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.TabIndex = 99
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.TabStop = False
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISNoteBaselinesDistanceFromBottomMargin.WordWrap = False
        '
        'ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits
        '
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.FormattingEnabled = True
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Location = New System.Drawing.Point(739, 149)
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Name = "ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits"
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.TabIndex = 14
        '
        'LinkLabelBISNoteBaselinesDistanceFromBottomMargin
        '
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.AutoSize = True
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Location = New System.Drawing.Point(16, 153)
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Name = "LinkLabelBISNoteBaselinesDistanceFromBottomMargin"
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Size = New System.Drawing.Size(388, 17)
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.TabIndex = 98
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.TabStop = True
        Me.LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Text = "Distance from the lowest note's baseline to the bottom margin"
        '
        'TextBoxBISLowestNotesBaseline
        '
        Me.TextBoxBISLowestNotesBaseline.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISLowestNotesBaseline.Location = New System.Drawing.Point(489, 121)
        Me.TextBoxBISLowestNotesBaseline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISLowestNotesBaseline.Name = "TextBoxBISLowestNotesBaseline"
        Me.TextBoxBISLowestNotesBaseline.ReadOnly = True
        Me.TextBoxBISLowestNotesBaseline.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISLowestNotesBaseline.TabIndex = 96
        Me.TextBoxBISLowestNotesBaseline.TabStop = False
        Me.TextBoxBISLowestNotesBaseline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISLowestNotesBaseline.WordWrap = False
        '
        'ComboBoxBISLowestNotesBaselineUnits
        '
        Me.ComboBoxBISLowestNotesBaselineUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBISLowestNotesBaselineUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxBISLowestNotesBaselineUnits.FormattingEnabled = True
        Me.ComboBoxBISLowestNotesBaselineUnits.Location = New System.Drawing.Point(739, 121)
        Me.ComboBoxBISLowestNotesBaselineUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBISLowestNotesBaselineUnits.Name = "ComboBoxBISLowestNotesBaselineUnits"
        Me.ComboBoxBISLowestNotesBaselineUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxBISLowestNotesBaselineUnits.TabIndex = 13
        '
        'LinkLabelBISLowestNotesBaseline
        '
        Me.LinkLabelBISLowestNotesBaseline.AutoSize = True
        Me.LinkLabelBISLowestNotesBaseline.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelBISLowestNotesBaseline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISLowestNotesBaseline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISLowestNotesBaseline.Location = New System.Drawing.Point(16, 124)
        Me.LinkLabelBISLowestNotesBaseline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISLowestNotesBaseline.Name = "LinkLabelBISLowestNotesBaseline"
        Me.LinkLabelBISLowestNotesBaseline.Size = New System.Drawing.Size(143, 17)
        Me.LinkLabelBISLowestNotesBaseline.TabIndex = 95
        Me.LinkLabelBISLowestNotesBaseline.TabStop = True
        Me.LinkLabelBISLowestNotesBaseline.Text = "Lowest note's baseline"
        '
        'TextBoxBISLineCount
        '
        Me.TextBoxBISLineCount.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISLineCount.Location = New System.Drawing.Point(489, 62)
        Me.TextBoxBISLineCount.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISLineCount.Name = "TextBoxBISLineCount"
        Me.TextBoxBISLineCount.ReadOnly = True
        Me.TextBoxBISLineCount.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISLineCount.TabIndex = 94
        Me.TextBoxBISLineCount.TabStop = False
        Me.TextBoxBISLineCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISLineCount.WordWrap = False
        '
        'LinkLabelBISLineCount
        '
        Me.LinkLabelBISLineCount.AutoSize = True
        Me.LinkLabelBISLineCount.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelBISLineCount.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISLineCount.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISLineCount.Location = New System.Drawing.Point(16, 66)
        Me.LinkLabelBISLineCount.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISLineCount.Name = "LinkLabelBISLineCount"
        Me.LinkLabelBISLineCount.Size = New System.Drawing.Size(271, 17)
        Me.LinkLabelBISLineCount.TabIndex = 93
        Me.LinkLabelBISLineCount.TabStop = True
        Me.LinkLabelBISLineCount.Text = "Number of whole lines of text in bodyframe"
        '
        'LinkLabelBISBodyFrameHeight
        '
        Me.LinkLabelBISBodyFrameHeight.AutoSize = True
        Me.LinkLabelBISBodyFrameHeight.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.LinkLabelBISBodyFrameHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISBodyFrameHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISBodyFrameHeight.Location = New System.Drawing.Point(16, 37)
        Me.LinkLabelBISBodyFrameHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISBodyFrameHeight.Name = "LinkLabelBISBodyFrameHeight"
        Me.LinkLabelBISBodyFrameHeight.Size = New System.Drawing.Size(121, 17)
        Me.LinkLabelBISBodyFrameHeight.TabIndex = 91
        Me.LinkLabelBISBodyFrameHeight.TabStop = True
        Me.LinkLabelBISBodyFrameHeight.Text = "BodyFrame Height"
        '
        'TextBoxBISBodyFrameHeight
        '
        Me.TextBoxBISBodyFrameHeight.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISBodyFrameHeight.Location = New System.Drawing.Point(489, 33)
        Me.TextBoxBISBodyFrameHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISBodyFrameHeight.Name = "TextBoxBISBodyFrameHeight"
        Me.TextBoxBISBodyFrameHeight.ReadOnly = True
        Me.TextBoxBISBodyFrameHeight.Size = New System.Drawing.Size(244, 25)
        Me.TextBoxBISBodyFrameHeight.TabIndex = 90
        Me.TextBoxBISBodyFrameHeight.TabStop = False
        Me.TextBoxBISBodyFrameHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxBISBodyFrameHeight.WordWrap = False
        '
        'ComboBoxBISBodyFrameHeightUnits
        '
        Me.ComboBoxBISBodyFrameHeightUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBISBodyFrameHeightUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ComboBoxBISBodyFrameHeightUnits.FormattingEnabled = True
        Me.ComboBoxBISBodyFrameHeightUnits.Location = New System.Drawing.Point(739, 33)
        Me.ComboBoxBISBodyFrameHeightUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxBISBodyFrameHeightUnits.Name = "ComboBoxBISBodyFrameHeightUnits"
        Me.ComboBoxBISBodyFrameHeightUnits.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxBISBodyFrameHeightUnits.TabIndex = 11
        '
        'GroupBoxAutoAlignBasicTabSettings
        '
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.TextBoxBISMarginBottom)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.LinkLabelBISMarginBottom)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.LinkLabelBISMarginTop)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.TextBoxBISMarginTop)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.TextBoxBISPageHeight)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.LinkLabelBISPageHeight)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.TextBoxBISSpacingInterline)
        Me.GroupBoxAutoAlignBasicTabSettings.Controls.Add(Me.LinkLabelBISSpacingInterline)
        Me.GroupBoxAutoAlignBasicTabSettings.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupBoxAutoAlignBasicTabSettings.Location = New System.Drawing.Point(35, 12)
        Me.GroupBoxAutoAlignBasicTabSettings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAutoAlignBasicTabSettings.Name = "GroupBoxAutoAlignBasicTabSettings"
        Me.GroupBoxAutoAlignBasicTabSettings.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAutoAlignBasicTabSettings.Size = New System.Drawing.Size(436, 167)
        Me.GroupBoxAutoAlignBasicTabSettings.TabIndex = 1
        Me.GroupBoxAutoAlignBasicTabSettings.TabStop = False
        Me.GroupBoxAutoAlignBasicTabSettings.Text = "Basics Tab Settings"
        '
        'TextBoxBISMarginBottom
        '
        Me.TextBoxBISMarginBottom.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISMarginBottom.Location = New System.Drawing.Point(200, 118)
        Me.TextBoxBISMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISMarginBottom.Name = "TextBoxBISMarginBottom"
        Me.TextBoxBISMarginBottom.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxBISMarginBottom.TabIndex = 9
        Me.TextBoxBISMarginBottom.WordWrap = False
        '
        'LinkLabelBISMarginBottom
        '
        Me.LinkLabelBISMarginBottom.AutoSize = True
        Me.LinkLabelBISMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelBISMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISMarginBottom.Location = New System.Drawing.Point(16, 121)
        Me.LinkLabelBISMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISMarginBottom.Name = "LinkLabelBISMarginBottom"
        Me.LinkLabelBISMarginBottom.Size = New System.Drawing.Size(98, 17)
        Me.LinkLabelBISMarginBottom.TabIndex = 89
        Me.LinkLabelBISMarginBottom.TabStop = True
        Me.LinkLabelBISMarginBottom.Text = "Bottom Margin"
        '
        'LinkLabelBISMarginTop
        '
        Me.LinkLabelBISMarginTop.AutoSize = True
        Me.LinkLabelBISMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelBISMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISMarginTop.Location = New System.Drawing.Point(16, 91)
        Me.LinkLabelBISMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISMarginTop.Name = "LinkLabelBISMarginTop"
        Me.LinkLabelBISMarginTop.Size = New System.Drawing.Size(76, 17)
        Me.LinkLabelBISMarginTop.TabIndex = 88
        Me.LinkLabelBISMarginTop.TabStop = True
        Me.LinkLabelBISMarginTop.Text = "Top Margin"
        '
        'TextBoxBISMarginTop
        '
        Me.TextBoxBISMarginTop.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISMarginTop.Location = New System.Drawing.Point(200, 89)
        Me.TextBoxBISMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISMarginTop.Name = "TextBoxBISMarginTop"
        Me.TextBoxBISMarginTop.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxBISMarginTop.TabIndex = 8
        Me.TextBoxBISMarginTop.WordWrap = False
        '
        'TextBoxBISPageHeight
        '
        Me.TextBoxBISPageHeight.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISPageHeight.Location = New System.Drawing.Point(200, 59)
        Me.TextBoxBISPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISPageHeight.Name = "TextBoxBISPageHeight"
        Me.TextBoxBISPageHeight.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxBISPageHeight.TabIndex = 7
        Me.TextBoxBISPageHeight.WordWrap = False
        '
        'LinkLabelBISPageHeight
        '
        Me.LinkLabelBISPageHeight.AutoSize = True
        Me.LinkLabelBISPageHeight.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelBISPageHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISPageHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISPageHeight.Location = New System.Drawing.Point(16, 62)
        Me.LinkLabelBISPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISPageHeight.Name = "LinkLabelBISPageHeight"
        Me.LinkLabelBISPageHeight.Size = New System.Drawing.Size(81, 17)
        Me.LinkLabelBISPageHeight.TabIndex = 82
        Me.LinkLabelBISPageHeight.TabStop = True
        Me.LinkLabelBISPageHeight.Text = "Page Height"
        '
        'TextBoxBISSpacingInterline
        '
        Me.TextBoxBISSpacingInterline.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxBISSpacingInterline.Location = New System.Drawing.Point(200, 28)
        Me.TextBoxBISSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxBISSpacingInterline.Name = "TextBoxBISSpacingInterline"
        Me.TextBoxBISSpacingInterline.Size = New System.Drawing.Size(204, 25)
        Me.TextBoxBISSpacingInterline.TabIndex = 6
        Me.TextBoxBISSpacingInterline.WordWrap = False
        '
        'LinkLabelBISSpacingInterline
        '
        Me.LinkLabelBISSpacingInterline.AutoSize = True
        Me.LinkLabelBISSpacingInterline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelBISSpacingInterline.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISSpacingInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelBISSpacingInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelBISSpacingInterline.Location = New System.Drawing.Point(16, 32)
        Me.LinkLabelBISSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelBISSpacingInterline.Name = "LinkLabelBISSpacingInterline"
        Me.LinkLabelBISSpacingInterline.Size = New System.Drawing.Size(145, 17)
        Me.LinkLabelBISSpacingInterline.TabIndex = 73
        Me.LinkLabelBISSpacingInterline.TabStop = True
        Me.LinkLabelBISSpacingInterline.Text = "Line Spacing (Leading)"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(3, 2)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(1005, 642)
        Me.ShapeContainer2.TabIndex = 1
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.BorderWidth = 2
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 306
        Me.LineShape1.X2 = 633
        Me.LineShape1.Y1 = 353
        Me.LineShape1.Y2 = 353
        '
        'ppIDVersionRegion
        '
        Me.ppIDVersionRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppIDVersionRegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppIDVersionRegion.FormattingEnabled = True
        Me.ppIDVersionRegion.Location = New System.Drawing.Point(339, 76)
        Me.ppIDVersionRegion.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppIDVersionRegion.MaxDropDownItems = 3
        Me.ppIDVersionRegion.Name = "ppIDVersionRegion"
        Me.ppIDVersionRegion.Size = New System.Drawing.Size(153, 24)
        Me.ppIDVersionRegion.TabIndex = 3
        '
        'ppIDVersion
        '
        Me.ppIDVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppIDVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppIDVersion.FormattingEnabled = True
        Me.ppIDVersion.Location = New System.Drawing.Point(236, 76)
        Me.ppIDVersion.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppIDVersion.MaxDropDownItems = 3
        Me.ppIDVersion.Name = "ppIDVersion"
        Me.ppIDVersion.Size = New System.Drawing.Size(96, 24)
        Me.ppIDVersion.TabIndex = 2
        '
        'LabelppIDVersion
        '
        Me.LabelppIDVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelppIDVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppIDVersion.Location = New System.Drawing.Point(16, 79)
        Me.LabelppIDVersion.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppIDVersion.Name = "LabelppIDVersion"
        Me.LabelppIDVersion.Size = New System.Drawing.Size(197, 18)
        Me.LabelppIDVersion.TabIndex = 41
        Me.LabelppIDVersion.Text = "InDesign Version:"
        '
        'ButtonCreateIDDocs
        '
        Me.ButtonCreateIDDocs.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCreateIDDocs.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCreateIDDocs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCreateIDDocs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCreateIDDocs.Location = New System.Drawing.Point(811, 831)
        Me.ButtonCreateIDDocs.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCreateIDDocs.Name = "ButtonCreateIDDocs"
        Me.ButtonCreateIDDocs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCreateIDDocs.Size = New System.Drawing.Size(216, 30)
        Me.ButtonCreateIDDocs.TabIndex = 78
        Me.ButtonCreateIDDocs.Text = "&Create Documents..."
        Me.ToolTip1.SetToolTip(Me.ButtonCreateIDDocs, "SHIFT - bypass confirmation dialog")
        Me.ButtonCreateIDDocs.UseVisualStyleBackColor = False
        '
        'ButtonAppendToOpenDocument
        '
        Me.ButtonAppendToOpenDocument.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonAppendToOpenDocument.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonAppendToOpenDocument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonAppendToOpenDocument.Location = New System.Drawing.Point(589, 831)
        Me.ButtonAppendToOpenDocument.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonAppendToOpenDocument.Name = "ButtonAppendToOpenDocument"
        Me.ButtonAppendToOpenDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonAppendToOpenDocument.Size = New System.Drawing.Size(216, 30)
        Me.ButtonAppendToOpenDocument.TabIndex = 77
        Me.ButtonAppendToOpenDocument.Text = "&Append to Open Document..."
        Me.ButtonAppendToOpenDocument.UseVisualStyleBackColor = False
        '
        'LabelBooks_To_Typeset
        '
        Me.LabelBooks_To_Typeset.BackColor = System.Drawing.SystemColors.Control
        Me.LabelBooks_To_Typeset.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelBooks_To_Typeset.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBooks_To_Typeset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelBooks_To_Typeset.Location = New System.Drawing.Point(43, 838)
        Me.LabelBooks_To_Typeset.Name = "LabelBooks_To_Typeset"
        Me.LabelBooks_To_Typeset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelBooks_To_Typeset.Size = New System.Drawing.Size(216, 22)
        Me.LabelBooks_To_Typeset.TabIndex = 73
        Me.LabelBooks_To_Typeset.TabStop = True
        Me.LabelBooks_To_Typeset.Text = "Books To Typeset:"
        '
        'LabelppPtwProject
        '
        Me.LabelppPtwProject.BackColor = System.Drawing.SystemColors.Control
        Me.LabelppPtwProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelppPtwProject.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPtwProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelppPtwProject.Location = New System.Drawing.Point(16, 46)
        Me.LabelppPtwProject.Name = "LabelppPtwProject"
        Me.LabelppPtwProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelppPtwProject.Size = New System.Drawing.Size(197, 18)
        Me.LabelppPtwProject.TabIndex = 69
        Me.LabelppPtwProject.Text = "Select Paratext Project:"
        '
        'ppTypesettingJob
        '
        Me.ppTypesettingJob.BackColor = System.Drawing.SystemColors.Window
        Me.ppTypesettingJob.Cursor = System.Windows.Forms.Cursors.Default
        Me.ppTypesettingJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppTypesettingJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppTypesettingJob.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTypesettingJob.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ppTypesettingJob.Location = New System.Drawing.Point(236, 108)
        Me.ppTypesettingJob.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTypesettingJob.Name = "ppTypesettingJob"
        Me.ppTypesettingJob.Size = New System.Drawing.Size(585, 24)
        Me.ppTypesettingJob.TabIndex = 4
        '
        'LabelppTypesettingJob
        '
        Me.LabelppTypesettingJob.BackColor = System.Drawing.SystemColors.Control
        Me.LabelppTypesettingJob.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelppTypesettingJob.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTypesettingJob.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelppTypesettingJob.Location = New System.Drawing.Point(16, 110)
        Me.LabelppTypesettingJob.Name = "LabelppTypesettingJob"
        Me.LabelppTypesettingJob.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelppTypesettingJob.Size = New System.Drawing.Size(197, 18)
        Me.LabelppTypesettingJob.TabIndex = 71
        Me.LabelppTypesettingJob.Text = "Select Typesetting Job:"
        '
        'ButtonCreate_New_Job
        '
        Me.ButtonCreate_New_Job.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCreate_New_Job.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCreate_New_Job.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCreate_New_Job.Location = New System.Drawing.Point(841, 108)
        Me.ButtonCreate_New_Job.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonCreate_New_Job.Name = "ButtonCreate_New_Job"
        Me.ButtonCreate_New_Job.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCreate_New_Job.Size = New System.Drawing.Size(155, 30)
        Me.ButtonCreate_New_Job.TabIndex = 5
        Me.ButtonCreate_New_Job.Text = "Create &New Job..."
        Me.ButtonCreate_New_Job.UseVisualStyleBackColor = False
        '
        'ppPtwProject
        '
        Me.ppPtwProject.BackColor = System.Drawing.SystemColors.Window
        Me.ppPtwProject.Cursor = System.Windows.Forms.Cursors.Default
        Me.ppPtwProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPtwProject.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPtwProject.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ppPtwProject.Location = New System.Drawing.Point(236, 44)
        Me.ppPtwProject.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppPtwProject.Name = "ppPtwProject"
        Me.ppPtwProject.Size = New System.Drawing.Size(585, 24)
        Me.ppPtwProject.TabIndex = 1
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1035, 28)
        Me.MenuStrip1.TabIndex = 75
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStripMenuItem, Me.ToolStripSeparator8, Me.DeleteJobToolStripMenuItem, Me.ImportPA5xJobToolStripMenuItem, Me.CopyJobToolStripMenuItem, Me.ToolStripSeparator4, Me.ExitToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(44, 24)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(297, 24)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(247, 6)
        '
        'DeleteJobToolStripMenuItem
        '
        Me.DeleteJobToolStripMenuItem.Name = "DeleteJobToolStripMenuItem"
        Me.DeleteJobToolStripMenuItem.Size = New System.Drawing.Size(297, 24)
        Me.DeleteJobToolStripMenuItem.Text = "Delete Job(s)..."
        '
        'ImportPA5xJobToolStripMenuItem
        '
        Me.ImportPA5xJobToolStripMenuItem.Name = "ImportPA5xJobToolStripMenuItem"
        Me.ImportPA5xJobToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ImportPA5xJobToolStripMenuItem.Text = "Import PA 5.x Job..."
        '
        'CopyJobToolStripMenuItem
        '
        Me.CopyJobToolStripMenuItem.Name = "CopyJobToolStripMenuItem"
        Me.CopyJobToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.CopyJobToolStripMenuItem.Text = "Copy Job..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(294, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(297, 24)
        Me.ExitToolStripMenuItem.Text = "&Quit Publishing Assistant"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(297, 24)
        Me.CloseToolStripMenuItem.Text = "&Close This Form"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditAllChangesFilesToolStripMenuItem, Me.ToolStripMenuItem1, Me.EditChangestxtToolStripMenuItem, Me.EditUndoChangestxtToolStripMenuItem, Me.EditFinalChangestxtToolStripMenuItem, Me.EditHeaderChangestxtToolStripMenuItem, Me.EditCaptionChangestxtToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(47, 24)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'EditAllChangesFilesToolStripMenuItem
        '
        Me.EditAllChangesFilesToolStripMenuItem.Name = "EditAllChangesFilesToolStripMenuItem"
        Me.EditAllChangesFilesToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditAllChangesFilesToolStripMenuItem.Text = "Edit All Changes Files..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(242, 6)
        '
        'EditChangestxtToolStripMenuItem
        '
        Me.EditChangestxtToolStripMenuItem.Name = "EditChangestxtToolStripMenuItem"
        Me.EditChangestxtToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditChangestxtToolStripMenuItem.Text = "&Edit Changes.txt..."
        '
        'EditUndoChangestxtToolStripMenuItem
        '
        Me.EditUndoChangestxtToolStripMenuItem.Name = "EditUndoChangestxtToolStripMenuItem"
        Me.EditUndoChangestxtToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditUndoChangestxtToolStripMenuItem.Text = "Edit &UndoChanges.txt..."
        '
        'EditFinalChangestxtToolStripMenuItem
        '
        Me.EditFinalChangestxtToolStripMenuItem.Name = "EditFinalChangestxtToolStripMenuItem"
        Me.EditFinalChangestxtToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditFinalChangestxtToolStripMenuItem.Text = "Edit &FinalChanges.txt..."
        '
        'EditHeaderChangestxtToolStripMenuItem
        '
        Me.EditHeaderChangestxtToolStripMenuItem.Name = "EditHeaderChangestxtToolStripMenuItem"
        Me.EditHeaderChangestxtToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditHeaderChangestxtToolStripMenuItem.Text = "Edit &HeaderChanges.txt..."
        '
        'EditCaptionChangestxtToolStripMenuItem
        '
        Me.EditCaptionChangestxtToolStripMenuItem.Name = "EditCaptionChangestxtToolStripMenuItem"
        Me.EditCaptionChangestxtToolStripMenuItem.Size = New System.Drawing.Size(245, 24)
        Me.EditCaptionChangestxtToolStripMenuItem.Text = "Edit CaptionChanges.txt..."
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateInDesignDocumentsToolStripMenuItem, Me.AppendToolStripMenuItem, Me.ToolStripSeparator2, Me.CreateTemplateFromCurrentConfigurationToolStripMenuItem, Me.ToolStripSeparator1, Me.JobSettingsToolStripMenuItem, Me.LocalizationToolStripMenuItem, Me.ToolStripSeparator5, Me.AdjustJobForPODToolStripMenuItem, Me.PrepareAndSubmitPODBundleToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(56, 24)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'CreateInDesignDocumentsToolStripMenuItem
        '
        Me.CreateInDesignDocumentsToolStripMenuItem.Name = "CreateInDesignDocumentsToolStripMenuItem"
        Me.CreateInDesignDocumentsToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.CreateInDesignDocumentsToolStripMenuItem.Text = "&Create InDesign Documents..."
        '
        'AppendToolStripMenuItem
        '
        Me.AppendToolStripMenuItem.Name = "AppendToolStripMenuItem"
        Me.AppendToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.AppendToolStripMenuItem.Text = "&Append to Open Document..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(376, 6)
        '
        'CreateTemplateFromCurrentConfigurationToolStripMenuItem
        '
        Me.CreateTemplateFromCurrentConfigurationToolStripMenuItem.Name = "CreateTemplateFromCurrentConfigurationToolStripMenuItem"
        Me.CreateTemplateFromCurrentConfigurationToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.CreateTemplateFromCurrentConfigurationToolStripMenuItem.Text = "Create &Template from Current Configuration..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(376, 6)
        '
        'JobSettingsToolStripMenuItem
        '
        Me.JobSettingsToolStripMenuItem.Name = "JobSettingsandAdjustmentOverridesToolStripMenuItem"
        Me.JobSettingsToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.JobSettingsToolStripMenuItem.Text = "&Job Settings (and Adjust Overrides)..."
        '
        'LocalizationToolStripMenuItem
        '
        Me.LocalizationToolStripMenuItem.Name = "LocalizationToolStripMenuItem"
        Me.LocalizationToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
        Me.LocalizationToolStripMenuItem.Text = "Change User Interface &Language..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(376, 6)
        '
        'AdjustJobForPODToolStripMenuItem
        '
        Me.AdjustJobForPODToolStripMenuItem.Name = "AdjustJobForPODToolStripMenuItem"
        Me.AdjustJobForPODToolStripMenuItem.Size = New System.Drawing.Size(379, 24)
    End Sub

End Class
End Namespace
