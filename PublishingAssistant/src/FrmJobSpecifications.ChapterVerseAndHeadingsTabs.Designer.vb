Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        '
        'LabelppColumnGutterRuleTopOffset
        '
        Me.LabelppColumnGutterRuleTopOffset.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppColumnGutterRuleTopOffset.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppColumnGutterRuleTopOffset.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppColumnGutterRuleTopOffset.Location = New System.Drawing.Point(35, 578)
        Me.LabelppColumnGutterRuleTopOffset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppColumnGutterRuleTopOffset.Name = "LabelppColumnGutterRuleTopOffset"
        Me.LabelppColumnGutterRuleTopOffset.Size = New System.Drawing.Size(145, 17)
        Me.LabelppColumnGutterRuleTopOffset.TabIndex = 98
        Me.LabelppColumnGutterRuleTopOffset.TabStop = True
        Me.LabelppColumnGutterRuleTopOffset.Text = "Gutter Rule Top Offset"
        '
        'ppColumnGutterRule
        '
        Me.ppColumnGutterRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppColumnGutterRule.FormattingEnabled = True
        Me.ppColumnGutterRule.Location = New System.Drawing.Point(276, 540)
        Me.ppColumnGutterRule.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppColumnGutterRule.Name = "ppColumnGutterRule"
        Me.ppColumnGutterRule.Size = New System.Drawing.Size(104, 25)
        Me.ppColumnGutterRule.TabIndex = 16
        '
        'ppNumberOfColumns
        '
        Me.ppNumberOfColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNumberOfColumns.FormattingEnabled = True
        Me.ppNumberOfColumns.Location = New System.Drawing.Point(276, 475)
        Me.ppNumberOfColumns.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppNumberOfColumns.Name = "ppNumberOfColumns"
        Me.ppNumberOfColumns.Size = New System.Drawing.Size(104, 25)
        Me.ppNumberOfColumns.TabIndex = 14
        '
        'LabelppColumnGutterRule
        '
        Me.LabelppColumnGutterRule.AutoSize = True
        Me.LabelppColumnGutterRule.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppColumnGutterRule.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppColumnGutterRule.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppColumnGutterRule.Location = New System.Drawing.Point(35, 545)
        Me.LabelppColumnGutterRule.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppColumnGutterRule.Name = "LabelppColumnGutterRule"
        Me.LabelppColumnGutterRule.Size = New System.Drawing.Size(140, 17)
        Me.LabelppColumnGutterRule.TabIndex = 95
        Me.LabelppColumnGutterRule.TabStop = True
        Me.LabelppColumnGutterRule.Text = "Vertical Rule In Gutter"
        '
        'ppColumnGutter
        '
        Me.ppColumnGutter.Location = New System.Drawing.Point(276, 510)
        Me.ppColumnGutter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppColumnGutter.Name = "ppColumnGutter"
        Me.ppColumnGutter.Size = New System.Drawing.Size(204, 25)
        Me.ppColumnGutter.TabIndex = 15
        Me.ppColumnGutter.WordWrap = False
        '
        'LabelppColumnGutter
        '
        Me.LabelppColumnGutter.AutoSize = True
        Me.LabelppColumnGutter.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppColumnGutter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppColumnGutter.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppColumnGutter.Location = New System.Drawing.Point(35, 511)
        Me.LabelppColumnGutter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppColumnGutter.Name = "LabelppColumnGutter"
        Me.LabelppColumnGutter.Size = New System.Drawing.Size(88, 17)
        Me.LabelppColumnGutter.TabIndex = 93
        Me.LabelppColumnGutter.TabStop = True
        Me.LabelppColumnGutter.Text = "Gutter Width"
        '
        'LabelppNumberOfColumns
        '
        Me.LabelppNumberOfColumns.AutoSize = True
        Me.LabelppNumberOfColumns.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppNumberOfColumns.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNumberOfColumns.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNumberOfColumns.Location = New System.Drawing.Point(35, 480)
        Me.LabelppNumberOfColumns.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppNumberOfColumns.Name = "LabelppNumberOfColumns"
        Me.LabelppNumberOfColumns.Size = New System.Drawing.Size(129, 17)
        Me.LabelppNumberOfColumns.TabIndex = 92
        Me.LabelppNumberOfColumns.TabStop = True
        Me.LabelppNumberOfColumns.Text = "Body Text Columns"
        '
        'LabelColumns
        '
        Me.LabelColumns.AutoSize = True
        Me.LabelColumns.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelColumns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelColumns.Location = New System.Drawing.Point(16, 450)
        Me.LabelColumns.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelColumns.Name = "LabelColumns"
        Me.LabelColumns.Size = New System.Drawing.Size(67, 17)
        Me.LabelColumns.TabIndex = 91
        Me.LabelColumns.TabStop = True
        Me.LabelColumns.Text = "Columns"
        '
        'ppMarginOutside
        '
        Me.ppMarginOutside.Location = New System.Drawing.Point(276, 401)
        Me.ppMarginOutside.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppMarginOutside.Name = "ppMarginOutside"
        Me.ppMarginOutside.Size = New System.Drawing.Size(204, 25)
        Me.ppMarginOutside.TabIndex = 13
        Me.ppMarginOutside.WordWrap = False
        '
        'LabelppMarginOutside
        '
        Me.LabelppMarginOutside.AutoSize = True
        Me.LabelppMarginOutside.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppMarginOutside.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppMarginOutside.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppMarginOutside.Location = New System.Drawing.Point(35, 404)
        Me.LabelppMarginOutside.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppMarginOutside.Name = "LabelppMarginOutside"
        Me.LabelppMarginOutside.Size = New System.Drawing.Size(54, 17)
        Me.LabelppMarginOutside.TabIndex = 89
        Me.LabelppMarginOutside.TabStop = True
        Me.LabelppMarginOutside.Text = "Outside"
        '
        'LabelppMarginInside
        '
        Me.LabelppMarginInside.AutoSize = True
        Me.LabelppMarginInside.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppMarginInside.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppMarginInside.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppMarginInside.Location = New System.Drawing.Point(35, 372)
        Me.LabelppMarginInside.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppMarginInside.Name = "LabelppMarginInside"
        Me.LabelppMarginInside.Size = New System.Drawing.Size(43, 17)
        Me.LabelppMarginInside.TabIndex = 88
        Me.LabelppMarginInside.TabStop = True
        Me.LabelppMarginInside.Text = "Inside"
        '
        'ppMarginInside
        '
        Me.ppMarginInside.Location = New System.Drawing.Point(276, 370)
        Me.ppMarginInside.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppMarginInside.Name = "ppMarginInside"
        Me.ppMarginInside.Size = New System.Drawing.Size(204, 25)
        Me.ppMarginInside.TabIndex = 12
        Me.ppMarginInside.WordWrap = False
        '
        'ppMarginBottom
        '
        Me.ppMarginBottom.Location = New System.Drawing.Point(276, 338)
        Me.ppMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppMarginBottom.Name = "ppMarginBottom"
        Me.ppMarginBottom.Size = New System.Drawing.Size(204, 25)
        Me.ppMarginBottom.TabIndex = 11
        Me.ppMarginBottom.WordWrap = False
        '
        'LabelppMarginBottom
        '
        Me.LabelppMarginBottom.AutoSize = True
        Me.LabelppMarginBottom.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppMarginBottom.Location = New System.Drawing.Point(35, 341)
        Me.LabelppMarginBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppMarginBottom.Name = "LabelppMarginBottom"
        Me.LabelppMarginBottom.Size = New System.Drawing.Size(54, 17)
        Me.LabelppMarginBottom.TabIndex = 85
        Me.LabelppMarginBottom.TabStop = True
        Me.LabelppMarginBottom.Text = "Bottom"
        '
        'LabelppMarginTop
        '
        Me.LabelppMarginTop.AutoSize = True
        Me.LabelppMarginTop.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppMarginTop.Location = New System.Drawing.Point(35, 310)
        Me.LabelppMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppMarginTop.Name = "LabelppMarginTop"
        Me.LabelppMarginTop.Size = New System.Drawing.Size(32, 17)
        Me.LabelppMarginTop.TabIndex = 84
        Me.LabelppMarginTop.TabStop = True
        Me.LabelppMarginTop.Text = "Top"
        '
        'ppMarginTop
        '
        Me.ppMarginTop.Location = New System.Drawing.Point(276, 308)
        Me.ppMarginTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppMarginTop.Name = "ppMarginTop"
        Me.ppMarginTop.Size = New System.Drawing.Size(204, 25)
        Me.ppMarginTop.TabIndex = 10
        Me.ppMarginTop.WordWrap = False
        '
        'LabelPageMargins
        '
        Me.LabelPageMargins.AutoSize = True
        Me.LabelPageMargins.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPageMargins.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPageMargins.Location = New System.Drawing.Point(16, 282)
        Me.LabelPageMargins.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelPageMargins.Name = "LabelPageMargins"
        Me.LabelPageMargins.Size = New System.Drawing.Size(99, 17)
        Me.LabelPageMargins.TabIndex = 82
        Me.LabelPageMargins.TabStop = True
        Me.LabelPageMargins.Text = "Page Margins"
        '
        'ppPageHeight
        '
        Me.ppPageHeight.Location = New System.Drawing.Point(276, 239)
        Me.ppPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppPageHeight.Name = "ppPageHeight"
        Me.ppPageHeight.Size = New System.Drawing.Size(204, 25)
        Me.ppPageHeight.TabIndex = 9
        Me.ppPageHeight.WordWrap = False
        '
        'LabelppPageHeight
        '
        Me.LabelppPageHeight.AutoSize = True
        Me.LabelppPageHeight.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppPageHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPageHeight.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPageHeight.Location = New System.Drawing.Point(35, 238)
        Me.LabelppPageHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppPageHeight.Name = "LabelppPageHeight"
        Me.LabelppPageHeight.Size = New System.Drawing.Size(47, 17)
        Me.LabelppPageHeight.TabIndex = 80
        Me.LabelppPageHeight.TabStop = True
        Me.LabelppPageHeight.Text = "Height"
        '
        'LabelppPageWidth
        '
        Me.LabelppPageWidth.AutoSize = True
        Me.LabelppPageWidth.Font = New Drawing.Font("Tahoma", 8.25!)
        Me.LabelppPageWidth.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPageWidth.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPageWidth.Location = New System.Drawing.Point(35, 210)
        Me.LabelppPageWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppPageWidth.Name = "LabelppPageWidth"
        Me.LabelppPageWidth.Size = New System.Drawing.Size(45, 17)
        Me.LabelppPageWidth.TabIndex = 79
        Me.LabelppPageWidth.TabStop = True
        Me.LabelppPageWidth.Text = "Width"
        '
        'ppPageWidth
        '
        Me.ppPageWidth.Location = New System.Drawing.Point(276, 208)
        Me.ppPageWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppPageWidth.Name = "ppPageWidth"
        Me.ppPageWidth.Size = New System.Drawing.Size(204, 25)
        Me.ppPageWidth.TabIndex = 8
        Me.ppPageWidth.WordWrap = False
        '
        'LabelPage_Size
        '
        Me.LabelPage_Size.AutoSize = True
        Me.LabelPage_Size.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPage_Size.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPage_Size.Location = New System.Drawing.Point(16, 185)
        Me.LabelPage_Size.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelPage_Size.Name = "LabelPage_Size"
        Me.LabelPage_Size.Size = New System.Drawing.Size(74, 17)
        Me.LabelPage_Size.TabIndex = 77
        Me.LabelPage_Size.Text = "Page Size"
        '
        'ppParJustify
        '
        Me.ppParJustify.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppParJustify.FormattingEnabled = True
        Me.ppParJustify.Location = New System.Drawing.Point(276, 142)
        Me.ppParJustify.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppParJustify.Name = "ppParJustify"
        Me.ppParJustify.Size = New System.Drawing.Size(104, 25)
        Me.ppParJustify.TabIndex = 7
        '
        'ppSpacingInterline
        '
        Me.ppSpacingInterline.Location = New System.Drawing.Point(276, 110)
        Me.ppSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppSpacingInterline.Name = "ppSpacingInterline"
        Me.ppSpacingInterline.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingInterline.TabIndex = 6
        Me.ppSpacingInterline.WordWrap = False
        '
        'LabelppParJustify
        '
        Me.LabelppParJustify.AutoSize = True
        Me.LabelppParJustify.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppParJustify.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppParJustify.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppParJustify.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppParJustify.Location = New System.Drawing.Point(16, 145)
        Me.LabelppParJustify.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppParJustify.Name = "LabelppParJustify"
        Me.LabelppParJustify.Size = New System.Drawing.Size(120, 17)
        Me.LabelppParJustify.TabIndex = 70
        Me.LabelppParJustify.TabStop = True
        Me.LabelppParJustify.Text = "Justify Paragraphs"
        '
        'LabelppSpacingInterline
        '
        Me.LabelppSpacingInterline.AutoSize = True
        Me.LabelppSpacingInterline.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingInterline.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingInterline.Location = New System.Drawing.Point(16, 114)
        Me.LabelppSpacingInterline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppSpacingInterline.Name = "LabelppSpacingInterline"
        Me.LabelppSpacingInterline.Size = New System.Drawing.Size(145, 17)
        Me.LabelppSpacingInterline.TabIndex = 69
        Me.LabelppSpacingInterline.TabStop = True
        Me.LabelppSpacingInterline.Text = "Line Spacing (Leading)"
        '
        'LabelppFontSize
        '
        Me.LabelppFontSize.AutoSize = True
        Me.LabelppFontSize.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontSize.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontSize.Location = New System.Drawing.Point(16, 82)
        Me.LabelppFontSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppFontSize.Name = "LabelppFontSize"
        Me.LabelppFontSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontSize.TabIndex = 68
        Me.LabelppFontSize.TabStop = True
        Me.LabelppFontSize.Text = "Font Size"
        '
        'LabelppFontName
        '
        Me.LabelppFontName.AutoSize = True
        Me.LabelppFontName.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontName.Location = New System.Drawing.Point(16, 49)
        Me.LabelppFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppFontName.Name = "LabelppFontName"
        Me.LabelppFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelppFontName.Size = New System.Drawing.Size(75, 17)
        Me.LabelppFontName.TabIndex = 67
        Me.LabelppFontName.TabStop = True
        Me.LabelppFontName.Text = "Font Name"
        '
        'LabelppUseSavedStylesheet
        '
        Me.LabelppUseSavedStylesheet.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppUseSavedStylesheet.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppUseSavedStylesheet.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppUseSavedStylesheet.Location = New System.Drawing.Point(16, 20)
        Me.LabelppUseSavedStylesheet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppUseSavedStylesheet.Name = "LabelppUseSavedStylesheet"
        Me.LabelppUseSavedStylesheet.Size = New System.Drawing.Size(235, 16)
        Me.LabelppUseSavedStylesheet.TabIndex = 66
        Me.LabelppUseSavedStylesheet.TabStop = True
        Me.LabelppUseSavedStylesheet.Text = "Stylesheet/Template"
        '
        'TabPageChapterVerse
        '
        Me.TabPageChapterVerse.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageChapterVerse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageChapterVerse.Controls.Add(Me.GroupBoxChapterNumberFormat)
        Me.TabPageChapterVerse.Controls.Add(Me.GroupBoxVerse_Number_Format)
        Me.TabPageChapterVerse.Controls.Add(Me.GroupBoxCentered_Chapter_Numbers)
        Me.TabPageChapterVerse.Location = New System.Drawing.Point(4, 26)
        Me.TabPageChapterVerse.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageChapterVerse.Name = "TabPageChapterVerse"
        Me.TabPageChapterVerse.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageChapterVerse.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageChapterVerse.TabIndex = 1
        Me.TabPageChapterVerse.Text = "Chapter/Verse"
        '
        'GroupBoxChapterNumberFormat
        '
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppChapterNumberScriptName)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppChapterNumberScriptName)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppChapterNumber)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppPsalmsVerseFirstInChapterDisplay)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppChapterNumber)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppPsalmsVerseFirstInChapterDisplay)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppPsalmsChapterNumber)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppSingleChapterBookHideChapterNum)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppPsalmsChapterNumber)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.ppVerseFirstInChapterDisplay)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppSingleChapterBookHideChapterNum)
        Me.GroupBoxChapterNumberFormat.Controls.Add(Me.LabelppVerseFirstInChapterDisplay)
        Me.GroupBoxChapterNumberFormat.Font = New Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxChapterNumberFormat.Location = New System.Drawing.Point(12, 31)
        Me.GroupBoxChapterNumberFormat.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxChapterNumberFormat.Name = "GroupBoxChapterNumberFormat"
        Me.GroupBoxChapterNumberFormat.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxChapterNumberFormat.Size = New System.Drawing.Size(987, 170)
        Me.GroupBoxChapterNumberFormat.TabIndex = 1
        Me.GroupBoxChapterNumberFormat.TabStop = False
        Me.GroupBoxChapterNumberFormat.Text = "Chapter Number Format"
        '
        'ppChapterNumberScriptName
        '
        Me.ppChapterNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppChapterNumberScriptName.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppChapterNumberScriptName.FormattingEnabled = True
        Me.ppChapterNumberScriptName.Location = New System.Drawing.Point(268, 126)
        Me.ppChapterNumberScriptName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppChapterNumberScriptName.Name = "ppChapterNumberScriptName"
        Me.ppChapterNumberScriptName.Size = New System.Drawing.Size(204, 25)
        Me.ppChapterNumberScriptName.TabIndex = 9
        '
        'LabelppChapterNumberScriptName
        '
        Me.LabelppChapterNumberScriptName.AutoSize = True
        Me.LabelppChapterNumberScriptName.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppChapterNumberScriptName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppChapterNumberScriptName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppChapterNumberScriptName.Location = New System.Drawing.Point(25, 129)
        Me.LabelppChapterNumberScriptName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppChapterNumberScriptName.Name = "LabelppChapterNumberScriptName"
        Me.LabelppChapterNumberScriptName.Size = New System.Drawing.Size(149, 17)
        Me.LabelppChapterNumberScriptName.TabIndex = 198
        Me.LabelppChapterNumberScriptName.TabStop = True
        Me.LabelppChapterNumberScriptName.Text = "Chapter Number Script"
        '
        'LabelppChapterNumber
        '
        Me.LabelppChapterNumber.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppChapterNumber.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppChapterNumber.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppChapterNumber.Location = New System.Drawing.Point(25, 30)
        Me.LabelppChapterNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppChapterNumber.Name = "LabelppChapterNumber"
        Me.LabelppChapterNumber.Size = New System.Drawing.Size(213, 16)
        Me.LabelppChapterNumber.TabIndex = 0
        Me.LabelppChapterNumber.TabStop = True
        Me.LabelppChapterNumber.Text = "Chapter Numbers"
        Me.LabelppChapterNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppPsalmsVerseFirstInChapterDisplay
        '
        Me.ppPsalmsVerseFirstInChapterDisplay.BackColor = System.Drawing.SystemColors.Window
        Me.ppPsalmsVerseFirstInChapterDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPsalmsVerseFirstInChapterDisplay.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPsalmsVerseFirstInChapterDisplay.FormattingEnabled = True
        Me.ppPsalmsVerseFirstInChapterDisplay.Location = New System.Drawing.Point(760, 59)
        Me.ppPsalmsVerseFirstInChapterDisplay.Margin = New System.Windows.Forms.Padding(4)
        Me.ppPsalmsVerseFirstInChapterDisplay.Name = "ppPsalmsVerseFirstInChapterDisplay"
        Me.ppPsalmsVerseFirstInChapterDisplay.Size = New System.Drawing.Size(204, 25)
        Me.ppPsalmsVerseFirstInChapterDisplay.TabIndex = 11
        '
        'ppChapterNumber
        '
        Me.ppChapterNumber.BackColor = System.Drawing.SystemColors.Window
        Me.ppChapterNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppChapterNumber.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppChapterNumber.FormattingEnabled = True
        Me.ppChapterNumber.Location = New System.Drawing.Point(268, 26)
        Me.ppChapterNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.ppChapterNumber.Name = "ppChapterNumber"
        Me.ppChapterNumber.Size = New System.Drawing.Size(204, 25)
        Me.ppChapterNumber.TabIndex = 6
        '
        'LabelppPsalmsVerseFirstInChapterDisplay
        '
        Me.LabelppPsalmsVerseFirstInChapterDisplay.AutoSize = True
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPsalmsVerseFirstInChapterDisplay.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPsalmsVerseFirstInChapterDisplay.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Location = New System.Drawing.Point(520, 63)
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Name = "LabelppPsalmsVerseFirstInChapterDisplay"
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Size = New System.Drawing.Size(206, 17)
        Me.LabelppPsalmsVerseFirstInChapterDisplay.TabIndex = 197
        Me.LabelppPsalmsVerseFirstInChapterDisplay.TabStop = True
        Me.LabelppPsalmsVerseFirstInChapterDisplay.Text = "Psalms Include Verse Number 1?"
        '
        'LabelppPsalmsChapterNumber
        '
        Me.LabelppPsalmsChapterNumber.AutoSize = True
        Me.LabelppPsalmsChapterNumber.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPsalmsChapterNumber.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPsalmsChapterNumber.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPsalmsChapterNumber.Location = New System.Drawing.Point(520, 30)
        Me.LabelppPsalmsChapterNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppPsalmsChapterNumber.Name = "LabelppPsalmsChapterNumber"
        Me.LabelppPsalmsChapterNumber.Size = New System.Drawing.Size(161, 17)
        Me.LabelppPsalmsChapterNumber.TabIndex = 99
        Me.LabelppPsalmsChapterNumber.TabStop = True
        Me.LabelppPsalmsChapterNumber.Text = "Psalms Chapter Numbers"
        Me.LabelppPsalmsChapterNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppSingleChapterBookHideChapterNum
        '
        Me.ppSingleChapterBookHideChapterNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppSingleChapterBookHideChapterNum.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSingleChapterBookHideChapterNum.FormattingEnabled = True
        Me.ppSingleChapterBookHideChapterNum.Location = New System.Drawing.Point(268, 92)
        Me.ppSingleChapterBookHideChapterNum.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSingleChapterBookHideChapterNum.Name = "ppSingleChapterBookHideChapterNum"
        Me.ppSingleChapterBookHideChapterNum.Size = New System.Drawing.Size(204, 25)
        Me.ppSingleChapterBookHideChapterNum.TabIndex = 8
        '
        'ppPsalmsChapterNumber
        '
        Me.ppPsalmsChapterNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPsalmsChapterNumber.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPsalmsChapterNumber.FormattingEnabled = True
        Me.ppPsalmsChapterNumber.Location = New System.Drawing.Point(760, 26)
        Me.ppPsalmsChapterNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.ppPsalmsChapterNumber.Name = "ppPsalmsChapterNumber"
        Me.ppPsalmsChapterNumber.Size = New System.Drawing.Size(204, 25)
        Me.ppPsalmsChapterNumber.TabIndex = 10
        '
        'ppVerseFirstInChapterDisplay
        '
        Me.ppVerseFirstInChapterDisplay.BackColor = System.Drawing.SystemColors.Window
        Me.ppVerseFirstInChapterDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppVerseFirstInChapterDisplay.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppVerseFirstInChapterDisplay.FormattingEnabled = True
        Me.ppVerseFirstInChapterDisplay.Location = New System.Drawing.Point(268, 59)
        Me.ppVerseFirstInChapterDisplay.Margin = New System.Windows.Forms.Padding(4)
        Me.ppVerseFirstInChapterDisplay.Name = "ppVerseFirstInChapterDisplay"
        Me.ppVerseFirstInChapterDisplay.Size = New System.Drawing.Size(204, 25)
        Me.ppVerseFirstInChapterDisplay.TabIndex = 7
        '
        'LabelppSingleChapterBookHideChapterNum
        '
        Me.LabelppSingleChapterBookHideChapterNum.AutoSize = True
        Me.LabelppSingleChapterBookHideChapterNum.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSingleChapterBookHideChapterNum.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSingleChapterBookHideChapterNum.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSingleChapterBookHideChapterNum.Location = New System.Drawing.Point(25, 96)
        Me.LabelppSingleChapterBookHideChapterNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSingleChapterBookHideChapterNum.Name = "LabelppSingleChapterBookHideChapterNum"
        Me.LabelppSingleChapterBookHideChapterNum.Size = New System.Drawing.Size(144, 17)
        Me.LabelppSingleChapterBookHideChapterNum.TabIndex = 196
        Me.LabelppSingleChapterBookHideChapterNum.TabStop = True
        Me.LabelppSingleChapterBookHideChapterNum.Text = "Single Chapter Books?"
        '
        'LabelppVerseFirstInChapterDisplay
        '
        Me.LabelppVerseFirstInChapterDisplay.AutoSize = True
        Me.LabelppVerseFirstInChapterDisplay.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppVerseFirstInChapterDisplay.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppVerseFirstInChapterDisplay.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppVerseFirstInChapterDisplay.Location = New System.Drawing.Point(25, 63)
        Me.LabelppVerseFirstInChapterDisplay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppVerseFirstInChapterDisplay.Name = "LabelppVerseFirstInChapterDisplay"
        Me.LabelppVerseFirstInChapterDisplay.Size = New System.Drawing.Size(161, 17)
        Me.LabelppVerseFirstInChapterDisplay.TabIndex = 195
        Me.LabelppVerseFirstInChapterDisplay.TabStop = True
        Me.LabelppVerseFirstInChapterDisplay.Text = "Include Verse Number 1?"
        '
        'GroupBoxVerse_Number_Format
        '
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.ppVerseNumberScriptName)
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.LabelppVerseNumberScriptName)
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.ppVerseFormatRaised)
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.ppVerseFormatBold)
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.LabelppVerseFormatRaised)
        Me.GroupBoxVerse_Number_Format.Controls.Add(Me.LabelppVerseFormatBold)
        Me.GroupBoxVerse_Number_Format.Font = New Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxVerse_Number_Format.Location = New System.Drawing.Point(12, 469)
        Me.GroupBoxVerse_Number_Format.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVerse_Number_Format.Name = "GroupBoxVerse_Number_Format"
        Me.GroupBoxVerse_Number_Format.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVerse_Number_Format.Size = New System.Drawing.Size(987, 137)
        Me.GroupBoxVerse_Number_Format.TabIndex = 3
        Me.GroupBoxVerse_Number_Format.TabStop = False
        Me.GroupBoxVerse_Number_Format.Text = "Verse Number Format"
        '
        'ppVerseNumberScriptName
        '
        Me.ppVerseNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppVerseNumberScriptName.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppVerseNumberScriptName.FormattingEnabled = True
        Me.ppVerseNumberScriptName.Location = New System.Drawing.Point(268, 92)
        Me.ppVerseNumberScriptName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppVerseNumberScriptName.Name = "ppVerseNumberScriptName"
        Me.ppVerseNumberScriptName.Size = New System.Drawing.Size(204, 25)
        Me.ppVerseNumberScriptName.TabIndex = 21
        '
        'LabelppVerseNumberScriptName
        '
        Me.LabelppVerseNumberScriptName.AutoSize = True
        Me.LabelppVerseNumberScriptName.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppVerseNumberScriptName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppVerseNumberScriptName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppVerseNumberScriptName.Location = New System.Drawing.Point(25, 96)
        Me.LabelppVerseNumberScriptName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppVerseNumberScriptName.Name = "LabelppVerseNumberScriptName"
        Me.LabelppVerseNumberScriptName.Size = New System.Drawing.Size(133, 17)
        Me.LabelppVerseNumberScriptName.TabIndex = 200
        Me.LabelppVerseNumberScriptName.TabStop = True
        Me.LabelppVerseNumberScriptName.Text = "Verse Number Script"
        '
        'ppVerseFormatRaised
        '
        Me.ppVerseFormatRaised.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppVerseFormatRaised.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppVerseFormatRaised.FormattingEnabled = True
        Me.ppVerseFormatRaised.Location = New System.Drawing.Point(268, 59)
        Me.ppVerseFormatRaised.Margin = New System.Windows.Forms.Padding(4)
        Me.ppVerseFormatRaised.Name = "ppVerseFormatRaised"
        Me.ppVerseFormatRaised.Size = New System.Drawing.Size(104, 25)
        Me.ppVerseFormatRaised.TabIndex = 20
        '
        'ppVerseFormatBold
        '
        Me.ppVerseFormatBold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppVerseFormatBold.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppVerseFormatBold.FormattingEnabled = True
        Me.ppVerseFormatBold.Location = New System.Drawing.Point(268, 26)
        Me.ppVerseFormatBold.Margin = New System.Windows.Forms.Padding(4)
        Me.ppVerseFormatBold.Name = "ppVerseFormatBold"
        Me.ppVerseFormatBold.Size = New System.Drawing.Size(104, 25)
        Me.ppVerseFormatBold.TabIndex = 19
        '
        'LabelppVerseFormatRaised
        '
        Me.LabelppVerseFormatRaised.AutoSize = True
        Me.LabelppVerseFormatRaised.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppVerseFormatRaised.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppVerseFormatRaised.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppVerseFormatRaised.Location = New System.Drawing.Point(25, 63)
        Me.LabelppVerseFormatRaised.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppVerseFormatRaised.Name = "LabelppVerseFormatRaised"
        Me.LabelppVerseFormatRaised.Size = New System.Drawing.Size(54, 17)
        Me.LabelppVerseFormatRaised.TabIndex = 185
        Me.LabelppVerseFormatRaised.TabStop = True
        Me.LabelppVerseFormatRaised.Text = "Raised?"
        '
        'LabelppVerseFormatBold
        '
        Me.LabelppVerseFormatBold.AutoSize = True
        Me.LabelppVerseFormatBold.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppVerseFormatBold.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppVerseFormatBold.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppVerseFormatBold.Location = New System.Drawing.Point(25, 30)
        Me.LabelppVerseFormatBold.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppVerseFormatBold.Name = "LabelppVerseFormatBold"
        Me.LabelppVerseFormatBold.Size = New System.Drawing.Size(41, 17)
        Me.LabelppVerseFormatBold.TabIndex = 184
        Me.LabelppVerseFormatBold.TabStop = True
        Me.LabelppVerseFormatBold.Text = "Bold?"
        '
        'GroupBoxCentered_Chapter_Numbers
        '
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppSpacingTitleCenteredChapterMarginTop)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppSpacingTitleCenteredChapterMarginBottom)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppSpacingTitleCenteredChapterMarginBottom)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppSpacingTitleCenteredChapterMarginTop)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppFontTitleCenteredChapterSize)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppChapterString)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppPsalmString)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppPsalmString)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppChapterString)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppSpacingTitleCenteredChapterInterline)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppSpacingTitleCenteredChapterInterline)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.ppFontTitleCenteredChapterStyle)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppFontTitleCenteredChapterSize)
        Me.GroupBoxCentered_Chapter_Numbers.Controls.Add(Me.LabelppFontTitleCenteredChapterStyle)
        Me.GroupBoxCentered_Chapter_Numbers.Font = New Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxCentered_Chapter_Numbers.Location = New System.Drawing.Point(12, 215)
        Me.GroupBoxCentered_Chapter_Numbers.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxCentered_Chapter_Numbers.Name = "GroupBoxCentered_Chapter_Numbers"
        Me.GroupBoxCentered_Chapter_Numbers.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxCentered_Chapter_Numbers.Size = New System.Drawing.Size(987, 236)
        Me.GroupBoxCentered_Chapter_Numbers.TabIndex = 2
        Me.GroupBoxCentered_Chapter_Numbers.TabStop = False
        Me.GroupBoxCentered_Chapter_Numbers.Text = "Centered Chapter Numbers"
        '
        'ppSpacingTitleCenteredChapterMarginTop
        '
        Me.ppSpacingTitleCenteredChapterMarginTop.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleCenteredChapterMarginTop.Location = New System.Drawing.Point(268, 126)
        Me.ppSpacingTitleCenteredChapterMarginTop.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingTitleCenteredChapterMarginTop.Name = "ppSpacingTitleCenteredChapterMarginTop"
        Me.ppSpacingTitleCenteredChapterMarginTop.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingTitleCenteredChapterMarginTop.TabIndex = 15
        Me.ppSpacingTitleCenteredChapterMarginTop.WordWrap = False
        '
        'LabelppSpacingTitleCenteredChapterMarginBottom
        '
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.AutoSize = True
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Location = New System.Drawing.Point(25, 162)
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Name = "LabelppSpacingTitleCenteredChapterMarginBottom"
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Size = New System.Drawing.Size(78, 17)
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.TabIndex = 193
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.TabStop = True
        Me.LabelppSpacingTitleCenteredChapterMarginBottom.Text = "Space After"
        '
        'ppSpacingTitleCenteredChapterMarginBottom
        '
        Me.ppSpacingTitleCenteredChapterMarginBottom.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleCenteredChapterMarginBottom.Location = New System.Drawing.Point(268, 159)
        Me.ppSpacingTitleCenteredChapterMarginBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingTitleCenteredChapterMarginBottom.Name = "ppSpacingTitleCenteredChapterMarginBottom"
        Me.ppSpacingTitleCenteredChapterMarginBottom.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingTitleCenteredChapterMarginBottom.TabIndex = 16
        Me.ppSpacingTitleCenteredChapterMarginBottom.WordWrap = False
        '
        'LabelppSpacingTitleCenteredChapterMarginTop
        '
        Me.LabelppSpacingTitleCenteredChapterMarginTop.AutoSize = True
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleCenteredChapterMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleCenteredChapterMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Location = New System.Drawing.Point(25, 129)
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Name = "LabelppSpacingTitleCenteredChapterMarginTop"
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Size = New System.Drawing.Size(88, 17)
        Me.LabelppSpacingTitleCenteredChapterMarginTop.TabIndex = 191
        Me.LabelppSpacingTitleCenteredChapterMarginTop.TabStop = True
        Me.LabelppSpacingTitleCenteredChapterMarginTop.Text = "Space Before"
        '
        'ppFontTitleCenteredChapterSize
        '
        Me.ppFontTitleCenteredChapterSize.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleCenteredChapterSize.Location = New System.Drawing.Point(268, 59)
        Me.ppFontTitleCenteredChapterSize.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFontTitleCenteredChapterSize.Name = "ppFontTitleCenteredChapterSize"
        Me.ppFontTitleCenteredChapterSize.Size = New System.Drawing.Size(204, 25)
        Me.ppFontTitleCenteredChapterSize.TabIndex = 13
        Me.ppFontTitleCenteredChapterSize.WordWrap = False
        '
        'LabelppChapterString
        '
        Me.LabelppChapterString.AutoSize = True
        Me.LabelppChapterString.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppChapterString.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppChapterString.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppChapterString.Location = New System.Drawing.Point(25, 196)
        Me.LabelppChapterString.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppChapterString.Name = "LabelppChapterString"
        Me.LabelppChapterString.Size = New System.Drawing.Size(145, 17)
        Me.LabelppChapterString.TabIndex = 100
        Me.LabelppChapterString.TabStop = True
        Me.LabelppChapterString.Text = "Chapter Format String"
        '
        'ppPsalmString
        '
        Me.ppPsalmString.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPsalmString.Location = New System.Drawing.Point(760, 192)
        Me.ppPsalmString.Margin = New System.Windows.Forms.Padding(4)
        Me.ppPsalmString.Name = "ppPsalmString"
        Me.ppPsalmString.Size = New System.Drawing.Size(204, 25)
        Me.ppPsalmString.TabIndex = 18
        Me.ppPsalmString.WordWrap = False
        '
        'LabelppPsalmString
        '
        Me.LabelppPsalmString.AutoSize = True
        Me.LabelppPsalmString.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPsalmString.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPsalmString.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPsalmString.Location = New System.Drawing.Point(520, 196)
        Me.LabelppPsalmString.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppPsalmString.Name = "LabelppPsalmString"
        Me.LabelppPsalmString.Size = New System.Drawing.Size(131, 17)
        Me.LabelppPsalmString.TabIndex = 101
        Me.LabelppPsalmString.TabStop = True
        Me.LabelppPsalmString.Text = "Psalm Format String"
        Me.LabelppPsalmString.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppChapterString
        '
        Me.ppChapterString.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppChapterString.Location = New System.Drawing.Point(268, 192)
        Me.ppChapterString.Margin = New System.Windows.Forms.Padding(4)
        Me.ppChapterString.Name = "ppChapterString"
        Me.ppChapterString.Size = New System.Drawing.Size(204, 25)
        Me.ppChapterString.TabIndex = 17
        Me.ppChapterString.WordWrap = False
        '
        'LabelppSpacingTitleCenteredChapterInterline
        '
        Me.LabelppSpacingTitleCenteredChapterInterline.AutoSize = True
        Me.LabelppSpacingTitleCenteredChapterInterline.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleCenteredChapterInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleCenteredChapterInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleCenteredChapterInterline.Location = New System.Drawing.Point(25, 96)
        Me.LabelppSpacingTitleCenteredChapterInterline.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingTitleCenteredChapterInterline.Name = "LabelppSpacingTitleCenteredChapterInterline"
        Me.LabelppSpacingTitleCenteredChapterInterline.Size = New System.Drawing.Size(145, 17)
        Me.LabelppSpacingTitleCenteredChapterInterline.TabIndex = 189
        Me.LabelppSpacingTitleCenteredChapterInterline.TabStop = True
        Me.LabelppSpacingTitleCenteredChapterInterline.Text = "Line Spacing (Leading)"
        '
        'ppSpacingTitleCenteredChapterInterline
        '
        Me.ppSpacingTitleCenteredChapterInterline.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleCenteredChapterInterline.Location = New System.Drawing.Point(268, 92)
        Me.ppSpacingTitleCenteredChapterInterline.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingTitleCenteredChapterInterline.Name = "ppSpacingTitleCenteredChapterInterline"
        Me.ppSpacingTitleCenteredChapterInterline.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingTitleCenteredChapterInterline.TabIndex = 14
        Me.ppSpacingTitleCenteredChapterInterline.WordWrap = False
        '
        'ppFontTitleCenteredChapterStyle
        '
        Me.ppFontTitleCenteredChapterStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleCenteredChapterStyle.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleCenteredChapterStyle.FormattingEnabled = True
        Me.ppFontTitleCenteredChapterStyle.Location = New System.Drawing.Point(268, 26)
        Me.ppFontTitleCenteredChapterStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFontTitleCenteredChapterStyle.Name = "ppFontTitleCenteredChapterStyle"
        Me.ppFontTitleCenteredChapterStyle.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleCenteredChapterStyle.TabIndex = 12
        '
        'LabelppFontTitleCenteredChapterSize
        '
        Me.LabelppFontTitleCenteredChapterSize.AutoSize = True
        Me.LabelppFontTitleCenteredChapterSize.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleCenteredChapterSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleCenteredChapterSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleCenteredChapterSize.Location = New System.Drawing.Point(25, 63)
        Me.LabelppFontTitleCenteredChapterSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFontTitleCenteredChapterSize.Name = "LabelppFontTitleCenteredChapterSize"
        Me.LabelppFontTitleCenteredChapterSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleCenteredChapterSize.TabIndex = 185
        Me.LabelppFontTitleCenteredChapterSize.TabStop = True
        Me.LabelppFontTitleCenteredChapterSize.Text = "Font Size"
        '
        'LabelppFontTitleCenteredChapterStyle
        '
        Me.LabelppFontTitleCenteredChapterStyle.AutoSize = True
        Me.LabelppFontTitleCenteredChapterStyle.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleCenteredChapterStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleCenteredChapterStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleCenteredChapterStyle.Location = New System.Drawing.Point(25, 30)
        Me.LabelppFontTitleCenteredChapterStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFontTitleCenteredChapterStyle.Name = "LabelppFontTitleCenteredChapterStyle"
        Me.LabelppFontTitleCenteredChapterStyle.Size = New System.Drawing.Size(70, 17)
        Me.LabelppFontTitleCenteredChapterStyle.TabIndex = 184
        Me.LabelppFontTitleCenteredChapterStyle.TabStop = True
        Me.LabelppFontTitleCenteredChapterStyle.Text = "Font Style"
        '
        'TabPageHeadings
        '
        Me.TabPageHeadings.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageHeadings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageHeadings.Controls.Add(Me.ppTitleMainStyle)
        Me.TabPageHeadings.Controls.Add(Me.LinkLabelppTitleMainFontNameAndStyle)
        Me.TabPageHeadings.Controls.Add(Me.GroupBoxMinor_Section_Headings)
        Me.TabPageHeadings.Controls.Add(Me.GroupBoxMajor_Section_Headings)
        Me.TabPageHeadings.Controls.Add(Me.ppTitleMainSize)
        Me.TabPageHeadings.Controls.Add(Me.LabelppTitleMainSize)
        Me.TabPageHeadings.Controls.Add(Me.GroupBoxSection_Headings)
        Me.TabPageHeadings.Controls.Add(Me.ppTitleMainFontName)
        Me.TabPageHeadings.Location = New System.Drawing.Point(4, 26)
        Me.TabPageHeadings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageHeadings.Name = "TabPageHeadings"
        Me.TabPageHeadings.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageHeadings.TabIndex = 2
        Me.TabPageHeadings.Text = "Headings"
        '
        'ppTitleMainStyle
        '
        Me.ppTitleMainStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppTitleMainStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppTitleMainStyle.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTitleMainStyle.FormattingEnabled = True
        Me.ppTitleMainStyle.Location = New System.Drawing.Point(483, 11)
        Me.ppTitleMainStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppTitleMainStyle.Name = "ppTitleMainStyle"
        Me.ppTitleMainStyle.Size = New System.Drawing.Size(203, 25)
        Me.ppTitleMainStyle.TabIndex = 7
        '
        'LinkLabelppTitleMainFontNameAndStyle
        '
        Me.LinkLabelppTitleMainFontNameAndStyle.AutoSize = True
        Me.LinkLabelppTitleMainFontNameAndStyle.Font = New Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic)
        Me.LinkLabelppTitleMainFontNameAndStyle.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppTitleMainFontNameAndStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppTitleMainFontNameAndStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppTitleMainFontNameAndStyle.Location = New System.Drawing.Point(21, 15)
        Me.LinkLabelppTitleMainFontNameAndStyle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppTitleMainFontNameAndStyle.Name = "LinkLabelppTitleMainFontNameAndStyle"
        Me.LinkLabelppTitleMainFontNameAndStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinkLabelppTitleMainFontNameAndStyle.Size = New System.Drawing.Size(149, 17)
        Me.LinkLabelppTitleMainFontNameAndStyle.TabIndex = 154
        Me.LinkLabelppTitleMainFontNameAndStyle.TabStop = True
        Me.LinkLabelppTitleMainFontNameAndStyle.Text = "Main Title Font / Style"
        '
        'GroupBoxMinor_Section_Headings
        '
        Me.GroupBoxMinor_Section_Headings.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LinkLabelppFontTitleSubSectionFontName)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppFontTitleSubSectionFontName)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.GroupBoxMinor_Section_Headings_Reference)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppSpacingTitleSubSectionMarginBottom)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleSubSectionMarginBottom)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppSpacingTitleSubSectionMarginTop)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppAlignTitleSubSection)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LabelppAlignTitleSubSection)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppSpacingTitleSubSectionInterline)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleSubSectionMarginTop)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppFontTitleSubSectionStyle)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleSubSectionInterline)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.LabelppFontTitleSubSectionSize)
        Me.GroupBoxMinor_Section_Headings.Controls.Add(Me.ppFontTitleSubSectionSize)
        Me.GroupBoxMinor_Section_Headings.Font = New Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxMinor_Section_Headings.Location = New System.Drawing.Point(9, 449)
        Me.GroupBoxMinor_Section_Headings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxMinor_Section_Headings.Name = "GroupBoxMinor_Section_Headings"
        Me.GroupBoxMinor_Section_Headings.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMinor_Section_Headings.Size = New System.Drawing.Size(987, 178)
        Me.GroupBoxMinor_Section_Headings.TabIndex = 27
        Me.GroupBoxMinor_Section_Headings.TabStop = False
        Me.GroupBoxMinor_Section_Headings.Text = "Minor Section Headings (\s2)"
        '
        'LinkLabelppFontTitleSubSectionFontName
        '
        Me.LinkLabelppFontTitleSubSectionFontName.AutoSize = True
        Me.LinkLabelppFontTitleSubSectionFontName.Font = New Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppFontTitleSubSectionFontName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleSubSectionFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppFontTitleSubSectionFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleSubSectionFontName.Location = New System.Drawing.Point(28, 26)
        Me.LinkLabelppFontTitleSubSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppFontTitleSubSectionFontName.Name = "LinkLabelppFontTitleSubSectionFontName"
    End Sub

End Class
End Namespace
