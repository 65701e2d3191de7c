Namespace PublishingAssistant
Partial Class FrmJobSpecifications
	Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()


        '
        'ppMarginalVersesToShow
        '
        Me.ppMarginalVersesToShow.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesToShow.FormattingEnabled = True
        Me.ppMarginalVersesToShow.Location = New System.Drawing.Point(269, 129)
        Me.ppMarginalVersesToShow.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMarginalVersesToShow.Name = "ppMarginalVersesToShow"
        Me.ppMarginalVersesToShow.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesToShow.TabIndex = 18
        '
        'LinkLabelppMarginalVersesToShow
        '
        Me.LinkLabelppMarginalVersesToShow.AutoSize = True
        Me.LinkLabelppMarginalVersesToShow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesToShow.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesToShow.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesToShow.Location = New System.Drawing.Point(26, 132)
        Me.LinkLabelppMarginalVersesToShow.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesToShow.Name = "LinkLabelppMarginalVersesToShow"
        Me.LinkLabelppMarginalVersesToShow.Size = New System.Drawing.Size(186, 17)
        Me.LinkLabelppMarginalVersesToShow.TabIndex = 1010
        Me.LinkLabelppMarginalVersesToShow.TabStop = True
        Me.LinkLabelppMarginalVersesToShow.Text = "Which Verses Show in Margin"
        '
        'ppMarginalVersesTextMarker
        '
        Me.ppMarginalVersesTextMarker.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesTextMarker.Location = New System.Drawing.Point(269, 230)
        Me.ppMarginalVersesTextMarker.Margin = New System.Windows.Forms.Padding(5)
        Me.ppMarginalVersesTextMarker.Name = "ppMarginalVersesTextMarker"
        Me.ppMarginalVersesTextMarker.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesTextMarker.TabIndex = 21
        Me.ppMarginalVersesTextMarker.WordWrap = False
        '
        'LinkLabelppMarginalVersesTextMarker
        '
        Me.LinkLabelppMarginalVersesTextMarker.AutoSize = True
        Me.LinkLabelppMarginalVersesTextMarker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesTextMarker.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesTextMarker.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesTextMarker.Location = New System.Drawing.Point(25, 233)
        Me.LinkLabelppMarginalVersesTextMarker.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesTextMarker.Name = "LinkLabelppMarginalVersesTextMarker"
        Me.LinkLabelppMarginalVersesTextMarker.Size = New System.Drawing.Size(186, 17)
        Me.LinkLabelppMarginalVersesTextMarker.TabIndex = 1008
        Me.LinkLabelppMarginalVersesTextMarker.TabStop = True
        Me.LinkLabelppMarginalVersesTextMarker.Text = "Text Marker to Show in Body"
        '
        'LinkLabelppMarginalVersesHideInBody
        '
        Me.LinkLabelppMarginalVersesHideInBody.AutoSize = True
        Me.LinkLabelppMarginalVersesHideInBody.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesHideInBody.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesHideInBody.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesHideInBody.Location = New System.Drawing.Point(26, 165)
        Me.LinkLabelppMarginalVersesHideInBody.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesHideInBody.Name = "LinkLabelppMarginalVersesHideInBody"
        Me.LinkLabelppMarginalVersesHideInBody.Size = New System.Drawing.Size(151, 17)
        Me.LinkLabelppMarginalVersesHideInBody.TabIndex = 1006
        Me.LinkLabelppMarginalVersesHideInBody.TabStop = True
        Me.LinkLabelppMarginalVersesHideInBody.Text = "Hide Verses in the Body"
        '
        'ppMarginalVersesOffset
        '
        Me.ppMarginalVersesOffset.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesOffset.Location = New System.Drawing.Point(269, 95)
        Me.ppMarginalVersesOffset.Margin = New System.Windows.Forms.Padding(5)
        Me.ppMarginalVersesOffset.Name = "ppMarginalVersesOffset"
        Me.ppMarginalVersesOffset.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesOffset.TabIndex = 17
        Me.ppMarginalVersesOffset.WordWrap = False
        '
        'LinkLabelppMarginalVersesOffset
        '
        Me.LinkLabelppMarginalVersesOffset.AutoSize = True
        Me.LinkLabelppMarginalVersesOffset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesOffset.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesOffset.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesOffset.Location = New System.Drawing.Point(26, 98)
        Me.LinkLabelppMarginalVersesOffset.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesOffset.Name = "LinkLabelppMarginalVersesOffset"
        Me.LinkLabelppMarginalVersesOffset.Size = New System.Drawing.Size(171, 17)
        Me.LinkLabelppMarginalVersesOffset.TabIndex = 1004
        Me.LinkLabelppMarginalVersesOffset.TabStop = True
        Me.LinkLabelppMarginalVersesOffset.Text = "Distance from Body Frame"
        '
        'ppMarginalVersesLocation
        '
        Me.ppMarginalVersesLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMarginalVersesLocation.DropDownWidth = 300
        Me.ppMarginalVersesLocation.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesLocation.FormattingEnabled = True
        Me.ppMarginalVersesLocation.Location = New System.Drawing.Point(269, 61)
        Me.ppMarginalVersesLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMarginalVersesLocation.Name = "ppMarginalVersesLocation"
        Me.ppMarginalVersesLocation.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesLocation.TabIndex = 16
        '
        'LinkLabelppMarginalVersesLocation
        '
        Me.LinkLabelppMarginalVersesLocation.AutoSize = True
        Me.LinkLabelppMarginalVersesLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesLocation.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesLocation.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesLocation.Location = New System.Drawing.Point(25, 64)
        Me.LinkLabelppMarginalVersesLocation.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesLocation.Name = "LinkLabelppMarginalVersesLocation"
        Me.LinkLabelppMarginalVersesLocation.Size = New System.Drawing.Size(102, 17)
        Me.LinkLabelppMarginalVersesLocation.TabIndex = 1002
        Me.LinkLabelppMarginalVersesLocation.TabStop = True
        Me.LinkLabelppMarginalVersesLocation.Text = "Where to show"
        '
        'LinkLabelppMarginalVerses
        '
        Me.LinkLabelppMarginalVerses.AutoSize = True
        Me.LinkLabelppMarginalVerses.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVerses.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVerses.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVerses.Location = New System.Drawing.Point(25, 31)
        Me.LinkLabelppMarginalVerses.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVerses.Name = "LinkLabelppMarginalVerses"
        Me.LinkLabelppMarginalVerses.Size = New System.Drawing.Size(199, 17)
        Me.LinkLabelppMarginalVerses.TabIndex = 1000
        Me.LinkLabelppMarginalVerses.TabStop = True
        Me.LinkLabelppMarginalVerses.Text = "Show Verse Number's in Margin"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmdPODAdjust)
        Me.GroupBox6.Controls.Add(Me.ppPOD)
        Me.GroupBox6.Controls.Add(Me.LabelppPOD)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(15, 511)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(481, 103)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Print on Demand"
        '
        'cmdPODAdjust
        '
        Me.cmdPODAdjust.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPODAdjust.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPODAdjust.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPODAdjust.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPODAdjust.Location = New System.Drawing.Point(275, 60)
        Me.cmdPODAdjust.Name = "cmdPODAdjust"
        Me.cmdPODAdjust.Size = New System.Drawing.Size(190, 30)
        Me.cmdPODAdjust.TabIndex = 14
        Me.cmdPODAdjust.Text = "Adjust job for POD..."
        Me.cmdPODAdjust.UseVisualStyleBackColor = True
        '
        'ppPOD
        '
        Me.ppPOD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPOD.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPOD.FormattingEnabled = True
        Me.ppPOD.Location = New System.Drawing.Point(276, 28)
        Me.ppPOD.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppPOD.Name = "ppPOD"
        Me.ppPOD.Size = New System.Drawing.Size(105, 25)
        Me.ppPOD.TabIndex = 13
        '
        'LabelppPOD
        '
        Me.LabelppPOD.AutoSize = True
        Me.LabelppPOD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPOD.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPOD.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPOD.Location = New System.Drawing.Point(15, 31)
        Me.LabelppPOD.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppPOD.Name = "LabelppPOD"
        Me.LabelppPOD.Size = New System.Drawing.Size(145, 17)
        Me.LabelppPOD.TabIndex = 1000
        Me.LabelppPOD.TabStop = True
        Me.LabelppPOD.Text = "Print on Demand Job?"
        '
        'GroupBoxGlossary
        '
        Me.GroupBoxGlossary.Controls.Add(Me.ppGlossaryCaller)
        Me.GroupBoxGlossary.Controls.Add(Me.ppGlossaryCallerFontStyle)
        Me.GroupBoxGlossary.Controls.Add(Me.LabelppGlossaryCallerFontStyle)
        Me.GroupBoxGlossary.Controls.Add(Me.LabelppGlossaryCaller)
        Me.GroupBoxGlossary.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxGlossary.Location = New System.Drawing.Point(15, 393)
        Me.GroupBoxGlossary.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxGlossary.Name = "GroupBoxGlossary"
        Me.GroupBoxGlossary.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxGlossary.Size = New System.Drawing.Size(481, 104)
        Me.GroupBoxGlossary.TabIndex = 9
        Me.GroupBoxGlossary.TabStop = False
        Me.GroupBoxGlossary.Text = "Glossary"
        '
        'ppGlossaryCaller
        '
        Me.ppGlossaryCaller.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppGlossaryCaller.Location = New System.Drawing.Point(277, 58)
        Me.ppGlossaryCaller.Margin = New System.Windows.Forms.Padding(5)
        Me.ppGlossaryCaller.Name = "ppGlossaryCaller"
        Me.ppGlossaryCaller.Size = New System.Drawing.Size(187, 25)
        Me.ppGlossaryCaller.TabIndex = 12
        Me.ppGlossaryCaller.WordWrap = False
        '
        'ppGlossaryCallerFontStyle
        '
        Me.ppGlossaryCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppGlossaryCallerFontStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppGlossaryCallerFontStyle.FormattingEnabled = True
        Me.ppGlossaryCallerFontStyle.Location = New System.Drawing.Point(277, 26)
        Me.ppGlossaryCallerFontStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppGlossaryCallerFontStyle.Name = "ppGlossaryCallerFontStyle"
        Me.ppGlossaryCallerFontStyle.Size = New System.Drawing.Size(187, 25)
        Me.ppGlossaryCallerFontStyle.TabIndex = 11
        '
        'LabelppGlossaryCallerFontStyle
        '
        Me.LabelppGlossaryCallerFontStyle.AutoSize = True
        Me.LabelppGlossaryCallerFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppGlossaryCallerFontStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppGlossaryCallerFontStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppGlossaryCallerFontStyle.Location = New System.Drawing.Point(15, 30)
        Me.LabelppGlossaryCallerFontStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppGlossaryCallerFontStyle.Name = "LabelppGlossaryCallerFontStyle"
        Me.LabelppGlossaryCallerFontStyle.Size = New System.Drawing.Size(161, 17)
        Me.LabelppGlossaryCallerFontStyle.TabIndex = 185
        Me.LabelppGlossaryCallerFontStyle.TabStop = True
        Me.LabelppGlossaryCallerFontStyle.Text = "Glossary Caller Font Style"
        '
        'LabelppGlossaryCaller
        '
        Me.LabelppGlossaryCaller.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppGlossaryCaller.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppGlossaryCaller.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppGlossaryCaller.Location = New System.Drawing.Point(15, 62)
        Me.LabelppGlossaryCaller.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppGlossaryCaller.Name = "LabelppGlossaryCaller"
        Me.LabelppGlossaryCaller.Size = New System.Drawing.Size(216, 16)
        Me.LabelppGlossaryCaller.TabIndex = 184
        Me.LabelppGlossaryCaller.TabStop = True
        Me.LabelppGlossaryCaller.Text = "Glossary Caller"
        '
        'GroupBoxFigs
        '
        Me.GroupBoxFigs.Controls.Add(Me.ppImageToCaptionSpace)
        Me.GroupBoxFigs.Controls.Add(Me.LinkLabelppImageToCaptionSpace)
        Me.GroupBoxFigs.Controls.Add(Me.ppShowFigReference)
        Me.GroupBoxFigs.Controls.Add(Me.LinkLabelShowFigsReference)
        Me.GroupBoxFigs.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxFigs.Location = New System.Drawing.Point(15, 162)
        Me.GroupBoxFigs.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxFigs.Name = "GroupBoxFigs"
        Me.GroupBoxFigs.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxFigs.Size = New System.Drawing.Size(981, 68)
        Me.GroupBoxFigs.TabIndex = 8
        Me.GroupBoxFigs.TabStop = False
        Me.GroupBoxFigs.Text = "Illustrations"
        '
        'ppImageToCaptionSpace
        '
        Me.ppImageToCaptionSpace.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppImageToCaptionSpace.Location = New System.Drawing.Point(769, 27)
        Me.ppImageToCaptionSpace.Margin = New System.Windows.Forms.Padding(5)
        Me.ppImageToCaptionSpace.Name = "ppImageToCaptionSpace"
        Me.ppImageToCaptionSpace.Size = New System.Drawing.Size(187, 25)
        Me.ppImageToCaptionSpace.TabIndex = 1005
        Me.ppImageToCaptionSpace.WordWrap = False
        '
        'LinkLabelppImageToCaptionSpace
        '
        Me.LinkLabelppImageToCaptionSpace.AutoSize = True
        Me.LinkLabelppImageToCaptionSpace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppImageToCaptionSpace.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppImageToCaptionSpace.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppImageToCaptionSpace.Location = New System.Drawing.Point(526, 30)
        Me.LinkLabelppImageToCaptionSpace.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppImageToCaptionSpace.Name = "LinkLabelppImageToCaptionSpace"
        Me.LinkLabelppImageToCaptionSpace.Size = New System.Drawing.Size(221, 17)
        Me.LinkLabelppImageToCaptionSpace.TabIndex = 1006
        Me.LinkLabelppImageToCaptionSpace.TabStop = True
        Me.LinkLabelppImageToCaptionSpace.Text = "Space between Image and Caption"
        '
        'ppShowFigReference
        '
        Me.ppShowFigReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppShowFigReference.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppShowFigReference.FormattingEnabled = True
        Me.ppShowFigReference.Location = New System.Drawing.Point(277, 26)
        Me.ppShowFigReference.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppShowFigReference.Name = "ppShowFigReference"
        Me.ppShowFigReference.Size = New System.Drawing.Size(104, 25)
        Me.ppShowFigReference.TabIndex = 10
        '
        'LinkLabelShowFigsReference
        '
        Me.LinkLabelShowFigsReference.AutoSize = True
        Me.LinkLabelShowFigsReference.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelShowFigsReference.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelShowFigsReference.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelShowFigsReference.Location = New System.Drawing.Point(15, 30)
        Me.LinkLabelShowFigsReference.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelShowFigsReference.Name = "LinkLabelShowFigsReference"
        Me.LinkLabelShowFigsReference.Size = New System.Drawing.Size(161, 17)
        Me.LinkLabelShowFigsReference.TabIndex = 999
        Me.LinkLabelShowFigsReference.TabStop = True
        Me.LinkLabelShowFigsReference.Text = "Show the Fig's Reference"
        '
        'GroupBoxTables
        '
        Me.GroupBoxTables.Controls.Add(Me.ppTableSpaceBefore)
        Me.GroupBoxTables.Controls.Add(Me.LabelppTableSpaceAfter)
        Me.GroupBoxTables.Controls.Add(Me.ppTableSpaceAfter)
        Me.GroupBoxTables.Controls.Add(Me.ppHeaderLabelsFontStyle)
        Me.GroupBoxTables.Controls.Add(Me.LabelppTableSpaceBefore)
        Me.GroupBoxTables.Controls.Add(Me.LabelppHeaderLabelsFontStyle)
        Me.GroupBoxTables.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxTables.Location = New System.Drawing.Point(15, 244)
        Me.GroupBoxTables.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTables.Name = "GroupBoxTables"
        Me.GroupBoxTables.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTables.Size = New System.Drawing.Size(481, 136)
        Me.GroupBoxTables.TabIndex = 7
        Me.GroupBoxTables.TabStop = False
        Me.GroupBoxTables.Text = "Tables"
        '
        'ppTableSpaceBefore
        '
        Me.ppTableSpaceBefore.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTableSpaceBefore.Location = New System.Drawing.Point(277, 59)
        Me.ppTableSpaceBefore.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTableSpaceBefore.Name = "ppTableSpaceBefore"
        Me.ppTableSpaceBefore.Size = New System.Drawing.Size(187, 25)
        Me.ppTableSpaceBefore.TabIndex = 8
        Me.ppTableSpaceBefore.WordWrap = False
        '
        'LabelppTableSpaceAfter
        '
        Me.LabelppTableSpaceAfter.AutoSize = True
        Me.LabelppTableSpaceAfter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTableSpaceAfter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppTableSpaceAfter.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppTableSpaceAfter.Location = New System.Drawing.Point(15, 96)
        Me.LabelppTableSpaceAfter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppTableSpaceAfter.Name = "LabelppTableSpaceAfter"
        Me.LabelppTableSpaceAfter.Size = New System.Drawing.Size(120, 17)
        Me.LabelppTableSpaceAfter.TabIndex = 999
        Me.LabelppTableSpaceAfter.TabStop = True
        Me.LabelppTableSpaceAfter.Text = "Space After Tables"
        '
        'ppTableSpaceAfter
        '
        Me.ppTableSpaceAfter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTableSpaceAfter.Location = New System.Drawing.Point(278, 93)
        Me.ppTableSpaceAfter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppTableSpaceAfter.Name = "ppTableSpaceAfter"
        Me.ppTableSpaceAfter.Size = New System.Drawing.Size(187, 25)
        Me.ppTableSpaceAfter.TabIndex = 9
        Me.ppTableSpaceAfter.WordWrap = False
        '
        'ppHeaderLabelsFontStyle
        '
        Me.ppHeaderLabelsFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHeaderLabelsFontStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderLabelsFontStyle.FormattingEnabled = True
        Me.ppHeaderLabelsFontStyle.Location = New System.Drawing.Point(277, 26)
        Me.ppHeaderLabelsFontStyle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppHeaderLabelsFontStyle.Name = "ppHeaderLabelsFontStyle"
        Me.ppHeaderLabelsFontStyle.Size = New System.Drawing.Size(104, 25)
        Me.ppHeaderLabelsFontStyle.TabIndex = 7
        '
        'LabelppTableSpaceBefore
        '
        Me.LabelppTableSpaceBefore.AutoSize = True
        Me.LabelppTableSpaceBefore.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTableSpaceBefore.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppTableSpaceBefore.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppTableSpaceBefore.Location = New System.Drawing.Point(15, 62)
        Me.LabelppTableSpaceBefore.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppTableSpaceBefore.Name = "LabelppTableSpaceBefore"
        Me.LabelppTableSpaceBefore.Size = New System.Drawing.Size(130, 17)
        Me.LabelppTableSpaceBefore.TabIndex = 999
        Me.LabelppTableSpaceBefore.TabStop = True
        Me.LabelppTableSpaceBefore.Text = "Space Before Tables"
        '
        'LabelppHeaderLabelsFontStyle
        '
        Me.LabelppHeaderLabelsFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHeaderLabelsFontStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHeaderLabelsFontStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHeaderLabelsFontStyle.Location = New System.Drawing.Point(15, 30)
        Me.LabelppHeaderLabelsFontStyle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppHeaderLabelsFontStyle.Name = "LabelppHeaderLabelsFontStyle"
        Me.LabelppHeaderLabelsFontStyle.Size = New System.Drawing.Size(236, 25)
        Me.LabelppHeaderLabelsFontStyle.TabIndex = 999
        Me.LabelppHeaderLabelsFontStyle.TabStop = True
        Me.LabelppHeaderLabelsFontStyle.Text = "Table Headers Font Style"
        '
        'GroupBoxTypeface_Names
        '
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppBoldItalicFontName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppBoldFontName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppItalicFontName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppBoldItalicFaceName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.LabelppBoldItalicFontName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppBoldFaceName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.LabelppBoldFontName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.ppItalicFaceName)
        Me.GroupBoxTypeface_Names.Controls.Add(Me.LabelppItalicFontName)
        Me.GroupBoxTypeface_Names.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxTypeface_Names.Location = New System.Drawing.Point(15, 20)
        Me.GroupBoxTypeface_Names.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTypeface_Names.Name = "GroupBoxTypeface_Names"
        Me.GroupBoxTypeface_Names.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxTypeface_Names.Size = New System.Drawing.Size(981, 132)
        Me.GroupBoxTypeface_Names.TabIndex = 6
        Me.GroupBoxTypeface_Names.TabStop = False
        Me.GroupBoxTypeface_Names.Text = "Typeface Names"
        '
        'ppBoldItalicFontName
        '
        Me.ppBoldItalicFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppBoldItalicFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppBoldItalicFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppBoldItalicFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppBoldItalicFontName.FormattingEnabled = True
        Me.ppBoldItalicFontName.IntegralHeight = False
        Me.ppBoldItalicFontName.Location = New System.Drawing.Point(276, 89)
        Me.ppBoldItalicFontName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppBoldItalicFontName.MaxDropDownItems = 20
        Me.ppBoldItalicFontName.Name = "ppBoldItalicFontName"
        Me.ppBoldItalicFontName.Size = New System.Drawing.Size(452, 26)
        Me.ppBoldItalicFontName.TabIndex = 5
        '
        'ppBoldFontName
        '
        Me.ppBoldFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppBoldFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppBoldFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppBoldFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppBoldFontName.FormattingEnabled = True
        Me.ppBoldFontName.IntegralHeight = False
        Me.ppBoldFontName.Location = New System.Drawing.Point(276, 58)
        Me.ppBoldFontName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppBoldFontName.MaxDropDownItems = 20
        Me.ppBoldFontName.Name = "ppBoldFontName"
        Me.ppBoldFontName.Size = New System.Drawing.Size(452, 26)
        Me.ppBoldFontName.TabIndex = 3
        '
        'ppItalicFontName
        '
        Me.ppItalicFontName.BackColor = System.Drawing.SystemColors.Window
        Me.ppItalicFontName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ppItalicFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppItalicFontName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppItalicFontName.FormattingEnabled = True
        Me.ppItalicFontName.IntegralHeight = False
        Me.ppItalicFontName.Location = New System.Drawing.Point(277, 25)
        Me.ppItalicFontName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppItalicFontName.MaxDropDownItems = 20
        Me.ppItalicFontName.Name = "ppItalicFontName"
        Me.ppItalicFontName.Size = New System.Drawing.Size(452, 26)
        Me.ppItalicFontName.TabIndex = 1
        '
        'ppBoldItalicFaceName
        '
        Me.ppBoldItalicFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppBoldItalicFaceName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppBoldItalicFaceName.FormattingEnabled = True
        Me.ppBoldItalicFaceName.Location = New System.Drawing.Point(737, 89)
        Me.ppBoldItalicFaceName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppBoldItalicFaceName.Name = "ppBoldItalicFaceName"
        Me.ppBoldItalicFaceName.Size = New System.Drawing.Size(231, 25)
        Me.ppBoldItalicFaceName.TabIndex = 6
        '
        'LabelppBoldItalicFontName
        '
        Me.LabelppBoldItalicFontName.AutoSize = True
        Me.LabelppBoldItalicFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppBoldItalicFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppBoldItalicFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppBoldItalicFontName.Location = New System.Drawing.Point(15, 94)
        Me.LabelppBoldItalicFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppBoldItalicFontName.Name = "LabelppBoldItalicFontName"
        Me.LabelppBoldItalicFontName.Size = New System.Drawing.Size(65, 17)
        Me.LabelppBoldItalicFontName.TabIndex = 999
        Me.LabelppBoldItalicFontName.TabStop = True
        Me.LabelppBoldItalicFontName.Text = "Bold Italic"
        '
        'ppBoldFaceName
        '
        Me.ppBoldFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppBoldFaceName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppBoldFaceName.FormattingEnabled = True
        Me.ppBoldFaceName.Location = New System.Drawing.Point(737, 57)
        Me.ppBoldFaceName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppBoldFaceName.Name = "ppBoldFaceName"
        Me.ppBoldFaceName.Size = New System.Drawing.Size(231, 25)
        Me.ppBoldFaceName.TabIndex = 4
        '
        'LabelppBoldFontName
        '
        Me.LabelppBoldFontName.AutoSize = True
        Me.LabelppBoldFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppBoldFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppBoldFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppBoldFontName.Location = New System.Drawing.Point(15, 62)
        Me.LabelppBoldFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppBoldFontName.Name = "LabelppBoldFontName"
        Me.LabelppBoldFontName.Size = New System.Drawing.Size(34, 17)
        Me.LabelppBoldFontName.TabIndex = 999
        Me.LabelppBoldFontName.TabStop = True
        Me.LabelppBoldFontName.Text = "Bold"
        '
        'ppItalicFaceName
        '
        Me.ppItalicFaceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppItalicFaceName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppItalicFaceName.FormattingEnabled = True
        Me.ppItalicFaceName.Location = New System.Drawing.Point(737, 25)
        Me.ppItalicFaceName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppItalicFaceName.Name = "ppItalicFaceName"
        Me.ppItalicFaceName.Size = New System.Drawing.Size(231, 25)
        Me.ppItalicFaceName.TabIndex = 2
        '
        'LabelppItalicFontName
        '
        Me.LabelppItalicFontName.AutoSize = True
        Me.LabelppItalicFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppItalicFontName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppItalicFontName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppItalicFontName.Location = New System.Drawing.Point(15, 31)
        Me.LabelppItalicFontName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppItalicFontName.Name = "LabelppItalicFontName"
        Me.LabelppItalicFontName.Size = New System.Drawing.Size(35, 17)
        Me.LabelppItalicFontName.TabIndex = 999
        Me.LabelppItalicFontName.TabStop = True
        Me.LabelppItalicFontName.Text = "Italic"
        '
        'TabPageLayout
        '
        Me.TabPageLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageLayout.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageLayout.Controls.Add(Me.GroupBoxCJK)
        Me.TabPageLayout.Controls.Add(Me.GroupBoxConcordance_Builder_Names_Index_Builder)
        Me.TabPageLayout.Controls.Add(Me.GroupBoxDiglot)
        Me.TabPageLayout.Controls.Add(Me.GroupBoxInDesign_Middle_East)
        Me.TabPageLayout.Controls.Add(Me.ppOMA)
        Me.TabPageLayout.Controls.Add(Me.ppNRComposer)
        Me.TabPageLayout.Controls.Add(Me.LabelppOMA)
        Me.TabPageLayout.Controls.Add(Me.LabelppNRComposer)
        Me.TabPageLayout.Location = New System.Drawing.Point(4, 26)
        Me.TabPageLayout.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageLayout.Name = "TabPageLayout"
        Me.TabPageLayout.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageLayout.TabIndex = 6
        Me.TabPageLayout.Text = "Layout"
        '
        'GroupBoxCJK
        '
        Me.GroupBoxCJK.Controls.Add(Me.ppChineseJapaneseLayout)
        Me.GroupBoxCJK.Controls.Add(Me.LabelppChineseJapaneseLayout)
        Me.GroupBoxCJK.Controls.Add(Me.ppCJKNoteStyle)
        Me.GroupBoxCJK.Controls.Add(Me.LabelppCJKNoteStyle)
        Me.GroupBoxCJK.Controls.Add(Me.LabelppHorizontalScaling)
        Me.GroupBoxCJK.Controls.Add(Me.ppHorizontalScaling)
        Me.GroupBoxCJK.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxCJK.Location = New System.Drawing.Point(9, 212)
        Me.GroupBoxCJK.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxCJK.Name = "GroupBoxCJK"
        Me.GroupBoxCJK.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxCJK.Size = New System.Drawing.Size(987, 94)
        Me.GroupBoxCJK.TabIndex = 9
        Me.GroupBoxCJK.TabStop = False
        Me.GroupBoxCJK.Text = "CJK"
        Me.ToolTip1.SetToolTip(Me.GroupBoxCJK, "Enabled only when InDesign CJK is selected from the InDesign Version menus at the" &
        " top of this form.")
        '
        'ppChineseJapaneseLayout
        '
        Me.ppChineseJapaneseLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppChineseJapaneseLayout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppChineseJapaneseLayout.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppChineseJapaneseLayout.FormattingEnabled = True
        Me.ppChineseJapaneseLayout.Location = New System.Drawing.Point(267, 25)
        Me.ppChineseJapaneseLayout.Margin = New System.Windows.Forms.Padding(1)
        Me.ppChineseJapaneseLayout.Name = "ppChineseJapaneseLayout"
        Me.ppChineseJapaneseLayout.Size = New System.Drawing.Size(204, 25)
        Me.ppChineseJapaneseLayout.TabIndex = 9
        '
        'LabelppChineseJapaneseLayout
        '
        Me.LabelppChineseJapaneseLayout.AutoSize = True
        Me.LabelppChineseJapaneseLayout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppChineseJapaneseLayout.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppChineseJapaneseLayout.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppChineseJapaneseLayout.Location = New System.Drawing.Point(28, 30)
        Me.LabelppChineseJapaneseLayout.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppChineseJapaneseLayout.Name = "LabelppChineseJapaneseLayout"
        Me.LabelppChineseJapaneseLayout.Size = New System.Drawing.Size(78, 17)
        Me.LabelppChineseJapaneseLayout.TabIndex = 114
        Me.LabelppChineseJapaneseLayout.TabStop = True
        Me.LabelppChineseJapaneseLayout.Text = "CJK Layout"
        '
        'ppCJKNoteStyle
        '
        Me.ppCJKNoteStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppCJKNoteStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppCJKNoteStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppCJKNoteStyle.FormattingEnabled = True
        Me.ppCJKNoteStyle.Location = New System.Drawing.Point(764, 25)
        Me.ppCJKNoteStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.ppCJKNoteStyle.Name = "ppCJKNoteStyle"
        Me.ppCJKNoteStyle.Size = New System.Drawing.Size(204, 25)
        Me.ppCJKNoteStyle.TabIndex = 11
        '
        'LabelppCJKNoteStyle
        '
        Me.LabelppCJKNoteStyle.AutoSize = True
        Me.LabelppCJKNoteStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppCJKNoteStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppCJKNoteStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppCJKNoteStyle.Location = New System.Drawing.Point(525, 30)
        Me.LabelppCJKNoteStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppCJKNoteStyle.Name = "LabelppCJKNoteStyle"
        Me.LabelppCJKNoteStyle.Size = New System.Drawing.Size(98, 17)
        Me.LabelppCJKNoteStyle.TabIndex = 112
        Me.LabelppCJKNoteStyle.TabStop = True
        Me.LabelppCJKNoteStyle.Text = "Footnote Style"
        '
        'LabelppHorizontalScaling
        '
        Me.LabelppHorizontalScaling.AutoSize = True
        Me.LabelppHorizontalScaling.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHorizontalScaling.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHorizontalScaling.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHorizontalScaling.Location = New System.Drawing.Point(28, 60)
        Me.LabelppHorizontalScaling.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppHorizontalScaling.Name = "LabelppHorizontalScaling"
        Me.LabelppHorizontalScaling.Size = New System.Drawing.Size(114, 17)
        Me.LabelppHorizontalScaling.TabIndex = 111
        Me.LabelppHorizontalScaling.TabStop = True
        Me.LabelppHorizontalScaling.Text = "Horizontal Scaling"
        '
        'ppHorizontalScaling
        '
        Me.ppHorizontalScaling.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHorizontalScaling.Location = New System.Drawing.Point(265, 55)
        Me.ppHorizontalScaling.Margin = New System.Windows.Forms.Padding(1)
        Me.ppHorizontalScaling.Name = "ppHorizontalScaling"
        Me.ppHorizontalScaling.Size = New System.Drawing.Size(204, 25)
        Me.ppHorizontalScaling.TabIndex = 10
        Me.ppHorizontalScaling.WordWrap = False
        '
        'GroupBoxConcordance_Builder_Names_Index_Builder
        '
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.ppConcNumberOfColumns)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelppConcNumberOfColumns)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.ppConcContinuationCharLoc)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.ppConcContinueKeyword)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.ppConcordance)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelppConcContinuationChar)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelppConcContinuationCharLoc)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.ppConcContinuationChar)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelppConcContinueKeyword)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelppConcordance)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Controls.Add(Me.LabelConcColWidth)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Location = New System.Drawing.Point(9, 501)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Name = "GroupBoxConcordance_Builder_Names_Index_Builder"
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Size = New System.Drawing.Size(987, 129)
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.TabIndex = 21
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.TabStop = False
        Me.GroupBoxConcordance_Builder_Names_Index_Builder.Text = "Concordance Builder / Names Index Builder"
        '
        'ppConcNumberOfColumns
        '
        Me.ppConcNumberOfColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppConcNumberOfColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppConcNumberOfColumns.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppConcNumberOfColumns.FormattingEnabled = True
        Me.ppConcNumberOfColumns.Location = New System.Drawing.Point(763, 30)
        Me.ppConcNumberOfColumns.Margin = New System.Windows.Forms.Padding(1)
        Me.ppConcNumberOfColumns.Name = "ppConcNumberOfColumns"
        Me.ppConcNumberOfColumns.Size = New System.Drawing.Size(104, 25)
        Me.ppConcNumberOfColumns.TabIndex = 25
        '
        'LabelppConcNumberOfColumns
        '
        Me.LabelppConcNumberOfColumns.AutoSize = True
        Me.LabelppConcNumberOfColumns.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppConcNumberOfColumns.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppConcNumberOfColumns.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppConcNumberOfColumns.Location = New System.Drawing.Point(525, 32)
        Me.LabelppConcNumberOfColumns.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppConcNumberOfColumns.Name = "LabelppConcNumberOfColumns"
        Me.LabelppConcNumberOfColumns.Size = New System.Drawing.Size(232, 17)
        Me.LabelppConcNumberOfColumns.TabIndex = 154
        Me.LabelppConcNumberOfColumns.TabStop = True
        Me.LabelppConcNumberOfColumns.Text = "Concordance/Names Index Columns"
        '
        'ppConcContinuationCharLoc
        '
        Me.ppConcContinuationCharLoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppConcContinuationCharLoc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppConcContinuationCharLoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppConcContinuationCharLoc.FormattingEnabled = True
        Me.ppConcContinuationCharLoc.Location = New System.Drawing.Point(268, 86)
        Me.ppConcContinuationCharLoc.Margin = New System.Windows.Forms.Padding(1)
        Me.ppConcContinuationCharLoc.Name = "ppConcContinuationCharLoc"
        Me.ppConcContinuationCharLoc.Size = New System.Drawing.Size(104, 25)
        Me.ppConcContinuationCharLoc.TabIndex = 24
        '
        'ppConcContinueKeyword
        '
        Me.ppConcContinueKeyword.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppConcContinueKeyword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppConcContinueKeyword.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppConcContinueKeyword.FormattingEnabled = True
        Me.ppConcContinueKeyword.Location = New System.Drawing.Point(268, 58)
        Me.ppConcContinueKeyword.Margin = New System.Windows.Forms.Padding(1)
        Me.ppConcContinueKeyword.Name = "ppConcContinueKeyword"
        Me.ppConcContinueKeyword.Size = New System.Drawing.Size(203, 25)
        Me.ppConcContinueKeyword.TabIndex = 23
        '
        'ppConcordance
        '
        Me.ppConcordance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppConcordance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppConcordance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppConcordance.FormattingEnabled = True
        Me.ppConcordance.Location = New System.Drawing.Point(268, 30)
        Me.ppConcordance.Margin = New System.Windows.Forms.Padding(1)
        Me.ppConcordance.Name = "ppConcordance"
        Me.ppConcordance.Size = New System.Drawing.Size(104, 25)
        Me.ppConcordance.TabIndex = 22
        '
        'LabelConcColWidth
        '
        Me.LabelConcColWidth.AutoSize = True
        Me.LabelConcColWidth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelConcColWidth.Location = New System.Drawing.Point(525, 90)
        Me.LabelConcColWidth.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelConcColWidth.Name = "LabelConcColWidth"
        Me.LabelConcColWidth.Size = New System.Drawing.Size(197, 17)
        Me.LabelConcColWidth.TabIndex = 152
        Me.LabelConcColWidth.TabStop = True
        Me.LabelConcColWidth.Text = "Column Width: "
        '
        'LabelppConcContinuationChar
        '
        Me.LabelppConcContinuationChar.AutoSize = True
        Me.LabelppConcContinuationChar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppConcContinuationChar.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppConcContinuationChar.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppConcContinuationChar.Location = New System.Drawing.Point(525, 62)
        Me.LabelppConcContinuationChar.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppConcContinuationChar.Name = "LabelppConcContinuationChar"
        Me.LabelppConcContinuationChar.Size = New System.Drawing.Size(197, 17)
        Me.LabelppConcContinuationChar.TabIndex = 152
        Me.LabelppConcContinuationChar.TabStop = True
        Me.LabelppConcContinuationChar.Text = "Heading Continuation Indicator"
        '
        'LabelppConcContinuationCharLoc
        '
        Me.LabelppConcContinuationCharLoc.AutoSize = True
        Me.LabelppConcContinuationCharLoc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppConcContinuationCharLoc.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppConcContinuationCharLoc.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppConcContinuationCharLoc.Location = New System.Drawing.Point(28, 90)
        Me.LabelppConcContinuationCharLoc.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppConcContinuationCharLoc.Name = "LabelppConcContinuationCharLoc"
        Me.LabelppConcContinuationCharLoc.Size = New System.Drawing.Size(209, 17)
        Me.LabelppConcContinuationCharLoc.TabIndex = 151
        Me.LabelppConcContinuationCharLoc.TabStop = True
        Me.LabelppConcContinuationCharLoc.Text = "Heading Cont. Indicator Location"
        '
        'ppConcContinuationChar
        '
        Me.ppConcContinuationChar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppConcContinuationChar.Location = New System.Drawing.Point(763, 58)
        Me.ppConcContinuationChar.Margin = New System.Windows.Forms.Padding(1)
        Me.ppConcContinuationChar.Name = "ppConcContinuationChar"
        Me.ppConcContinuationChar.Size = New System.Drawing.Size(204, 25)
        Me.ppConcContinuationChar.TabIndex = 26
        Me.ppConcContinuationChar.WordWrap = False
        '
        'LabelppConcContinueKeyword
        '
        Me.LabelppConcContinueKeyword.AutoSize = True
        Me.LabelppConcContinueKeyword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppConcContinueKeyword.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppConcContinueKeyword.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppConcContinueKeyword.Location = New System.Drawing.Point(28, 60)
        Me.LabelppConcContinueKeyword.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppConcContinueKeyword.Name = "LabelppConcContinueKeyword"
        Me.LabelppConcContinueKeyword.Size = New System.Drawing.Size(190, 17)
        Me.LabelppConcContinueKeyword.TabIndex = 149
        Me.LabelppConcContinueKeyword.TabStop = True
        Me.LabelppConcContinueKeyword.Text = "Continue Heading at Col Top?"
        '
        'LabelppConcordance
        '
        Me.LabelppConcordance.AutoSize = True
        Me.LabelppConcordance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppConcordance.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppConcordance.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppConcordance.Location = New System.Drawing.Point(29, 32)
        Me.LabelppConcordance.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppConcordance.Name = "LabelppConcordance"
        Me.LabelppConcordance.Size = New System.Drawing.Size(212, 17)
        Me.LabelppConcordance.TabIndex = 148
        Me.LabelppConcordance.TabStop = True
        Me.LabelppConcordance.Text = "Publishing a Concordance/Index?"
        '
        'GroupBoxDiglot
        '
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotRespectVersification)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotRespectVersification)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglot)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotSecondaryProject)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotSecondaryProjectJob)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotSecondaryProjectJob)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotFnFrameAtBottom)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotColumnLayout)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotColumnLayout)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotRunningHeaderSource)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotAlignmentOptions)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotFnFrameAtBottom)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotSecondaryProjectColWidth)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotSecondaryProjectColWidth)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotSecondaryProject)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglot)
        Me.GroupBoxDiglot.Controls.Add(Me.ppDiglotPgNumSource)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotPgNumSource)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotRunningHeaderSource)
        Me.GroupBoxDiglot.Controls.Add(Me.LabelppDiglotAlignmentOptions)
        Me.GroupBoxDiglot.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxDiglot.Location = New System.Drawing.Point(9, 314)
        Me.GroupBoxDiglot.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxDiglot.Name = "GroupBoxDiglot"
        Me.GroupBoxDiglot.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxDiglot.Size = New System.Drawing.Size(987, 182)
        Me.GroupBoxDiglot.TabIndex = 12
        Me.GroupBoxDiglot.TabStop = False
        Me.GroupBoxDiglot.Text = "Diglot"
        '
        'ppDiglotRespectVersification
        '
        Me.ppDiglotRespectVersification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotRespectVersification.DropDownWidth = 250
        Me.ppDiglotRespectVersification.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotRespectVersification.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotRespectVersification.FormattingEnabled = True
        Me.ppDiglotRespectVersification.Location = New System.Drawing.Point(765, 30)
        Me.ppDiglotRespectVersification.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotRespectVersification.Name = "ppDiglotRespectVersification"
        Me.ppDiglotRespectVersification.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotRespectVersification.TabIndex = 17
        '
        'LabelppDiglotRespectVersification
        '
        Me.LabelppDiglotRespectVersification.AutoSize = True
        Me.LabelppDiglotRespectVersification.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotRespectVersification.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppDiglotRespectVersification.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppDiglotRespectVersification.Location = New System.Drawing.Point(525, 32)
        Me.LabelppDiglotRespectVersification.Margin = New System.Windows.Forms.Padding(1)
        Me.LabelppDiglotRespectVersification.Name = "LabelppDiglotRespectVersification"
        Me.LabelppDiglotRespectVersification.Size = New System.Drawing.Size(191, 17)
        Me.LabelppDiglotRespectVersification.TabIndex = 150
        Me.LabelppDiglotRespectVersification.TabStop = True
        Me.LabelppDiglotRespectVersification.Text = "Align Verses Using Versification"
        '
        'ppDiglot
        '
        Me.ppDiglot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglot.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglot.FormattingEnabled = True
        Me.ppDiglot.Location = New System.Drawing.Point(267, 25)
        Me.ppDiglot.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglot.Name = "ppDiglot"
        Me.ppDiglot.Size = New System.Drawing.Size(104, 25)
        Me.ppDiglot.TabIndex = 12
        '
        'ppDiglotSecondaryProject
        '
        Me.ppDiglotSecondaryProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotSecondaryProject.DropDownWidth = 400
        Me.ppDiglotSecondaryProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotSecondaryProject.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotSecondaryProject.FormattingEnabled = True
        Me.ppDiglotSecondaryProject.Location = New System.Drawing.Point(267, 54)
        Me.ppDiglotSecondaryProject.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotSecondaryProject.Name = "ppDiglotSecondaryProject"
        Me.ppDiglotSecondaryProject.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotSecondaryProject.TabIndex = 13
        '
        'ppDiglotSecondaryProjectJob
        '
        Me.ppDiglotSecondaryProjectJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDiglotSecondaryProjectJob.DropDownWidth = 400
        Me.ppDiglotSecondaryProjectJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ppDiglotSecondaryProjectJob.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppDiglotSecondaryProjectJob.FormattingEnabled = True
        Me.ppDiglotSecondaryProjectJob.Location = New System.Drawing.Point(765, 58)
        Me.ppDiglotSecondaryProjectJob.Margin = New System.Windows.Forms.Padding(1)
        Me.ppDiglotSecondaryProjectJob.Name = "ppDiglotSecondaryProjectJob"
        Me.ppDiglotSecondaryProjectJob.Size = New System.Drawing.Size(203, 25)
        Me.ppDiglotSecondaryProjectJob.TabIndex = 18
        '
        'LabelppDiglotSecondaryProjectJob
        '
        Me.LabelppDiglotSecondaryProjectJob.AutoSize = True
        Me.LabelppDiglotSecondaryProjectJob.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppDiglotSecondaryProjectJob.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    End Sub

End Class
End Namespace
