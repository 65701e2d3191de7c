Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        '
        'LabelppDiglotSecondaryProjectJob
        '
        Me.LabelppDiglotSecondaryProjectJob.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotSecondaryProjectJob.Location = New System.Drawing.Point(525, 62)
        Me.LabelppDiglotSecondaryProjectJob.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotSecondaryProjectJob.Name = "LabelppDiglotSecondaryProjectJob"
        Me.LabelppDiglotSecondaryProjectJob.Size = New System.Drawing.Size(148, 17)
        Me.LabelppDiglotSecondaryProjectJob.TabIndex = 148
        Me.LabelppDiglotSecondaryProjectJob.TabStop = True
        Me.LabelppDiglotSecondaryProjectJob.Text = "Secondary Project Job"
        '
        'ppDiglotFnFrameAtBottom
        '
        Me.ppDiglotFnFrameAtBottom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotFnFrameAtBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotFnFrameAtBottom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotFnFrameAtBottom.FormattingEnabled = True
        Me.ppDiglotFnFrameAtBottom.Location = New System.Drawing.Point(267, 111)
        Me.ppDiglotFnFrameAtBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotFnFrameAtBottom.Name = "ppDiglotFnFrameAtBottom"
        Me.ppDiglotFnFrameAtBottom.Size = New System.Drawing.Size(104, 25)
        Me.ppDiglotFnFrameAtBottom.TabIndex = 15
        '
        'LabelppDiglotColumnLayout
        '
        Me.LabelppDiglotColumnLayout.AutoSize = True
        Me.LabelppDiglotColumnLayout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotColumnLayout.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotColumnLayout.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotColumnLayout.Location = New System.Drawing.Point(28, 144)
        Me.LabelppDiglotColumnLayout.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotColumnLayout.Name = "LabelppDiglotColumnLayout"
        Me.LabelppDiglotColumnLayout.Size = New System.Drawing.Size(102, 17)
        Me.LabelppDiglotColumnLayout.TabIndex = 146
        Me.LabelppDiglotColumnLayout.TabStop = True
        Me.LabelppDiglotColumnLayout.Text = "Column Layout"
        '
        'ppDiglotColumnLayout
        '
        Me.ppDiglotColumnLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotColumnLayout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotColumnLayout.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotColumnLayout.FormattingEnabled = True
        Me.ppDiglotColumnLayout.Location = New System.Drawing.Point(267, 140)
        Me.ppDiglotColumnLayout.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotColumnLayout.Name = "ppDiglotColumnLayout"
        Me.ppDiglotColumnLayout.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotColumnLayout.TabIndex = 16
        '
        'ppDiglotRunningHeaderSource
        '
        Me.ppDiglotRunningHeaderSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotRunningHeaderSource.DropDownWidth = 250
        Me.ppDiglotRunningHeaderSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotRunningHeaderSource.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotRunningHeaderSource.FormattingEnabled = True
        Me.ppDiglotRunningHeaderSource.Location = New System.Drawing.Point(765, 114)
        Me.ppDiglotRunningHeaderSource.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotRunningHeaderSource.Name = "ppDiglotRunningHeaderSource"
        Me.ppDiglotRunningHeaderSource.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotRunningHeaderSource.TabIndex = 20
        '
        'ppDiglotAlignmentOptions
        '
        Me.ppDiglotAlignmentOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotAlignmentOptions.DropDownWidth = 250
        Me.ppDiglotAlignmentOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotAlignmentOptions.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotAlignmentOptions.FormattingEnabled = True
        Me.ppDiglotAlignmentOptions.Location = New System.Drawing.Point(765, 86)
        Me.ppDiglotAlignmentOptions.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotAlignmentOptions.Name = "ppDiglotAlignmentOptions"
        Me.ppDiglotAlignmentOptions.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotAlignmentOptions.TabIndex = 19
        '
        'LabelppDiglotFnFrameAtBottom
        '
        Me.LabelppDiglotFnFrameAtBottom.AutoSize = True
        Me.LabelppDiglotFnFrameAtBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotFnFrameAtBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotFnFrameAtBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotFnFrameAtBottom.Location = New System.Drawing.Point(28, 114)
        Me.LabelppDiglotFnFrameAtBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotFnFrameAtBottom.Name = "LabelppDiglotFnFrameAtBottom"
        Me.LabelppDiglotFnFrameAtBottom.Size = New System.Drawing.Size(186, 17)
        Me.LabelppDiglotFnFrameAtBottom.TabIndex = 121
        Me.LabelppDiglotFnFrameAtBottom.TabStop = True
        Me.LabelppDiglotFnFrameAtBottom.Text = "Footnotes at bottom of page"
        '
        'LabelppDiglotSecondaryProjectColWidth
        '
        Me.LabelppDiglotSecondaryProjectColWidth.AutoSize = True
        Me.LabelppDiglotSecondaryProjectColWidth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotSecondaryProjectColWidth.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotSecondaryProjectColWidth.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotSecondaryProjectColWidth.Location = New System.Drawing.Point(28, 89)
        Me.LabelppDiglotSecondaryProjectColWidth.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotSecondaryProjectColWidth.Name = "LabelppDiglotSecondaryProjectColWidth"
        Me.LabelppDiglotSecondaryProjectColWidth.Size = New System.Drawing.Size(214, 17)
        Me.LabelppDiglotSecondaryProjectColWidth.TabIndex = 120
        Me.LabelppDiglotSecondaryProjectColWidth.TabStop = True
        Me.LabelppDiglotSecondaryProjectColWidth.Text = "Secondary Project Column Width"
        '
        'ppDiglotSecondaryProjectColWidth
        '
        Me.ppDiglotSecondaryProjectColWidth.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotSecondaryProjectColWidth.Location = New System.Drawing.Point(267, 82)
        Me.ppDiglotSecondaryProjectColWidth.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotSecondaryProjectColWidth.Name = "ppDiglotSecondaryProjectColWidth"
        Me.ppDiglotSecondaryProjectColWidth.Size = New System.Drawing.Size(204, 25)
        Me.ppDiglotSecondaryProjectColWidth.TabIndex = 14
        Me.ppDiglotSecondaryProjectColWidth.WordWrap = False
        '
        'LabelppDiglotSecondaryProject
        '
        Me.LabelppDiglotSecondaryProject.AutoSize = True
        Me.LabelppDiglotSecondaryProject.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotSecondaryProject.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotSecondaryProject.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotSecondaryProject.Location = New System.Drawing.Point(29, 58)
        Me.LabelppDiglotSecondaryProject.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotSecondaryProject.Name = "LabelppDiglotSecondaryProject"
        Me.LabelppDiglotSecondaryProject.Size = New System.Drawing.Size(122, 17)
        Me.LabelppDiglotSecondaryProject.TabIndex = 117
        Me.LabelppDiglotSecondaryProject.TabStop = True
        Me.LabelppDiglotSecondaryProject.Text = "Secondary Project"
        '
        'LabelppDiglot
        '
        Me.LabelppDiglot.AutoSize = True
        Me.LabelppDiglot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglot.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglot.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglot.Location = New System.Drawing.Point(29, 30)
        Me.LabelppDiglot.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglot.Name = "LabelppDiglot"
        Me.LabelppDiglot.Size = New System.Drawing.Size(125, 17)
        Me.LabelppDiglot.TabIndex = 116
        Me.LabelppDiglot.TabStop = True
        Me.LabelppDiglot.Text = "Publishing a Diglot?"
        '
        'ppDiglotPgNumSource
        '
        Me.ppDiglotPgNumSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotPgNumSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotPgNumSource.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotPgNumSource.FormattingEnabled = True
        Me.ppDiglotPgNumSource.Location = New System.Drawing.Point(765, 144)
        Me.ppDiglotPgNumSource.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotPgNumSource.Name = "ppDiglotPgNumSource"
        Me.ppDiglotPgNumSource.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotPgNumSource.TabIndex = 21
        '
        'LabelppDiglotPgNumSource
        '
        Me.LabelppDiglotPgNumSource.AutoSize = True
        Me.LabelppDiglotPgNumSource.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotPgNumSource.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotPgNumSource.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotPgNumSource.Location = New System.Drawing.Point(525, 148)
        Me.LabelppDiglotPgNumSource.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotPgNumSource.Name = "LabelppDiglotPgNumSource"
        Me.LabelppDiglotPgNumSource.Size = New System.Drawing.Size(138, 17)
        Me.LabelppDiglotPgNumSource.TabIndex = 102
        Me.LabelppDiglotPgNumSource.TabStop = True
        Me.LabelppDiglotPgNumSource.Text = "Page Number Source"
        '
        'LabelppDiglotRunningHeaderSource
        '
        Me.LabelppDiglotRunningHeaderSource.AutoSize = True
        Me.LabelppDiglotRunningHeaderSource.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotRunningHeaderSource.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotRunningHeaderSource.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotRunningHeaderSource.Location = New System.Drawing.Point(525, 119)
        Me.LabelppDiglotRunningHeaderSource.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotRunningHeaderSource.Name = "LabelppDiglotRunningHeaderSource"
        Me.LabelppDiglotRunningHeaderSource.Size = New System.Drawing.Size(153, 17)
        Me.LabelppDiglotRunningHeaderSource.TabIndex = 101
        Me.LabelppDiglotRunningHeaderSource.TabStop = True
        Me.LabelppDiglotRunningHeaderSource.Text = "Running Header Source"
        '
        'LabelppDiglotAlignmentOptions
        '
        Me.LabelppDiglotAlignmentOptions.AutoSize = True
        Me.LabelppDiglotAlignmentOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotAlignmentOptions.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotAlignmentOptions.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotAlignmentOptions.Location = New System.Drawing.Point(525, 90)
        Me.LabelppDiglotAlignmentOptions.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotAlignmentOptions.Name = "LabelppDiglotAlignmentOptions"
        Me.LabelppDiglotAlignmentOptions.Size = New System.Drawing.Size(119, 17)
        Me.LabelppDiglotAlignmentOptions.TabIndex = 100
        Me.LabelppDiglotAlignmentOptions.TabStop = True
        Me.LabelppDiglotAlignmentOptions.Text = "Alignment Options"
        '
        'GroupBoxInDesign_Middle_East
        '
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppCharacterDirection)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppPageBinding)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppPageBinding)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppParagraphJustification)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppDiacriticPositioning)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppParagraphJustification)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppDiacriticPositioning)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppCharacterDirection)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppKashidas)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.ppHindiDigits)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppKashidas)
        Me.GroupBoxInDesign_Middle_East.Controls.Add(Me.LabelppHindiDigits)
        Me.GroupBoxInDesign_Middle_East.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxInDesign_Middle_East.Location = New System.Drawing.Point(9, 86)
        Me.GroupBoxInDesign_Middle_East.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxInDesign_Middle_East.Name = "GroupBoxInDesign_Middle_East"
        Me.GroupBoxInDesign_Middle_East.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxInDesign_Middle_East.Size = New System.Drawing.Size(987, 121)
        Me.GroupBoxInDesign_Middle_East.TabIndex = 3
        Me.GroupBoxInDesign_Middle_East.TabStop = False
        Me.GroupBoxInDesign_Middle_East.Text = "InDesign Middle East"
        Me.ToolTip1.SetToolTip(Me.GroupBoxInDesign_Middle_East, "Enabled only when InDesign Middle East is selected from the InDesign Version menu" &
        "s at the top of this form.")
        '
        'ppCharacterDirection
        '
        Me.ppCharacterDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppCharacterDirection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppCharacterDirection.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppCharacterDirection.FormattingEnabled = True
        Me.ppCharacterDirection.Location = New System.Drawing.Point(267, 81)
        Me.ppCharacterDirection.Margin = New System.Windows.Forms.Padding(1)
        Me.ppCharacterDirection.Name = "ppCharacterDirection"
        Me.ppCharacterDirection.Size = New System.Drawing.Size(104, 25)
        Me.ppCharacterDirection.TabIndex = 5
        '
        'LabelppPageBinding
        '
        Me.LabelppPageBinding.AutoSize = True
        Me.LabelppPageBinding.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPageBinding.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPageBinding.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPageBinding.Location = New System.Drawing.Point(525, 90)
        Me.LabelppPageBinding.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppPageBinding.Name = "LabelppPageBinding"
        Me.LabelppPageBinding.Size = New System.Drawing.Size(86, 17)
        Me.LabelppPageBinding.TabIndex = 136
        Me.LabelppPageBinding.TabStop = True
        Me.LabelppPageBinding.Text = "Page Binding"
        '
        'ppPageBinding
        '
        Me.ppPageBinding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPageBinding.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppPageBinding.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPageBinding.FormattingEnabled = True
        Me.ppPageBinding.Location = New System.Drawing.Point(763, 81)
        Me.ppPageBinding.Margin = New System.Windows.Forms.Padding(1)
        Me.ppPageBinding.Name = "ppPageBinding"
        Me.ppPageBinding.Size = New System.Drawing.Size(104, 25)
        Me.ppPageBinding.TabIndex = 8
        '
        'ppParagraphJustification
        '
        Me.ppParagraphJustification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppParagraphJustification.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppParagraphJustification.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppParagraphJustification.FormattingEnabled = True
        Me.ppParagraphJustification.Location = New System.Drawing.Point(763, 52)
        Me.ppParagraphJustification.Margin = New System.Windows.Forms.Padding(1)
        Me.ppParagraphJustification.Name = "ppParagraphJustification"
        Me.ppParagraphJustification.Size = New System.Drawing.Size(104, 25)
        Me.ppParagraphJustification.TabIndex = 7
        '
        'ppDiacriticPositioning
        '
        Me.ppDiacriticPositioning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiacriticPositioning.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiacriticPositioning.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiacriticPositioning.FormattingEnabled = True
        Me.ppDiacriticPositioning.Location = New System.Drawing.Point(763, 25)
        Me.ppDiacriticPositioning.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiacriticPositioning.Name = "ppDiacriticPositioning"
        Me.ppDiacriticPositioning.Size = New System.Drawing.Size(104, 25)
        Me.ppDiacriticPositioning.TabIndex = 6
        '
        'LabelppParagraphJustification
        '
        Me.LabelppParagraphJustification.AutoSize = True
        Me.LabelppParagraphJustification.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppParagraphJustification.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppParagraphJustification.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppParagraphJustification.Location = New System.Drawing.Point(525, 59)
        Me.LabelppParagraphJustification.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppParagraphJustification.Name = "LabelppParagraphJustification"
        Me.LabelppParagraphJustification.Size = New System.Drawing.Size(152, 17)
        Me.LabelppParagraphJustification.TabIndex = 133
        Me.LabelppParagraphJustification.TabStop = True
        Me.LabelppParagraphJustification.Text = "Paragraph Justification?"
        '
        'LabelppDiacriticPositioning
        '
        Me.LabelppDiacriticPositioning.AutoSize = True
        Me.LabelppDiacriticPositioning.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiacriticPositioning.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiacriticPositioning.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiacriticPositioning.Location = New System.Drawing.Point(525, 28)
        Me.LabelppDiacriticPositioning.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiacriticPositioning.Name = "LabelppDiacriticPositioning"
        Me.LabelppDiacriticPositioning.Size = New System.Drawing.Size(131, 17)
        Me.LabelppDiacriticPositioning.TabIndex = 132
        Me.LabelppDiacriticPositioning.TabStop = True
        Me.LabelppDiacriticPositioning.Text = "Diacritic Positioning?"
        '
        'LabelppCharacterDirection
        '
        Me.LabelppCharacterDirection.AutoSize = True
        Me.LabelppCharacterDirection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppCharacterDirection.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppCharacterDirection.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppCharacterDirection.Location = New System.Drawing.Point(28, 85)
        Me.LabelppCharacterDirection.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppCharacterDirection.Name = "LabelppCharacterDirection"
        Me.LabelppCharacterDirection.Size = New System.Drawing.Size(126, 17)
        Me.LabelppCharacterDirection.TabIndex = 130
        Me.LabelppCharacterDirection.TabStop = True
        Me.LabelppCharacterDirection.Text = "Character Direction"
        '
        'ppKashidas
        '
        Me.ppKashidas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppKashidas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppKashidas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppKashidas.FormattingEnabled = True
        Me.ppKashidas.Location = New System.Drawing.Point(267, 52)
        Me.ppKashidas.Margin = New System.Windows.Forms.Padding(1)
        Me.ppKashidas.Name = "ppKashidas"
        Me.ppKashidas.Size = New System.Drawing.Size(104, 25)
        Me.ppKashidas.TabIndex = 4
        '
        'ppHindiDigits
        '
        Me.ppHindiDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHindiDigits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppHindiDigits.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHindiDigits.FormattingEnabled = True
        Me.ppHindiDigits.Location = New System.Drawing.Point(267, 25)
        Me.ppHindiDigits.Margin = New System.Windows.Forms.Padding(1)
        Me.ppHindiDigits.Name = "ppHindiDigits"
        Me.ppHindiDigits.Size = New System.Drawing.Size(104, 25)
        Me.ppHindiDigits.TabIndex = 3
        '
        'LabelppKashidas
        '
        Me.LabelppKashidas.AutoSize = True
        Me.LabelppKashidas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppKashidas.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppKashidas.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppKashidas.Location = New System.Drawing.Point(28, 57)
        Me.LabelppKashidas.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppKashidas.Name = "LabelppKashidas"
        Me.LabelppKashidas.Size = New System.Drawing.Size(60, 17)
        Me.LabelppKashidas.TabIndex = 127
        Me.LabelppKashidas.TabStop = True
        Me.LabelppKashidas.Text = "Kashidas"
        '
        'LabelppHindiDigits
        '
        Me.LabelppHindiDigits.AutoSize = True
        Me.LabelppHindiDigits.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHindiDigits.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHindiDigits.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHindiDigits.Location = New System.Drawing.Point(29, 28)
        Me.LabelppHindiDigits.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppHindiDigits.Name = "LabelppHindiDigits"
        Me.LabelppHindiDigits.Size = New System.Drawing.Size(48, 17)
        Me.LabelppHindiDigits.TabIndex = 124
        Me.LabelppHindiDigits.TabStop = True
        Me.LabelppHindiDigits.Text = "Digits?"
        '
        'ppOMA
        '
        Me.ppOMA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppOMA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppOMA.FormattingEnabled = True
        Me.ppOMA.Location = New System.Drawing.Point(275, 49)
        Me.ppOMA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppOMA.Name = "ppOMA"
        Me.ppOMA.Size = New System.Drawing.Size(104, 25)
        Me.ppOMA.TabIndex = 2
        '
        'ppNRComposer
        '
        Me.ppNRComposer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNRComposer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppNRComposer.FormattingEnabled = True
        Me.ppNRComposer.Location = New System.Drawing.Point(276, 16)
        Me.ppNRComposer.Margin = New System.Windows.Forms.Padding(1)
        Me.ppNRComposer.Name = "ppNRComposer"
        Me.ppNRComposer.Size = New System.Drawing.Size(699, 25)
        Me.ppNRComposer.TabIndex = 1
        '
        'LabelppOMA
        '
        Me.LabelppOMA.AutoSize = True
        Me.LabelppOMA.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppOMA.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppOMA.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppOMA.Location = New System.Drawing.Point(15, 50)
        Me.LabelppOMA.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppOMA.Name = "LabelppOMA"
        Me.LabelppOMA.Size = New System.Drawing.Size(171, 17)
        Me.LabelppOMA.TabIndex = 99
        Me.LabelppOMA.TabStop = True
        Me.LabelppOMA.Text = "Optical Margin Alignment"
        '
        'LabelppNRComposer
        '
        Me.LabelppNRComposer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppNRComposer.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNRComposer.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNRComposer.Location = New System.Drawing.Point(16, 20)
        Me.LabelppNRComposer.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppNRComposer.Name = "LabelppNRComposer"
        Me.LabelppNRComposer.Size = New System.Drawing.Size(235, 18)
        Me.LabelppNRComposer.TabIndex = 98
        Me.LabelppNRComposer.TabStop = True
        Me.LabelppNRComposer.Text = "Composer"
        '
        'TabPageCustomLayout
        '
        Me.TabPageCustomLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageCustomLayout.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageCustomLayout.Controls.Add(Me.HelpBoxControl1)
        Me.TabPageCustomLayout.Controls.Add(Me.LabelCustomLayoutFeaturesRequireCS5)
        Me.TabPageCustomLayout.Controls.Add(Me.LabelppCustomLayoutComplex)
        Me.TabPageCustomLayout.Controls.Add(Me.LabelppCustomLayoutSimple)
        Me.TabPageCustomLayout.Controls.Add(Me.ppCustomLayoutComplex)
        Me.TabPageCustomLayout.Controls.Add(Me.ppCustomLayoutSimple)
        Me.TabPageCustomLayout.Controls.Add(Me.LabelppStudyBible)
        Me.TabPageCustomLayout.Controls.Add(Me.ButtonEditSbLayout)
        Me.TabPageCustomLayout.Controls.Add(Me.labelSbPageLayoutDescription)
        Me.TabPageCustomLayout.Controls.Add(Me.ppStudyBible)
        Me.TabPageCustomLayout.Controls.Add(Me.PanelCategories)
        Me.TabPageCustomLayout.Location = New System.Drawing.Point(4, 26)
        Me.TabPageCustomLayout.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageCustomLayout.Name = "TabPageCustomLayout"
        Me.TabPageCustomLayout.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageCustomLayout.TabIndex = 7
        Me.TabPageCustomLayout.Text = "Custom Layout"
        '
        'HelpBoxControl1
        '
        Me.HelpBoxControl1.AllowResizeGuidedForm = False
        Me.HelpBoxControl1.Location = New System.Drawing.Point(5, 519)
        Me.HelpBoxControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.HelpBoxControl1.Name = "HelpBoxControl1"
        Me.HelpBoxControl1.Size = New System.Drawing.Size(997, 119)
        Me.HelpBoxControl1.TabIndex = 129
        '
        'LabelCustomLayoutFeaturesRequireCS5
        '
        Me.LabelCustomLayoutFeaturesRequireCS5.BackColor = System.Drawing.Color.SteelBlue
        Me.LabelCustomLayoutFeaturesRequireCS5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCustomLayoutFeaturesRequireCS5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelCustomLayoutFeaturesRequireCS5.Location = New System.Drawing.Point(0, 0)
        Me.LabelCustomLayoutFeaturesRequireCS5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCustomLayoutFeaturesRequireCS5.Name = "LabelCustomLayoutFeaturesRequireCS5"
        Me.LabelCustomLayoutFeaturesRequireCS5.Size = New System.Drawing.Size(1005, 28)
        Me.LabelCustomLayoutFeaturesRequireCS5.TabIndex = 127
        Me.LabelCustomLayoutFeaturesRequireCS5.Text = "The features on this tab are only available for InDesign CS5 or newer"
        Me.LabelCustomLayoutFeaturesRequireCS5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelppCustomLayoutComplex
        '
        Me.LabelppCustomLayoutComplex.BackColor = System.Drawing.SystemColors.Control
        Me.LabelppCustomLayoutComplex.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelppCustomLayoutComplex.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppCustomLayoutComplex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelppCustomLayoutComplex.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppCustomLayoutComplex.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppCustomLayoutComplex.Location = New System.Drawing.Point(45, 111)
        Me.LabelppCustomLayoutComplex.Name = "LabelppCustomLayoutComplex"
        Me.LabelppCustomLayoutComplex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelppCustomLayoutComplex.Size = New System.Drawing.Size(212, 30)
        Me.LabelppCustomLayoutComplex.TabIndex = 126
        Me.LabelppCustomLayoutComplex.TabStop = True
        Me.LabelppCustomLayoutComplex.Text = "Extended Notes Study Bible"
        Me.LabelppCustomLayoutComplex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelppCustomLayoutSimple
        '
        Me.LabelppCustomLayoutSimple.BackColor = System.Drawing.SystemColors.Control
        Me.LabelppCustomLayoutSimple.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelppCustomLayoutSimple.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppCustomLayoutSimple.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelppCustomLayoutSimple.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppCustomLayoutSimple.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppCustomLayoutSimple.Location = New System.Drawing.Point(45, 82)
        Me.LabelppCustomLayoutSimple.Name = "LabelppCustomLayoutSimple"
        Me.LabelppCustomLayoutSimple.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelppCustomLayoutSimple.Size = New System.Drawing.Size(212, 30)
        Me.LabelppCustomLayoutSimple.TabIndex = 125
        Me.LabelppCustomLayoutSimple.TabStop = True
        Me.LabelppCustomLayoutSimple.Text = "Standard Project"
        Me.LabelppCustomLayoutSimple.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppCustomLayoutComplex
        '
        Me.ppCustomLayoutComplex.AutoSize = True
        Me.ppCustomLayoutComplex.Location = New System.Drawing.Point(265, 118)
        Me.ppCustomLayoutComplex.Margin = New System.Windows.Forms.Padding(4)
        Me.ppCustomLayoutComplex.Name = "ppCustomLayoutComplex"
        Me.ppCustomLayoutComplex.Size = New System.Drawing.Size(33, 21)
        Me.ppCustomLayoutComplex.TabIndex = 8
        Me.ppCustomLayoutComplex.Text = " "
        Me.ppCustomLayoutComplex.UseVisualStyleBackColor = True
        '
        'ppCustomLayoutSimple
        '
        Me.ppCustomLayoutSimple.AutoSize = True
        Me.ppCustomLayoutSimple.Checked = True
        Me.ppCustomLayoutSimple.Location = New System.Drawing.Point(265, 89)
        Me.ppCustomLayoutSimple.Margin = New System.Windows.Forms.Padding(4)
        Me.ppCustomLayoutSimple.Name = "ppCustomLayoutSimple"
        Me.ppCustomLayoutSimple.Size = New System.Drawing.Size(33, 21)
        Me.ppCustomLayoutSimple.TabIndex = 7
        Me.ppCustomLayoutSimple.TabStop = True
        Me.ppCustomLayoutSimple.Text = " "
        Me.ppCustomLayoutSimple.UseVisualStyleBackColor = True
        '
        'LabelppStudyBible
        '
        Me.LabelppStudyBible.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppStudyBible.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppStudyBible.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppStudyBible.Location = New System.Drawing.Point(29, 50)
        Me.LabelppStudyBible.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppStudyBible.Name = "LabelppStudyBible"
        Me.LabelppStudyBible.Size = New System.Drawing.Size(213, 18)
        Me.LabelppStudyBible.TabIndex = 123
        Me.LabelppStudyBible.TabStop = True
        Me.LabelppStudyBible.Text = "Custom Layout?"
        '
        'ButtonEditSbLayout
        '
        Me.ButtonEditSbLayout.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonEditSbLayout.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonEditSbLayout.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEditSbLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonEditSbLayout.Location = New System.Drawing.Point(796, 82)
        Me.ButtonEditSbLayout.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonEditSbLayout.Name = "ButtonEditSbLayout"
        Me.ButtonEditSbLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonEditSbLayout.Size = New System.Drawing.Size(171, 30)
        Me.ButtonEditSbLayout.TabIndex = 9
        Me.ButtonEditSbLayout.Text = "Edit Page Layout"
        Me.ButtonEditSbLayout.UseVisualStyleBackColor = False
        '
        'labelSbPageLayoutDescription
        '
        Me.labelSbPageLayoutDescription.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.labelSbPageLayoutDescription.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.labelSbPageLayoutDescription.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.labelSbPageLayoutDescription.Location = New System.Drawing.Point(559, 89)
        Me.labelSbPageLayoutDescription.Margin = New System.Windows.Forms.Padding(1)
        Me.labelSbPageLayoutDescription.Name = "labelSbPageLayoutDescription"
        Me.labelSbPageLayoutDescription.Size = New System.Drawing.Size(205, 18)
        Me.labelSbPageLayoutDescription.TabIndex = 120
        Me.labelSbPageLayoutDescription.TabStop = True
        Me.labelSbPageLayoutDescription.Text = "Page Layout Description"
        '
        'ppStudyBible
        '
        Me.ppStudyBible.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppStudyBible.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppStudyBible.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppStudyBible.FormattingEnabled = True
        Me.ppStudyBible.Location = New System.Drawing.Point(265, 48)
        Me.ppStudyBible.Margin = New System.Windows.Forms.Padding(1)
        Me.ppStudyBible.Name = "ppStudyBible"
        Me.ppStudyBible.Size = New System.Drawing.Size(169, 25)
        Me.ppStudyBible.TabIndex = 6
        '
        'PanelCategories
        '
        Me.PanelCategories.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCategories.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelCategories.Controls.Add(Me.LabelNoteCategories)
        Me.PanelCategories.Controls.Add(Me.FlowLayoutPanel1)
        Me.PanelCategories.Controls.Add(Me.LabelUseStyles)
        Me.PanelCategories.Controls.Add(Me.LabelCatImageFile)
        Me.PanelCategories.Controls.Add(Me.LabelCatImageType)
        Me.PanelCategories.Controls.Add(Me.labelCatName)
        Me.PanelCategories.Location = New System.Drawing.Point(1, 158)
        Me.PanelCategories.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelCategories.Name = "PanelCategories"
        Me.PanelCategories.Size = New System.Drawing.Size(1000, 355)
        Me.PanelCategories.TabIndex = 10
        '
        'LabelNoteCategories
        '
        Me.LabelNoteCategories.AutoSize = True
        Me.LabelNoteCategories.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNoteCategories.Location = New System.Drawing.Point(395, 5)
        Me.LabelNoteCategories.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelNoteCategories.Name = "LabelNoteCategories"
        Me.LabelNoteCategories.Size = New System.Drawing.Size(136, 19)
        Me.LabelNoteCategories.TabIndex = 135
        Me.LabelNoteCategories.Text = "Note Categories"
        Me.LabelNoteCategories.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(-4, 62)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(1002, 290)
        Me.FlowLayoutPanel1.TabIndex = 11
        '
        'LabelUseStyles
        '
        Me.LabelUseStyles.AutoSize = True
        Me.LabelUseStyles.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUseStyles.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelUseStyles.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelUseStyles.Location = New System.Drawing.Point(225, 42)
        Me.LabelUseStyles.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelUseStyles.Name = "LabelUseStyles"
        Me.LabelUseStyles.Size = New System.Drawing.Size(167, 17)
        Me.LabelUseStyles.TabIndex = 133
        Me.LabelUseStyles.TabStop = True
        Me.LabelUseStyles.Text = "Category Specific Styles"
        '
        'LabelCatImageFile
        '
        Me.LabelCatImageFile.AutoSize = True
        Me.LabelCatImageFile.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCatImageFile.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelCatImageFile.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelCatImageFile.Location = New System.Drawing.Point(704, 42)
        Me.LabelCatImageFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCatImageFile.Name = "LabelCatImageFile"
        Me.LabelCatImageFile.Size = New System.Drawing.Size(48, 17)
        Me.LabelCatImageFile.TabIndex = 132
        Me.LabelCatImageFile.TabStop = True
        Me.LabelCatImageFile.Text = "Image"
        '
        'LabelCatImageType
        '
        Me.LabelCatImageType.AutoSize = True
        Me.LabelCatImageType.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCatImageType.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelCatImageType.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelCatImageType.Location = New System.Drawing.Point(485, 42)
        Me.LabelCatImageType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCatImageType.Name = "LabelCatImageType"
        Me.LabelCatImageType.Size = New System.Drawing.Size(165, 17)
        Me.LabelCatImageType.TabIndex = 131
        Me.LabelCatImageType.TabStop = True
        Me.LabelCatImageType.Text = "Image Placement / Type"
        '
        'labelCatName
        '
        Me.labelCatName.AutoSize = True
        Me.labelCatName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelCatName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.labelCatName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.labelCatName.Location = New System.Drawing.Point(3, 42)
        Me.labelCatName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labelCatName.Name = "labelCatName"
        Me.labelCatName.Size = New System.Drawing.Size(110, 17)
        Me.labelCatName.TabIndex = 130
        Me.labelCatName.TabStop = True
        Me.labelCatName.Text = "Category Name"
        '
        'TabPageAlignmentHelper
        '
        Me.TabPageAlignmentHelper.Controls.Add(Me.TabControlAlignmentTools)
        Me.TabPageAlignmentHelper.Controls.Add(Me.ShapeContainer2)
        Me.TabPageAlignmentHelper.Location = New System.Drawing.Point(4, 26)
        Me.TabPageAlignmentHelper.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageAlignmentHelper.Name = "TabPageAlignmentHelper"
        Me.TabPageAlignmentHelper.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageAlignmentHelper.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageAlignmentHelper.TabIndex = 9
        Me.TabPageAlignmentHelper.Text = "Alignment Helper"
        '
        'TabControlAlignmentTools
        '
        Me.TabControlAlignmentTools.AllowDrop = True
        Me.TabControlAlignmentTools.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControlAlignmentTools.Controls.Add(Me.TabPageCalculateTopMargin)
        Me.TabControlAlignmentTools.Controls.Add(Me.TabPageAlignmentSettingsHelper)
        Me.TabControlAlignmentTools.Controls.Add(Me.TabPageCalculateNoteFramesBottomInsetSpacing)
        Me.TabControlAlignmentTools.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlAlignmentTools.Location = New System.Drawing.Point(19, 25)
        Me.TabControlAlignmentTools.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabControlAlignmentTools.Name = "TabControlAlignmentTools"
        Me.TabControlAlignmentTools.SelectedIndex = 0
        Me.TabControlAlignmentTools.Size = New System.Drawing.Size(973, 601)
        Me.TabControlAlignmentTools.TabIndex = 7
        Me.TabControlAlignmentTools.TabStop = False
        '
        'TabPageCalculateTopMargin
        '
        Me.TabPageCalculateTopMargin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPageCalculateTopMargin.Controls.Add(Me.GroupBox1)
        Me.TabPageCalculateTopMargin.Location = New System.Drawing.Point(4, 30)
        Me.TabPageCalculateTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageCalculateTopMargin.Name = "TabPageCalculateTopMargin"
        Me.TabPageCalculateTopMargin.Size = New System.Drawing.Size(965, 567)
        Me.TabPageCalculateTopMargin.TabIndex = 2
        Me.TabPageCalculateTopMargin.Text = "   Calculate Top Margin   "
        Me.TabPageCalculateTopMargin.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxTTMCurrentTopMargin)
        Me.GroupBox1.Controls.Add(Me.LinkLabelTTMCurrentTopMargin)
        Me.GroupBox1.Controls.Add(Me.ButtonApplyProposedTopMargin)
        Me.GroupBox1.Controls.Add(Me.TextBoxProposedTopMargin)
        Me.GroupBox1.Controls.Add(Me.LinkLabelProposedTopMargin)
        Me.GroupBox1.Controls.Add(Me.LinkLabelTTMTopMarginAdvise)
        Me.GroupBox1.Controls.Add(Me.TextBoxppEffectiveHeaderHeightInUnits)
        Me.GroupBox1.Controls.Add(Me.TextBoxTTMRunningHeaderSpaceBelowInUnits)
        Me.GroupBox1.Controls.Add(Me.TextBoxppMarginToTopOfHeaderOffsetInUnits)
        Me.GroupBox1.Controls.Add(Me.ComboBoxTTMTotalTopMarginUnits)
        Me.GroupBox1.Controls.Add(Me.TextBoxTTMTotalTopMargin)
        Me.GroupBox1.Controls.Add(Me.LinkLabelTTMTotalTopMargin)
        Me.GroupBox1.Controls.Add(Me.ppTTMEffectiveHeaderHeight)
        Me.GroupBox1.Controls.Add(Me.LinkLabelppEffectiveHeaderHeight)
        Me.GroupBox1.Controls.Add(Me.TextBoxTTMFontRunningHeaderSize)
        Me.GroupBox1.Controls.Add(Me.LinkLabelTTMTextBoxFontRunningHeaderSize)
        Me.GroupBox1.Controls.Add(Me.TextBoxTTMRunningHeaderSpaceBelow)
        Me.GroupBox1.Controls.Add(Me.LinkLabelAlignmentHelperRunningHeaderSpaceBelow)
        Me.GroupBox1.Controls.Add(Me.ppTTMMarginToTopOfHeaderOffset)
        Me.GroupBox1.Controls.Add(Me.LinkLabelppMarginToTopOfHeaderOffset)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 39)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(931, 486)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'TextBoxTTMCurrentTopMargin
        '
        Me.TextBoxTTMCurrentTopMargin.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxTTMCurrentTopMargin.Location = New System.Drawing.Point(528, 371)
        Me.TextBoxTTMCurrentTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTTMCurrentTopMargin.Name = "TextBoxTTMCurrentTopMargin"
        Me.TextBoxTTMCurrentTopMargin.ReadOnly = True
        Me.TextBoxTTMCurrentTopMargin.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxTTMCurrentTopMargin.TabIndex = 138
        Me.TextBoxTTMCurrentTopMargin.TabStop = False
        Me.TextBoxTTMCurrentTopMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxTTMCurrentTopMargin.WordWrap = False
        '
        'LinkLabelTTMCurrentTopMargin
        '
        Me.LinkLabelTTMCurrentTopMargin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelTTMCurrentTopMargin.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelTTMCurrentTopMargin.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelTTMCurrentTopMargin.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelTTMCurrentTopMargin.Location = New System.Drawing.Point(6, 373)
        Me.LinkLabelTTMCurrentTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelTTMCurrentTopMargin.Name = "LinkLabelTTMCurrentTopMargin"
        Me.LinkLabelTTMCurrentTopMargin.Size = New System.Drawing.Size(513, 18)
        Me.LinkLabelTTMCurrentTopMargin.TabIndex = 137
        Me.LinkLabelTTMCurrentTopMargin.TabStop = True
        Me.LinkLabelTTMCurrentTopMargin.Text = "Current Top Margin"
        Me.LinkLabelTTMCurrentTopMargin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButtonApplyProposedTopMargin
        '
        Me.ButtonApplyProposedTopMargin.Location = New System.Drawing.Point(720, 402)
        Me.ButtonApplyProposedTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonApplyProposedTopMargin.Name = "ButtonApplyProposedTopMargin"
        Me.ButtonApplyProposedTopMargin.Size = New System.Drawing.Size(117, 30)
        Me.ButtonApplyProposedTopMargin.TabIndex = 12
        Me.ButtonApplyProposedTopMargin.Text = "Apply"
        Me.ButtonApplyProposedTopMargin.UseVisualStyleBackColor = True
        '
        'TextBoxProposedTopMargin
        '
        Me.TextBoxProposedTopMargin.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxProposedTopMargin.Location = New System.Drawing.Point(528, 403)
        Me.TextBoxProposedTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxProposedTopMargin.Name = "TextBoxProposedTopMargin"
        Me.TextBoxProposedTopMargin.Size = New System.Drawing.Size(185, 27)
        Me.TextBoxProposedTopMargin.TabIndex = 11
        Me.TextBoxProposedTopMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxProposedTopMargin.WordWrap = False
        '
        'LinkLabelProposedTopMargin
        '
        Me.LinkLabelProposedTopMargin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelProposedTopMargin.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelProposedTopMargin.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelProposedTopMargin.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelProposedTopMargin.Location = New System.Drawing.Point(6, 405)
        Me.LinkLabelProposedTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelProposedTopMargin.Name = "LinkLabelProposedTopMargin"
        Me.LinkLabelProposedTopMargin.Size = New System.Drawing.Size(513, 18)
        Me.LinkLabelProposedTopMargin.TabIndex = 111
        Me.LinkLabelProposedTopMargin.TabStop = True
        Me.LinkLabelProposedTopMargin.Text = "Proposed Top Margin"
        Me.LinkLabelProposedTopMargin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LinkLabelTTMTopMarginAdvise
        '
        Me.LinkLabelTTMTopMarginAdvise.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelTTMTopMarginAdvise.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelTTMTopMarginAdvise.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelTTMTopMarginAdvise.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelTTMTopMarginAdvise.Location = New System.Drawing.Point(23, 301)
        Me.LinkLabelTTMTopMarginAdvise.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelTTMTopMarginAdvise.Name = "LinkLabelTTMTopMarginAdvise"
        Me.LinkLabelTTMTopMarginAdvise.Size = New System.Drawing.Size(882, 52)
        Me.LinkLabelTTMTopMarginAdvise.TabIndex = 110
        Me.LinkLabelTTMTopMarginAdvise.TabStop = True
        Me.LinkLabelTTMTopMarginAdvise.Text = "Based on the above settings you may want to consider using the following proposed" &
    " value, or something close to it, for the 'Top Margin' setting on the 'Basic' ta" &
    "b:"
        '
        'TextBoxppEffectiveHeaderHeightInUnits
        '
        Me.TextBoxppEffectiveHeaderHeightInUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxppEffectiveHeaderHeightInUnits.Location = New System.Drawing.Point(720, 92)
        Me.TextBoxppEffectiveHeaderHeightInUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxppEffectiveHeaderHeightInUnits.Name = "TextBoxppEffectiveHeaderHeightInUnits"
        Me.TextBoxppEffectiveHeaderHeightInUnits.ReadOnly = True
        Me.TextBoxppEffectiveHeaderHeightInUnits.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxppEffectiveHeaderHeightInUnits.TabIndex = 109
        Me.TextBoxppEffectiveHeaderHeightInUnits.TabStop = False
        Me.TextBoxppEffectiveHeaderHeightInUnits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxppEffectiveHeaderHeightInUnits.WordWrap = False
        '
        'TextBoxTTMRunningHeaderSpaceBelowInUnits
        '
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.Location = New System.Drawing.Point(720, 124)
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.Name = "TextBoxTTMRunningHeaderSpaceBelowInUnits"
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.ReadOnly = True
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.TabIndex = 107
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.TabStop = False
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxTTMRunningHeaderSpaceBelowInUnits.WordWrap = False
        '
        'TextBoxppMarginToTopOfHeaderOffsetInUnits
        '
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.Location = New System.Drawing.Point(720, 34)
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.Name = "TextBoxppMarginToTopOfHeaderOffsetInUnits"
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.ReadOnly = True
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.Size = New System.Drawing.Size(185, 25)
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.TabIndex = 106
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.TabStop = False
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxppMarginToTopOfHeaderOffsetInUnits.WordWrap = False
        '
        'ComboBoxTTMTotalTopMarginUnits
        '
        Me.ComboBoxTTMTotalTopMarginUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTTMTotalTopMarginUnits.FormattingEnabled = True
        Me.ComboBoxTTMTotalTopMarginUnits.Location = New System.Drawing.Point(720, 187)
        Me.ComboBoxTTMTotalTopMarginUnits.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ComboBoxTTMTotalTopMarginUnits.Name = "ComboBoxTTMTotalTopMarginUnits"
        Me.ComboBoxTTMTotalTopMarginUnits.Size = New System.Drawing.Size(185, 26)
        Me.ComboBoxTTMTotalTopMarginUnits.TabIndex = 10
        '
        'TextBoxTTMTotalTopMargin
        '
        Me.TextBoxTTMTotalTopMargin.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTTMTotalTopMargin.Location = New System.Drawing.Point(528, 187)
        Me.TextBoxTTMTotalTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TextBoxTTMTotalTopMargin.Name = "TextBoxTTMTotalTopMargin"
        Me.TextBoxTTMTotalTopMargin.ReadOnly = True
        Me.TextBoxTTMTotalTopMargin.Size = New System.Drawing.Size(185, 27)
        Me.TextBoxTTMTotalTopMargin.TabIndex = 104
        Me.TextBoxTTMTotalTopMargin.TabStop = False
        Me.TextBoxTTMTotalTopMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxTTMTotalTopMargin.WordWrap = False
        '
        'LinkLabelTTMTotalTopMargin
        '
        Me.LinkLabelTTMTotalTopMargin.AutoSize = True
        Me.LinkLabelTTMTotalTopMargin.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelTTMTotalTopMargin.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelTTMTotalTopMargin.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabelTTMTotalTopMargin.LinkColor = System.Drawing.SystemColors.WindowText
        Me.LinkLabelTTMTotalTopMargin.Location = New System.Drawing.Point(20, 189)
        Me.LinkLabelTTMTotalTopMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelTTMTotalTopMargin.Name = "LinkLabelTTMTotalTopMargin"
        Me.LinkLabelTTMTotalTopMargin.Size = New System.Drawing.Size(133, 18)
        Me.LinkLabelTTMTotalTopMargin.TabIndex = 103
        Me.LinkLabelTTMTotalTopMargin.TabStop = True
        Me.LinkLabelTTMTotalTopMargin.Text = "Total Top Margin"
        '
        'ppTTMEffectiveHeaderHeight
        '
        Me.ppTTMEffectiveHeaderHeight.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppTTMEffectiveHeaderHeight.Location = New System.Drawing.Point(528, 92)
        Me.ppTTMEffectiveHeaderHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTTMEffectiveHeaderHeight.Name = "ppTTMEffectiveHeaderHeight"
        Me.ppTTMEffectiveHeaderHeight.Size = New System.Drawing.Size(185, 25)
        Me.ppTTMEffectiveHeaderHeight.TabIndex = 8
        Me.ppTTMEffectiveHeaderHeight.WordWrap = False
        '
        'LinkLabelppEffectiveHeaderHeight
        '
        Me.LinkLabelppEffectiveHeaderHeight.AutoSize = True
        Me.LinkLabelppEffectiveHeaderHeight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppEffectiveHeaderHeight.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppEffectiveHeaderHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppEffectiveHeaderHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppEffectiveHeaderHeight.Location = New System.Drawing.Point(20, 92)
        Me.LinkLabelppEffectiveHeaderHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppEffectiveHeaderHeight.Name = "LinkLabelppEffectiveHeaderHeight"
        Me.LinkLabelppEffectiveHeaderHeight.Size = New System.Drawing.Size(150, 17)
        Me.LinkLabelppEffectiveHeaderHeight.TabIndex = 100
        Me.LinkLabelppEffectiveHeaderHeight.TabStop = True
        Me.LinkLabelppEffectiveHeaderHeight.Text = "Effective Header Height"
        '
        'TextBoxTTMFontRunningHeaderSize
        '
        Me.TextBoxTTMFontRunningHeaderSize.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.TextBoxTTMFontRunningHeaderSize.Location = New System.Drawing.Point(528, 63)
        Me.TextBoxTTMFontRunningHeaderSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    End Sub
End Class
End Namespace
