Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Me.LinkLabelppFontTitleSubSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinkLabelppFontTitleSubSectionFontName.Size = New System.Drawing.Size(136, 17)
        Me.LinkLabelppFontTitleSubSectionFontName.TabIndex = 157
        Me.LinkLabelppFontTitleSubSectionFontName.TabStop = True
        Me.LinkLabelppFontTitleSubSectionFontName.Text = "Font Name and Style"
        Me.ppFontTitleSubSectionFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppFontTitleSubSectionFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppFontTitleSubSectionFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSubSectionFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSubSectionFontName.Font = New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSubSectionFontName.FormattingEnabled = True
        Me.ppFontTitleSubSectionFontName.IntegralHeight = False
        Me.ppFontTitleSubSectionFontName.Location = New System.Drawing.Point(265, 23)
        Me.ppFontTitleSubSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppFontTitleSubSectionFontName.MaxDropDownItems = 20
        Me.ppFontTitleSubSectionFontName.Name = "ppFontTitleSubSectionFontName"
        Me.ppFontTitleSubSectionFontName.Size = New System.Drawing.Size(491, 23)
        Me.ppFontTitleSubSectionFontName.TabIndex = 27
        '
        'GroupBoxMinor_Section_Headings_Reference
        '
        Me.GroupBoxMinor_Section_Headings_Reference.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxMinor_Section_Headings_Reference.Controls.Add(Me.ppFontTitleSubSectionReferenceStyle)
        Me.GroupBoxMinor_Section_Headings_Reference.Controls.Add(Me.ppFontTitleSubSectionReferenceSize)
        Me.GroupBoxMinor_Section_Headings_Reference.Controls.Add(Me.LabelppFontTitleSubSectionReferenceStyle)
        Me.GroupBoxMinor_Section_Headings_Reference.Controls.Add(Me.LabelppFontTitleSubSectionReferenceSize)
        Me.GroupBoxMinor_Section_Headings_Reference.Location = New System.Drawing.Point(500, 83)
        Me.GroupBoxMinor_Section_Headings_Reference.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMinor_Section_Headings_Reference.Name = "GroupBoxMinor_Section_Headings_Reference"
        Me.GroupBoxMinor_Section_Headings_Reference.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMinor_Section_Headings_Reference.Size = New System.Drawing.Size(487, 95)
        Me.GroupBoxMinor_Section_Headings_Reference.TabIndex = 153
        Me.GroupBoxMinor_Section_Headings_Reference.TabStop = False
        Me.GroupBoxMinor_Section_Headings_Reference.Text = "Reference"
        '
        'ppFontTitleSubSectionReferenceStyle
        '
        Me.ppFontTitleSubSectionReferenceStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSubSectionReferenceStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSubSectionReferenceStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSubSectionReferenceStyle.FormattingEnabled = True
        Me.ppFontTitleSubSectionReferenceStyle.Location = New System.Drawing.Point(261, 27)
        Me.ppFontTitleSubSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSubSectionReferenceStyle.Name = "ppFontTitleSubSectionReferenceStyle"
        Me.ppFontTitleSubSectionReferenceStyle.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleSubSectionReferenceStyle.TabIndex = 34
        '
        'ppFontTitleSubSectionReferenceSize
        '
        Me.ppFontTitleSubSectionReferenceSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSubSectionReferenceSize.Location = New System.Drawing.Point(261, 58)
        Me.ppFontTitleSubSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSubSectionReferenceSize.Name = "ppFontTitleSubSectionReferenceSize"
        Me.ppFontTitleSubSectionReferenceSize.Size = New System.Drawing.Size(204, 25)
        Me.ppFontTitleSubSectionReferenceSize.TabIndex = 35
        Me.ppFontTitleSubSectionReferenceSize.WordWrap = False
        '
        'LabelppFontTitleSubSectionReferenceStyle
        '
        Me.LabelppFontTitleSubSectionReferenceStyle.AutoSize = True
        Me.LabelppFontTitleSubSectionReferenceStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSubSectionReferenceStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSubSectionReferenceStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSubSectionReferenceStyle.Location = New System.Drawing.Point(39, 32)
        Me.LabelppFontTitleSubSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSubSectionReferenceStyle.Name = "LabelppFontTitleSubSectionReferenceStyle"
        Me.LabelppFontTitleSubSectionReferenceStyle.Size = New System.Drawing.Size(70, 17)
        Me.LabelppFontTitleSubSectionReferenceStyle.TabIndex = 100
        Me.LabelppFontTitleSubSectionReferenceStyle.TabStop = True
        Me.LabelppFontTitleSubSectionReferenceStyle.Text = "Font Style"
        '
        'LabelppFontTitleSubSectionReferenceSize
        '
        Me.LabelppFontTitleSubSectionReferenceSize.AutoSize = True
        Me.LabelppFontTitleSubSectionReferenceSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSubSectionReferenceSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSubSectionReferenceSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSubSectionReferenceSize.Location = New System.Drawing.Point(39, 63)
        Me.LabelppFontTitleSubSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSubSectionReferenceSize.Name = "LabelppFontTitleSubSectionReferenceSize"
        Me.LabelppFontTitleSubSectionReferenceSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleSubSectionReferenceSize.TabIndex = 101
        Me.LabelppFontTitleSubSectionReferenceSize.TabStop = True
        Me.LabelppFontTitleSubSectionReferenceSize.Text = "Font Size"
        '
        'ppSpacingTitleSubSectionMarginBottom
        '
        Me.ppSpacingTitleSubSectionMarginBottom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSubSectionMarginBottom.Location = New System.Drawing.Point(265, 140)
        Me.ppSpacingTitleSubSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSubSectionMarginBottom.Name = "ppSpacingTitleSubSectionMarginBottom"
        Me.ppSpacingTitleSubSectionMarginBottom.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSubSectionMarginBottom.TabIndex = 33
        Me.ppSpacingTitleSubSectionMarginBottom.WordWrap = False
        '
        'LabelppSpacingTitleSubSectionMarginBottom
        '
        Me.LabelppSpacingTitleSubSectionMarginBottom.AutoSize = True
        Me.LabelppSpacingTitleSubSectionMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSubSectionMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSubSectionMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSubSectionMarginBottom.Location = New System.Drawing.Point(28, 145)
        Me.LabelppSpacingTitleSubSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSubSectionMarginBottom.Name = "LabelppSpacingTitleSubSectionMarginBottom"
        Me.LabelppSpacingTitleSubSectionMarginBottom.Size = New System.Drawing.Size(78, 17)
        Me.LabelppSpacingTitleSubSectionMarginBottom.TabIndex = 148
        Me.LabelppSpacingTitleSubSectionMarginBottom.TabStop = True
        Me.LabelppSpacingTitleSubSectionMarginBottom.Text = "Space After"
        '
        'ppSpacingTitleSubSectionMarginTop
        '
        Me.ppSpacingTitleSubSectionMarginTop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSubSectionMarginTop.Location = New System.Drawing.Point(265, 111)
        Me.ppSpacingTitleSubSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSubSectionMarginTop.Name = "ppSpacingTitleSubSectionMarginTop"
        Me.ppSpacingTitleSubSectionMarginTop.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSubSectionMarginTop.TabIndex = 32
        Me.ppSpacingTitleSubSectionMarginTop.WordWrap = False
        '
        'ppAlignTitleSubSection
        '
        Me.ppAlignTitleSubSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppAlignTitleSubSection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppAlignTitleSubSection.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppAlignTitleSubSection.FormattingEnabled = True
        Me.ppAlignTitleSubSection.Location = New System.Drawing.Point(365, 52)
        Me.ppAlignTitleSubSection.Margin = New System.Windows.Forms.Padding(1)
        Me.ppAlignTitleSubSection.Name = "ppAlignTitleSubSection"
        Me.ppAlignTitleSubSection.Size = New System.Drawing.Size(104, 25)
        Me.ppAlignTitleSubSection.TabIndex = 30
        '
        'LabelppAlignTitleSubSection
        '
        Me.LabelppAlignTitleSubSection.AutoSize = True
        Me.LabelppAlignTitleSubSection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppAlignTitleSubSection.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppAlignTitleSubSection.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppAlignTitleSubSection.Location = New System.Drawing.Point(265, 57)
        Me.LabelppAlignTitleSubSection.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppAlignTitleSubSection.Name = "LabelppAlignTitleSubSection"
        Me.LabelppAlignTitleSubSection.Size = New System.Drawing.Size(64, 17)
        Me.LabelppAlignTitleSubSection.TabIndex = 117
        Me.LabelppAlignTitleSubSection.TabStop = True
        Me.LabelppAlignTitleSubSection.Text = "Centered"
        '
        'ppSpacingTitleSubSectionInterline
        '
        Me.ppSpacingTitleSubSectionInterline.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSubSectionInterline.Location = New System.Drawing.Point(265, 82)
        Me.ppSpacingTitleSubSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSubSectionInterline.Name = "ppSpacingTitleSubSectionInterline"
        Me.ppSpacingTitleSubSectionInterline.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSubSectionInterline.TabIndex = 31
        Me.ppSpacingTitleSubSectionInterline.WordWrap = False
        '
        'LabelppSpacingTitleSubSectionMarginTop
        '
        Me.LabelppSpacingTitleSubSectionMarginTop.AutoSize = True
        Me.LabelppSpacingTitleSubSectionMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSubSectionMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSubSectionMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSubSectionMarginTop.Location = New System.Drawing.Point(28, 116)
        Me.LabelppSpacingTitleSubSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSubSectionMarginTop.Name = "LabelppSpacingTitleSubSectionMarginTop"
        Me.LabelppSpacingTitleSubSectionMarginTop.Size = New System.Drawing.Size(88, 17)
        Me.LabelppSpacingTitleSubSectionMarginTop.TabIndex = 150
        Me.LabelppSpacingTitleSubSectionMarginTop.TabStop = True
        Me.LabelppSpacingTitleSubSectionMarginTop.Text = "Space Before"
        '
        'ppFontTitleSubSectionStyle
        '
        Me.ppFontTitleSubSectionStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSubSectionStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSubSectionStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSubSectionStyle.FormattingEnabled = True
        Me.ppFontTitleSubSectionStyle.Location = New System.Drawing.Point(761, 22)
        Me.ppFontTitleSubSectionStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSubSectionStyle.Name = "ppFontTitleSubSectionStyle"
        Me.ppFontTitleSubSectionStyle.Size = New System.Drawing.Size(201, 25)
        Me.ppFontTitleSubSectionStyle.TabIndex = 28
        '
        'LabelppSpacingTitleSubSectionInterline
        '
        Me.LabelppSpacingTitleSubSectionInterline.AutoSize = True
        Me.LabelppSpacingTitleSubSectionInterline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSubSectionInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSubSectionInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSubSectionInterline.Location = New System.Drawing.Point(28, 87)
        Me.LabelppSpacingTitleSubSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSubSectionInterline.Name = "LabelppSpacingTitleSubSectionInterline"
        Me.LabelppSpacingTitleSubSectionInterline.Size = New System.Drawing.Size(145, 17)
        Me.LabelppSpacingTitleSubSectionInterline.TabIndex = 121
        Me.LabelppSpacingTitleSubSectionInterline.TabStop = True
        Me.LabelppSpacingTitleSubSectionInterline.Text = "Line Spacing (Leading)"
        '
        'LabelppFontTitleSubSectionSize
        '
        Me.LabelppFontTitleSubSectionSize.AutoSize = True
        Me.LabelppFontTitleSubSectionSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSubSectionSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSubSectionSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSubSectionSize.Location = New System.Drawing.Point(28, 58)
        Me.LabelppFontTitleSubSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSubSectionSize.Name = "LabelppFontTitleSubSectionSize"
        Me.LabelppFontTitleSubSectionSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleSubSectionSize.TabIndex = 120
        Me.LabelppFontTitleSubSectionSize.TabStop = True
        Me.LabelppFontTitleSubSectionSize.Text = "Font Size"
        '
        'ppFontTitleSubSectionSize
        '
        Me.ppFontTitleSubSectionSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSubSectionSize.Location = New System.Drawing.Point(120, 52)
        Me.ppFontTitleSubSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSubSectionSize.Name = "ppFontTitleSubSectionSize"
        Me.ppFontTitleSubSectionSize.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleSubSectionSize.TabIndex = 29
        Me.ppFontTitleSubSectionSize.WordWrap = False
        '
        'GroupBoxMajor_Section_Headings
        '
        Me.GroupBoxMajor_Section_Headings.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LinkLabelppFontTitleMajorSectionFontName)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppFontTitleMajorSectionFontName)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppSpacingTitleMajorSectionMarginBottom)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleMajorSectionMarginBottom)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppSpacingTitleMajorSectionMarginTop)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppSpacingTitleMajorSectionInterline)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleMajorSectionMarginTop)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppAlignTitleMajorSection)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppFontTitleMajorSectionStyle)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LabelppSpacingTitleMajorSectionInterline)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LabelppFontTitleMajorSectionSize)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.ppFontTitleMajorSectionSize)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.LabelppAlignTitleMajorSection)
        Me.GroupBoxMajor_Section_Headings.Controls.Add(Me.GroupBoxMajor_Section_Headings_Reference)
        Me.GroupBoxMajor_Section_Headings.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxMajor_Section_Headings.Location = New System.Drawing.Point(9, 249)
        Me.GroupBoxMajor_Section_Headings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxMajor_Section_Headings.Name = "GroupBoxMajor_Section_Headings"
        Me.GroupBoxMajor_Section_Headings.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMajor_Section_Headings.Size = New System.Drawing.Size(987, 178)
        Me.GroupBoxMajor_Section_Headings.TabIndex = 18
        Me.GroupBoxMajor_Section_Headings.TabStop = False
        Me.GroupBoxMajor_Section_Headings.Text = "Major Section Headings (\ms, \ms1)"
        '
        'LinkLabelppFontTitleMajorSectionFontName
        '
        Me.LinkLabelppFontTitleMajorSectionFontName.AutoSize = True
        Me.LinkLabelppFontTitleMajorSectionFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppFontTitleMajorSectionFontName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleMajorSectionFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppFontTitleMajorSectionFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleMajorSectionFontName.Location = New System.Drawing.Point(28, 27)
        Me.LinkLabelppFontTitleMajorSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppFontTitleMajorSectionFontName.Name = "LinkLabelppFontTitleMajorSectionFontName"
        Me.LinkLabelppFontTitleMajorSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinkLabelppFontTitleMajorSectionFontName.Size = New System.Drawing.Size(136, 17)
        Me.LinkLabelppFontTitleMajorSectionFontName.TabIndex = 155
        Me.LinkLabelppFontTitleMajorSectionFontName.TabStop = True
        Me.LinkLabelppFontTitleMajorSectionFontName.Text = "Font Name and Style"
        '
        'ppFontTitleMajorSectionFontName
        '
        Me.ppFontTitleMajorSectionFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppFontTitleMajorSectionFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppFontTitleMajorSectionFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleMajorSectionFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleMajorSectionFontName.Font = New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleMajorSectionFontName.FormattingEnabled = True
        Me.ppFontTitleMajorSectionFontName.IntegralHeight = False
        Me.ppFontTitleMajorSectionFontName.Location = New System.Drawing.Point(265, 22)
        Me.ppFontTitleMajorSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppFontTitleMajorSectionFontName.MaxDropDownItems = 20
        Me.ppFontTitleMajorSectionFontName.Name = "ppFontTitleMajorSectionFontName"
        Me.ppFontTitleMajorSectionFontName.Size = New System.Drawing.Size(491, 23)
        Me.ppFontTitleMajorSectionFontName.TabIndex = 18
        '
        'ppSpacingTitleMajorSectionMarginBottom
        '
        Me.ppSpacingTitleMajorSectionMarginBottom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleMajorSectionMarginBottom.Location = New System.Drawing.Point(265, 142)
        Me.ppSpacingTitleMajorSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleMajorSectionMarginBottom.Name = "ppSpacingTitleMajorSectionMarginBottom"
        Me.ppSpacingTitleMajorSectionMarginBottom.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleMajorSectionMarginBottom.TabIndex = 24
        Me.ppSpacingTitleMajorSectionMarginBottom.WordWrap = False
        '
        'LabelppSpacingTitleMajorSectionMarginBottom
        '
        Me.LabelppSpacingTitleMajorSectionMarginBottom.AutoSize = True
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleMajorSectionMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleMajorSectionMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Location = New System.Drawing.Point(28, 146)
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Name = "LabelppSpacingTitleMajorSectionMarginBottom"
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Size = New System.Drawing.Size(78, 17)
        Me.LabelppSpacingTitleMajorSectionMarginBottom.TabIndex = 148
        Me.LabelppSpacingTitleMajorSectionMarginBottom.TabStop = True
        Me.LabelppSpacingTitleMajorSectionMarginBottom.Text = "Space After"
        '
        'ppSpacingTitleMajorSectionMarginTop
        '
        Me.ppSpacingTitleMajorSectionMarginTop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleMajorSectionMarginTop.Location = New System.Drawing.Point(265, 112)
        Me.ppSpacingTitleMajorSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleMajorSectionMarginTop.Name = "ppSpacingTitleMajorSectionMarginTop"
        Me.ppSpacingTitleMajorSectionMarginTop.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleMajorSectionMarginTop.TabIndex = 23
        Me.ppSpacingTitleMajorSectionMarginTop.WordWrap = False
        '
        'ppSpacingTitleMajorSectionInterline
        '
        Me.ppSpacingTitleMajorSectionInterline.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleMajorSectionInterline.Location = New System.Drawing.Point(265, 84)
        Me.ppSpacingTitleMajorSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleMajorSectionInterline.Name = "ppSpacingTitleMajorSectionInterline"
        Me.ppSpacingTitleMajorSectionInterline.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleMajorSectionInterline.TabIndex = 22
        Me.ppSpacingTitleMajorSectionInterline.WordWrap = False
        '
        'LabelppSpacingTitleMajorSectionMarginTop
        '
        Me.LabelppSpacingTitleMajorSectionMarginTop.AutoSize = True
        Me.LabelppSpacingTitleMajorSectionMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleMajorSectionMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleMajorSectionMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleMajorSectionMarginTop.Location = New System.Drawing.Point(28, 117)
        Me.LabelppSpacingTitleMajorSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleMajorSectionMarginTop.Name = "LabelppSpacingTitleMajorSectionMarginTop"
        Me.LabelppSpacingTitleMajorSectionMarginTop.Size = New System.Drawing.Size(88, 17)
        Me.LabelppSpacingTitleMajorSectionMarginTop.TabIndex = 150
        Me.LabelppSpacingTitleMajorSectionMarginTop.TabStop = True
        Me.LabelppSpacingTitleMajorSectionMarginTop.Text = "Space Before"
        '
        'ppAlignTitleMajorSection
        '
        Me.ppAlignTitleMajorSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppAlignTitleMajorSection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppAlignTitleMajorSection.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppAlignTitleMajorSection.FormattingEnabled = True
        Me.ppAlignTitleMajorSection.Location = New System.Drawing.Point(365, 53)
        Me.ppAlignTitleMajorSection.Margin = New System.Windows.Forms.Padding(1)
        Me.ppAlignTitleMajorSection.Name = "ppAlignTitleMajorSection"
        Me.ppAlignTitleMajorSection.Size = New System.Drawing.Size(104, 25)
        Me.ppAlignTitleMajorSection.TabIndex = 21
        '
        'ppFontTitleMajorSectionStyle
        '
        Me.ppFontTitleMajorSectionStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleMajorSectionStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleMajorSectionStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleMajorSectionStyle.FormattingEnabled = True
        Me.ppFontTitleMajorSectionStyle.Location = New System.Drawing.Point(761, 22)
        Me.ppFontTitleMajorSectionStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleMajorSectionStyle.Name = "ppFontTitleMajorSectionStyle"
        Me.ppFontTitleMajorSectionStyle.Size = New System.Drawing.Size(203, 25)
        Me.ppFontTitleMajorSectionStyle.TabIndex = 19
        '
        'LabelppSpacingTitleMajorSectionInterline
        '
        Me.LabelppSpacingTitleMajorSectionInterline.AutoSize = True
        Me.LabelppSpacingTitleMajorSectionInterline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleMajorSectionInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleMajorSectionInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleMajorSectionInterline.Location = New System.Drawing.Point(28, 89)
        Me.LabelppSpacingTitleMajorSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleMajorSectionInterline.Name = "LabelppSpacingTitleMajorSectionInterline"
        Me.LabelppSpacingTitleMajorSectionInterline.Size = New System.Drawing.Size(145, 17)
        Me.LabelppSpacingTitleMajorSectionInterline.TabIndex = 121
        Me.LabelppSpacingTitleMajorSectionInterline.TabStop = True
        Me.LabelppSpacingTitleMajorSectionInterline.Text = "Line Spacing (Leading)"
        '
        'LabelppFontTitleMajorSectionSize
        '
        Me.LabelppFontTitleMajorSectionSize.AutoSize = True
        Me.LabelppFontTitleMajorSectionSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleMajorSectionSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleMajorSectionSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleMajorSectionSize.Location = New System.Drawing.Point(28, 58)
        Me.LabelppFontTitleMajorSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleMajorSectionSize.Name = "LabelppFontTitleMajorSectionSize"
        Me.LabelppFontTitleMajorSectionSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleMajorSectionSize.TabIndex = 120
        Me.LabelppFontTitleMajorSectionSize.TabStop = True
        Me.LabelppFontTitleMajorSectionSize.Text = "Font Size"
        '
        'ppFontTitleMajorSectionSize
        '
        Me.ppFontTitleMajorSectionSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleMajorSectionSize.Location = New System.Drawing.Point(121, 53)
        Me.ppFontTitleMajorSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleMajorSectionSize.Name = "ppFontTitleMajorSectionSize"
        Me.ppFontTitleMajorSectionSize.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleMajorSectionSize.TabIndex = 20
        Me.ppFontTitleMajorSectionSize.WordWrap = False
        '
        'LabelppAlignTitleMajorSection
        '
        Me.LabelppAlignTitleMajorSection.AutoSize = True
        Me.LabelppAlignTitleMajorSection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppAlignTitleMajorSection.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppAlignTitleMajorSection.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppAlignTitleMajorSection.Location = New System.Drawing.Point(265, 58)
        Me.LabelppAlignTitleMajorSection.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppAlignTitleMajorSection.Name = "LabelppAlignTitleMajorSection"
        Me.LabelppAlignTitleMajorSection.Size = New System.Drawing.Size(64, 17)
        Me.LabelppAlignTitleMajorSection.TabIndex = 117
        Me.LabelppAlignTitleMajorSection.TabStop = True
        Me.LabelppAlignTitleMajorSection.Text = "Centered"
        '
        'GroupBoxMajor_Section_Headings_Reference
        '
        Me.GroupBoxMajor_Section_Headings_Reference.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxMajor_Section_Headings_Reference.Controls.Add(Me.ppFontTitleMajorSectionReferenceSize)
        Me.GroupBoxMajor_Section_Headings_Reference.Controls.Add(Me.LabelppFontTitleMajorSectionReferenceStyle)
        Me.GroupBoxMajor_Section_Headings_Reference.Controls.Add(Me.LabelppFontTitleMajorSectionReferenceSize)
        Me.GroupBoxMajor_Section_Headings_Reference.Controls.Add(Me.ppFontTitleMajorSectionReferenceStyle)
        Me.GroupBoxMajor_Section_Headings_Reference.Location = New System.Drawing.Point(500, 83)
        Me.GroupBoxMajor_Section_Headings_Reference.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMajor_Section_Headings_Reference.Name = "GroupBoxMajor_Section_Headings_Reference"
        Me.GroupBoxMajor_Section_Headings_Reference.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMajor_Section_Headings_Reference.Size = New System.Drawing.Size(487, 95)
        Me.GroupBoxMajor_Section_Headings_Reference.TabIndex = 152
        Me.GroupBoxMajor_Section_Headings_Reference.TabStop = False
        Me.GroupBoxMajor_Section_Headings_Reference.Text = "Reference"
        '
        'ppFontTitleMajorSectionReferenceSize
        '
        Me.ppFontTitleMajorSectionReferenceSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ppFontTitleMajorSectionReferenceSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleMajorSectionReferenceSize.Location = New System.Drawing.Point(261, 58)
        Me.ppFontTitleMajorSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleMajorSectionReferenceSize.Name = "ppFontTitleMajorSectionReferenceSize"
        Me.ppFontTitleMajorSectionReferenceSize.Size = New System.Drawing.Size(204, 25)
        Me.ppFontTitleMajorSectionReferenceSize.TabIndex = 26
        Me.ppFontTitleMajorSectionReferenceSize.WordWrap = False
        '
        'LabelppFontTitleMajorSectionReferenceStyle
        '
        Me.LabelppFontTitleMajorSectionReferenceStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelppFontTitleMajorSectionReferenceStyle.AutoSize = True
        Me.LabelppFontTitleMajorSectionReferenceStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleMajorSectionReferenceStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleMajorSectionReferenceStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleMajorSectionReferenceStyle.Location = New System.Drawing.Point(39, 31)
        Me.LabelppFontTitleMajorSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleMajorSectionReferenceStyle.Name = "LabelppFontTitleMajorSectionReferenceStyle"
        Me.LabelppFontTitleMajorSectionReferenceStyle.Size = New System.Drawing.Size(70, 17)
        Me.LabelppFontTitleMajorSectionReferenceStyle.TabIndex = 100
        Me.LabelppFontTitleMajorSectionReferenceStyle.TabStop = True
        Me.LabelppFontTitleMajorSectionReferenceStyle.Text = "Font Style"
        '
        'LabelppFontTitleMajorSectionReferenceSize
        '
        Me.LabelppFontTitleMajorSectionReferenceSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelppFontTitleMajorSectionReferenceSize.AutoSize = True
        Me.LabelppFontTitleMajorSectionReferenceSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleMajorSectionReferenceSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleMajorSectionReferenceSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleMajorSectionReferenceSize.Location = New System.Drawing.Point(39, 63)
        Me.LabelppFontTitleMajorSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleMajorSectionReferenceSize.Name = "LabelppFontTitleMajorSectionReferenceSize"
        Me.LabelppFontTitleMajorSectionReferenceSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleMajorSectionReferenceSize.TabIndex = 101
        Me.LabelppFontTitleMajorSectionReferenceSize.TabStop = True
        Me.LabelppFontTitleMajorSectionReferenceSize.Text = "Font Size"
        '
        'ppFontTitleMajorSectionReferenceStyle
        '
        Me.ppFontTitleMajorSectionReferenceStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ppFontTitleMajorSectionReferenceStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleMajorSectionReferenceStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleMajorSectionReferenceStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleMajorSectionReferenceStyle.FormattingEnabled = True
        Me.ppFontTitleMajorSectionReferenceStyle.Location = New System.Drawing.Point(261, 26)
        Me.ppFontTitleMajorSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleMajorSectionReferenceStyle.Name = "ppFontTitleMajorSectionReferenceStyle"
        Me.ppFontTitleMajorSectionReferenceStyle.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleMajorSectionReferenceStyle.TabIndex = 25
        '
        'ppTitleMainSize
        '
        Me.ppTitleMainSize.Location = New System.Drawing.Point(872, 11)
        Me.ppTitleMainSize.Margin = New System.Windows.Forms.Padding(4)
        Me.ppTitleMainSize.Name = "ppTitleMainSize"
        Me.ppTitleMainSize.Size = New System.Drawing.Size(123, 25)
        Me.ppTitleMainSize.TabIndex = 8
        Me.ppTitleMainSize.WordWrap = False
        '
        'LabelppTitleMainSize
        '
        Me.LabelppTitleMainSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTitleMainSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppTitleMainSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppTitleMainSize.Location = New System.Drawing.Point(685, 15)
        Me.LabelppTitleMainSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppTitleMainSize.Name = "LabelppTitleMainSize"
        Me.LabelppTitleMainSize.Size = New System.Drawing.Size(163, 18)
        Me.LabelppTitleMainSize.TabIndex = 102
        Me.LabelppTitleMainSize.TabStop = True
        Me.LabelppTitleMainSize.Text = "Main Title Font Size"
        Me.LabelppTitleMainSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxSection_Headings
        '
        Me.GroupBoxSection_Headings.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxSection_Headings.Controls.Add(Me.LinkLabelppFontTitleSectionFontName)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppFontTitleSectionFontName)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppSpacingTitleSectionMarginBottom)
        Me.GroupBoxSection_Headings.Controls.Add(Me.LabelppSpacingTitleSectionMarginBottom)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppSpacingTitleSectionMarginTop)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppFontTitleSectionStyle)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppFontTitleSectionSize)
        Me.GroupBoxSection_Headings.Controls.Add(Me.LabelppFontTitleSectionSize)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppSpacingTitleSectionInterline)
        Me.GroupBoxSection_Headings.Controls.Add(Me.LabelppSpacingTitleSectionMarginTop)
        Me.GroupBoxSection_Headings.Controls.Add(Me.ppAlignTitleSection)
        Me.GroupBoxSection_Headings.Controls.Add(Me.LabelppSpacingTitleSectionInterline)
        Me.GroupBoxSection_Headings.Controls.Add(Me.LabelppAlignTitleSection)
        Me.GroupBoxSection_Headings.Controls.Add(Me.GroupBoxSection_Headings_Reference)
        Me.GroupBoxSection_Headings.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxSection_Headings.Location = New System.Drawing.Point(9, 46)
        Me.GroupBoxSection_Headings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxSection_Headings.Name = "GroupBoxSection_Headings"
        Me.GroupBoxSection_Headings.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSection_Headings.Size = New System.Drawing.Size(987, 178)
        Me.GroupBoxSection_Headings.TabIndex = 9
        Me.GroupBoxSection_Headings.TabStop = False
        Me.GroupBoxSection_Headings.Text = "Section Headings (\s, \s1)"
        '
        'LinkLabelppFontTitleSectionFontName
        '
        Me.LinkLabelppFontTitleSectionFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppFontTitleSectionFontName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleSectionFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppFontTitleSectionFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppFontTitleSectionFontName.Location = New System.Drawing.Point(28, 27)
        Me.LinkLabelppFontTitleSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppFontTitleSectionFontName.Name = "LinkLabelppFontTitleSectionFontName"
        Me.LinkLabelppFontTitleSectionFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinkLabelppFontTitleSectionFontName.Size = New System.Drawing.Size(213, 16)
        Me.LinkLabelppFontTitleSectionFontName.TabIndex = 153
        Me.LinkLabelppFontTitleSectionFontName.TabStop = True
        Me.LinkLabelppFontTitleSectionFontName.Text = "Font Name and Style"
        '
        'ppFontTitleSectionFontName
        '
        Me.ppFontTitleSectionFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppFontTitleSectionFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppFontTitleSectionFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSectionFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSectionFontName.Font = New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSectionFontName.FormattingEnabled = True
        Me.ppFontTitleSectionFontName.IntegralHeight = False
        Me.ppFontTitleSectionFontName.Location = New System.Drawing.Point(265, 22)
        Me.ppFontTitleSectionFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppFontTitleSectionFontName.MaxDropDownItems = 20
        Me.ppFontTitleSectionFontName.Name = "ppFontTitleSectionFontName"
        Me.ppFontTitleSectionFontName.Size = New System.Drawing.Size(491, 23)
        Me.ppFontTitleSectionFontName.TabIndex = 9
        '
        'ppSpacingTitleSectionMarginBottom
        '
        Me.ppSpacingTitleSectionMarginBottom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSectionMarginBottom.Location = New System.Drawing.Point(265, 143)
        Me.ppSpacingTitleSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSectionMarginBottom.Name = "ppSpacingTitleSectionMarginBottom"
        Me.ppSpacingTitleSectionMarginBottom.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSectionMarginBottom.TabIndex = 15
        Me.ppSpacingTitleSectionMarginBottom.WordWrap = False
        '
        'LabelppSpacingTitleSectionMarginBottom
        '
        Me.LabelppSpacingTitleSectionMarginBottom.AutoSize = True
        Me.LabelppSpacingTitleSectionMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSectionMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSectionMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSectionMarginBottom.Location = New System.Drawing.Point(28, 148)
        Me.LabelppSpacingTitleSectionMarginBottom.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSectionMarginBottom.Name = "LabelppSpacingTitleSectionMarginBottom"
        Me.LabelppSpacingTitleSectionMarginBottom.Size = New System.Drawing.Size(78, 17)
        Me.LabelppSpacingTitleSectionMarginBottom.TabIndex = 148
        Me.LabelppSpacingTitleSectionMarginBottom.TabStop = True
        Me.LabelppSpacingTitleSectionMarginBottom.Text = "Space After"
        '
        'ppSpacingTitleSectionMarginTop
        '
        Me.ppSpacingTitleSectionMarginTop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSectionMarginTop.Location = New System.Drawing.Point(265, 114)
        Me.ppSpacingTitleSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSectionMarginTop.Name = "ppSpacingTitleSectionMarginTop"
        Me.ppSpacingTitleSectionMarginTop.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSectionMarginTop.TabIndex = 14
        Me.ppSpacingTitleSectionMarginTop.WordWrap = False
        '
        'ppFontTitleSectionStyle
        '
        Me.ppFontTitleSectionStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSectionStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSectionStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSectionStyle.FormattingEnabled = True
        Me.ppFontTitleSectionStyle.Location = New System.Drawing.Point(761, 22)
        Me.ppFontTitleSectionStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSectionStyle.Name = "ppFontTitleSectionStyle"
        Me.ppFontTitleSectionStyle.Size = New System.Drawing.Size(203, 25)
        Me.ppFontTitleSectionStyle.TabIndex = 10
        '
        'ppFontTitleSectionSize
        '
        Me.ppFontTitleSectionSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSectionSize.Location = New System.Drawing.Point(121, 54)
        Me.ppFontTitleSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSectionSize.Name = "ppFontTitleSectionSize"
        Me.ppFontTitleSectionSize.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleSectionSize.TabIndex = 11
        Me.ppFontTitleSectionSize.WordWrap = False
        '
        'LabelppFontTitleSectionSize
        '
        Me.LabelppFontTitleSectionSize.AutoSize = True
        Me.LabelppFontTitleSectionSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSectionSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSectionSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSectionSize.Location = New System.Drawing.Point(28, 59)
        Me.LabelppFontTitleSectionSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSectionSize.Name = "LabelppFontTitleSectionSize"
        Me.LabelppFontTitleSectionSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleSectionSize.TabIndex = 120
        Me.LabelppFontTitleSectionSize.TabStop = True
        Me.LabelppFontTitleSectionSize.Text = "Font Size"
        '
        'ppSpacingTitleSectionInterline
        '
        Me.ppSpacingTitleSectionInterline.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingTitleSectionInterline.Location = New System.Drawing.Point(265, 86)
        Me.ppSpacingTitleSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.ppSpacingTitleSectionInterline.Name = "ppSpacingTitleSectionInterline"
        Me.ppSpacingTitleSectionInterline.Size = New System.Drawing.Size(203, 25)
        Me.ppSpacingTitleSectionInterline.TabIndex = 13
        Me.ppSpacingTitleSectionInterline.WordWrap = False
        '
        'LabelppSpacingTitleSectionMarginTop
        '
        Me.LabelppSpacingTitleSectionMarginTop.AutoSize = True
        Me.LabelppSpacingTitleSectionMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSectionMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSectionMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSectionMarginTop.Location = New System.Drawing.Point(28, 119)
        Me.LabelppSpacingTitleSectionMarginTop.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSectionMarginTop.Name = "LabelppSpacingTitleSectionMarginTop"
        Me.LabelppSpacingTitleSectionMarginTop.Size = New System.Drawing.Size(88, 17)
        Me.LabelppSpacingTitleSectionMarginTop.TabIndex = 150
        Me.LabelppSpacingTitleSectionMarginTop.TabStop = True
        Me.LabelppSpacingTitleSectionMarginTop.Text = "Space Before"
        '
        'ppAlignTitleSection
        '
        Me.ppAlignTitleSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppAlignTitleSection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppAlignTitleSection.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppAlignTitleSection.FormattingEnabled = True
        Me.ppAlignTitleSection.Location = New System.Drawing.Point(364, 53)
        Me.ppAlignTitleSection.Margin = New System.Windows.Forms.Padding(1)
        Me.ppAlignTitleSection.Name = "ppAlignTitleSection"
        Me.ppAlignTitleSection.Size = New System.Drawing.Size(105, 25)
        Me.ppAlignTitleSection.TabIndex = 12
        '
        'LabelppSpacingTitleSectionInterline
        '
        Me.LabelppSpacingTitleSectionInterline.AutoSize = True
        Me.LabelppSpacingTitleSectionInterline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingTitleSectionInterline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingTitleSectionInterline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingTitleSectionInterline.Location = New System.Drawing.Point(28, 92)
        Me.LabelppSpacingTitleSectionInterline.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppSpacingTitleSectionInterline.Name = "LabelppSpacingTitleSectionInterline"
        Me.LabelppSpacingTitleSectionInterline.Size = New System.Drawing.Size(145, 17)
        Me.LabelppSpacingTitleSectionInterline.TabIndex = 121
        Me.LabelppSpacingTitleSectionInterline.TabStop = True
        Me.LabelppSpacingTitleSectionInterline.Text = "Line Spacing (Leading)"
        '
        'LabelppAlignTitleSection
        '
        Me.LabelppAlignTitleSection.AutoSize = True
        Me.LabelppAlignTitleSection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppAlignTitleSection.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppAlignTitleSection.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppAlignTitleSection.Location = New System.Drawing.Point(265, 58)
        Me.LabelppAlignTitleSection.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppAlignTitleSection.Name = "LabelppAlignTitleSection"
        Me.LabelppAlignTitleSection.Size = New System.Drawing.Size(64, 17)
        Me.LabelppAlignTitleSection.TabIndex = 117
        Me.LabelppAlignTitleSection.TabStop = True
        Me.LabelppAlignTitleSection.Text = "Centered"
        '
        'GroupBoxSection_Headings_Reference
        '
        Me.GroupBoxSection_Headings_Reference.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxSection_Headings_Reference.Controls.Add(Me.ppFontTitleSectionReferenceStyle)
        Me.GroupBoxSection_Headings_Reference.Controls.Add(Me.ppFontTitleSectionReferenceSize)
        Me.GroupBoxSection_Headings_Reference.Controls.Add(Me.LabelppFontTitleSectionReferenceStyle)
        Me.GroupBoxSection_Headings_Reference.Controls.Add(Me.LabelppFontTitleSectionReferenceSize)
        Me.GroupBoxSection_Headings_Reference.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBoxSection_Headings_Reference.Location = New System.Drawing.Point(500, 83)
        Me.GroupBoxSection_Headings_Reference.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSection_Headings_Reference.Name = "GroupBoxSection_Headings_Reference"
        Me.GroupBoxSection_Headings_Reference.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSection_Headings_Reference.Size = New System.Drawing.Size(487, 95)
        Me.GroupBoxSection_Headings_Reference.TabIndex = 151
        Me.GroupBoxSection_Headings_Reference.TabStop = False
        Me.GroupBoxSection_Headings_Reference.Text = "Reference"
        '
        'ppFontTitleSectionReferenceStyle
        '
        Me.ppFontTitleSectionReferenceStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFontTitleSectionReferenceStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppFontTitleSectionReferenceStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSectionReferenceStyle.FormattingEnabled = True
        Me.ppFontTitleSectionReferenceStyle.Location = New System.Drawing.Point(261, 28)
        Me.ppFontTitleSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSectionReferenceStyle.Name = "ppFontTitleSectionReferenceStyle"
        Me.ppFontTitleSectionReferenceStyle.Size = New System.Drawing.Size(104, 25)
        Me.ppFontTitleSectionReferenceStyle.TabIndex = 16
        '
        'ppFontTitleSectionReferenceSize
        '
        Me.ppFontTitleSectionReferenceSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontTitleSectionReferenceSize.Location = New System.Drawing.Point(261, 59)
        Me.ppFontTitleSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.ppFontTitleSectionReferenceSize.Name = "ppFontTitleSectionReferenceSize"
        Me.ppFontTitleSectionReferenceSize.Size = New System.Drawing.Size(203, 25)
        Me.ppFontTitleSectionReferenceSize.TabIndex = 17
        Me.ppFontTitleSectionReferenceSize.WordWrap = False
        '
        'LabelppFontTitleSectionReferenceStyle
        '
        Me.LabelppFontTitleSectionReferenceStyle.AutoSize = True
        Me.LabelppFontTitleSectionReferenceStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSectionReferenceStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSectionReferenceStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSectionReferenceStyle.Location = New System.Drawing.Point(35, 30)
        Me.LabelppFontTitleSectionReferenceStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSectionReferenceStyle.Name = "LabelppFontTitleSectionReferenceStyle"
        Me.LabelppFontTitleSectionReferenceStyle.Size = New System.Drawing.Size(70, 17)
        Me.LabelppFontTitleSectionReferenceStyle.TabIndex = 100
        Me.LabelppFontTitleSectionReferenceStyle.TabStop = True
        Me.LabelppFontTitleSectionReferenceStyle.Text = "Font Style"
        '
        'LabelppFontTitleSectionReferenceSize
        '
        Me.LabelppFontTitleSectionReferenceSize.AutoSize = True
        Me.LabelppFontTitleSectionReferenceSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontTitleSectionReferenceSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontTitleSectionReferenceSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontTitleSectionReferenceSize.Location = New System.Drawing.Point(35, 60)
        Me.LabelppFontTitleSectionReferenceSize.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppFontTitleSectionReferenceSize.Name = "LabelppFontTitleSectionReferenceSize"
        Me.LabelppFontTitleSectionReferenceSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontTitleSectionReferenceSize.TabIndex = 101
        Me.LabelppFontTitleSectionReferenceSize.TabStop = True
        Me.LabelppFontTitleSectionReferenceSize.Text = "Font Size"
        '
        'ppTitleMainFontName
        '
        Me.ppTitleMainFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppTitleMainFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppTitleMainFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppTitleMainFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppTitleMainFontName.Font = New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTitleMainFontName.FormattingEnabled = True
        Me.ppTitleMainFontName.IntegralHeight = False
        Me.ppTitleMainFontName.Location = New System.Drawing.Point(189, 14)
        Me.ppTitleMainFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTitleMainFontName.MaxDropDownItems = 20
        Me.ppTitleMainFontName.Name = "ppTitleMainFontName"
        Me.ppTitleMainFontName.Size = New System.Drawing.Size(288, 23)
        Me.ppTitleMainFontName.TabIndex = 6
        '
        'TabPageFootNotes
        '
        Me.TabPageFootNotes.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageFootNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageFootNotes.Controls.Add(Me.ppNoteFrameRuleLeading)
        Me.TabPageFootNotes.Controls.Add(Me.LinkLabelppNoteFrameRuleLeading)
        Me.TabPageFootNotes.Controls.Add(Me.GroupBoxCalleeHandling)
        Me.TabPageFootNotes.Controls.Add(Me.GroupBoxMergeNotes)
        Me.TabPageFootNotes.Controls.Add(Me.ppEFnoteNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.ppXrefNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.ppFnoteNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.GroupFootnote_Frame)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppXrefNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.ppNoteRule)
        Me.TabPageFootNotes.Controls.Add(Me.labelppFnoteNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppNoteRule)
        Me.TabPageFootNotes.Controls.Add(Me.labelppEFnoteNumbering)
        Me.TabPageFootNotes.Controls.Add(Me.GroupReference_in_Footnote)
        Me.TabPageFootNotes.Controls.Add(Me.ppCrossReferenceCallerFontStyle)
        Me.TabPageFootNotes.Controls.Add(Me.ppFootnoteCallerFontStyle)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppCrossReferenceCallerFontStyle)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppFootnoteCallerFontStyle)
        Me.TabPageFootNotes.Controls.Add(Me.ppFontSizeNotes)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppSpacingInterlineNotes)
        Me.TabPageFootNotes.Controls.Add(Me.ppSpacingInterlineNotes)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppFontSizeNotes)
        Me.TabPageFootNotes.Controls.Add(Me.GroupBoxSuppress_Footnotes_or_Cross_References)
    End Sub
End Class
End Namespace
