Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Me.TabPageFootNotes.Controls.Add(Me.ppSpaceBetweenFtAndXt)
        Me.TabPageFootNotes.Controls.Add(Me.ppNoteOnNewline)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppSpaceBetweenFtAndXt)
        Me.TabPageFootNotes.Controls.Add(Me.LabelppNoteOnNewline)
        Me.TabPageFootNotes.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageFootNotes.Location = New System.Drawing.Point(4, 26)
        Me.TabPageFootNotes.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageFootNotes.Name = "TabPageFootNotes"
        Me.TabPageFootNotes.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageFootNotes.TabIndex = 3
        Me.TabPageFootNotes.Text = "Footnotes"
        '
        'ppNoteFrameRuleLeading
        '
        Me.ppNoteFrameRuleLeading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppNoteFrameRuleLeading.Location = New System.Drawing.Point(775, 409)
        Me.ppNoteFrameRuleLeading.Margin = New System.Windows.Forms.Padding(4)
        Me.ppNoteFrameRuleLeading.Name = "ppNoteFrameRuleLeading"
        Me.ppNoteFrameRuleLeading.Size = New System.Drawing.Size(199, 25)
        Me.ppNoteFrameRuleLeading.TabIndex = 24
        Me.ppNoteFrameRuleLeading.WordWrap = False
        '
        'LinkLabelppNoteFrameRuleLeading
        '
        Me.LinkLabelppNoteFrameRuleLeading.AutoSize = True
        Me.LinkLabelppNoteFrameRuleLeading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppNoteFrameRuleLeading.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppNoteFrameRuleLeading.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppNoteFrameRuleLeading.Location = New System.Drawing.Point(533, 412)
        Me.LinkLabelppNoteFrameRuleLeading.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppNoteFrameRuleLeading.Name = "LinkLabelppNoteFrameRuleLeading"
        Me.LinkLabelppNoteFrameRuleLeading.Size = New System.Drawing.Size(160, 17)
        Me.LinkLabelppNoteFrameRuleLeading.TabIndex = 232
        Me.LinkLabelppNoteFrameRuleLeading.TabStop = True
        Me.LinkLabelppNoteFrameRuleLeading.Text = "Note Frame Rule Leading"
        '
        'GroupBoxCalleeHandling
        '
        Me.GroupBoxCalleeHandling.Controls.Add(Me.ppHideXrefCallee)
        Me.GroupBoxCalleeHandling.Controls.Add(Me.ppHideFnoteCallee)
        Me.GroupBoxCalleeHandling.Controls.Add(Me.LabelppHideXrefCallee)
        Me.GroupBoxCalleeHandling.Controls.Add(Me.LabelppHideFnoteCallee)
        Me.GroupBoxCalleeHandling.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxCalleeHandling.Location = New System.Drawing.Point(509, 292)
        Me.GroupBoxCalleeHandling.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxCalleeHandling.Name = "GroupBoxCalleeHandling"
        Me.GroupBoxCalleeHandling.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxCalleeHandling.Size = New System.Drawing.Size(489, 100)
        Me.GroupBoxCalleeHandling.TabIndex = 19
        Me.GroupBoxCalleeHandling.TabStop = False
        Me.GroupBoxCalleeHandling.Text = "Note Callee Handling"
        '
        'ppHideXrefCallee
        '
        Me.ppHideXrefCallee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHideXrefCallee.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHideXrefCallee.FormattingEnabled = True
        Me.ppHideXrefCallee.Location = New System.Drawing.Point(268, 60)
        Me.ppHideXrefCallee.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHideXrefCallee.Name = "ppHideXrefCallee"
        Me.ppHideXrefCallee.Size = New System.Drawing.Size(104, 25)
        Me.ppHideXrefCallee.TabIndex = 20
        '
        'ppHideFnoteCallee
        '
        Me.ppHideFnoteCallee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHideFnoteCallee.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHideFnoteCallee.FormattingEnabled = True
        Me.ppHideFnoteCallee.Location = New System.Drawing.Point(268, 26)
        Me.ppHideFnoteCallee.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHideFnoteCallee.Name = "ppHideFnoteCallee"
        Me.ppHideFnoteCallee.Size = New System.Drawing.Size(104, 25)
        Me.ppHideFnoteCallee.TabIndex = 19
        '
        'LabelppHideXrefCallee
        '
        Me.LabelppHideXrefCallee.AutoSize = True
        Me.LabelppHideXrefCallee.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHideXrefCallee.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHideXrefCallee.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHideXrefCallee.Location = New System.Drawing.Point(24, 62)
        Me.LabelppHideXrefCallee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppHideXrefCallee.Name = "LabelppHideXrefCallee"
        Me.LabelppHideXrefCallee.Size = New System.Drawing.Size(106, 17)
        Me.LabelppHideXrefCallee.TabIndex = 185
        Me.LabelppHideXrefCallee.TabStop = True
        Me.LabelppHideXrefCallee.Text = "Hide Xref Callees"
        '
        'LabelppHideFnoteCallee
        '
        Me.LabelppHideFnoteCallee.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHideFnoteCallee.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHideFnoteCallee.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHideFnoteCallee.Location = New System.Drawing.Point(25, 30)
        Me.LabelppHideFnoteCallee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppHideFnoteCallee.Name = "LabelppHideFnoteCallee"
        Me.LabelppHideFnoteCallee.Size = New System.Drawing.Size(216, 16)
        Me.LabelppHideFnoteCallee.TabIndex = 184
        Me.LabelppHideFnoteCallee.TabStop = True
        Me.LabelppHideFnoteCallee.Text = "Hide Footnote Callees"
        '
        'GroupBoxMergeNotes
        '
        Me.GroupBoxMergeNotes.Controls.Add(Me.ComboBoxMergeNotesCallerSequence)
        Me.GroupBoxMergeNotes.Controls.Add(Me.ppMergeFnotesAndXrefs)
        Me.GroupBoxMergeNotes.Controls.Add(Me.LinkLabelMergedNotesCallerSequence)
        Me.GroupBoxMergeNotes.Controls.Add(Me.LinkLabelMergeFnotesAndXrefs)
        Me.GroupBoxMergeNotes.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxMergeNotes.Location = New System.Drawing.Point(509, 20)
        Me.GroupBoxMergeNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMergeNotes.Name = "GroupBoxMergeNotes"
        Me.GroupBoxMergeNotes.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMergeNotes.Size = New System.Drawing.Size(489, 100)
        Me.GroupBoxMergeNotes.TabIndex = 8
        Me.GroupBoxMergeNotes.TabStop = False
        Me.GroupBoxMergeNotes.Text = "Merge Footnotes and Cross References?"
        '
        'ComboBoxMergeNotesCallerSequence
        '
        Me.ComboBoxMergeNotesCallerSequence.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMergeNotesCallerSequence.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxMergeNotesCallerSequence.FormattingEnabled = True
        Me.ComboBoxMergeNotesCallerSequence.Location = New System.Drawing.Point(268, 60)
        Me.ComboBoxMergeNotesCallerSequence.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxMergeNotesCallerSequence.Name = "ComboBoxMergeNotesCallerSequence"
        Me.ComboBoxMergeNotesCallerSequence.Size = New System.Drawing.Size(104, 25)
        Me.ComboBoxMergeNotesCallerSequence.TabIndex = 9
        Me.ComboBoxMergeNotesCallerSequence.Visible = False
        '
        'ppMergeFnotesAndXrefs
        '
        Me.ppMergeFnotesAndXrefs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMergeFnotesAndXrefs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMergeFnotesAndXrefs.FormattingEnabled = True
        Me.ppMergeFnotesAndXrefs.Location = New System.Drawing.Point(268, 26)
        Me.ppMergeFnotesAndXrefs.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMergeFnotesAndXrefs.Name = "ppMergeFnotesAndXrefs"
        Me.ppMergeFnotesAndXrefs.Size = New System.Drawing.Size(104, 25)
        Me.ppMergeFnotesAndXrefs.TabIndex = 8
        '
        'LinkLabelMergedNotesCallerSequence
        '
        Me.LinkLabelMergedNotesCallerSequence.AutoSize = True
        Me.LinkLabelMergedNotesCallerSequence.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelMergedNotesCallerSequence.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelMergedNotesCallerSequence.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelMergedNotesCallerSequence.Location = New System.Drawing.Point(24, 62)
        Me.LinkLabelMergedNotesCallerSequence.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelMergedNotesCallerSequence.Name = "LinkLabelMergedNotesCallerSequence"
        Me.LinkLabelMergedNotesCallerSequence.Size = New System.Drawing.Size(199, 17)
        Me.LinkLabelMergedNotesCallerSequence.TabIndex = 185
        Me.LinkLabelMergedNotesCallerSequence.TabStop = True
        Me.LinkLabelMergedNotesCallerSequence.Text = "Merged Notes Caller Sequence?"
        Me.LinkLabelMergedNotesCallerSequence.Visible = False
        '
        'LinkLabelMergeFnotesAndXrefs
        '
        Me.LinkLabelMergeFnotesAndXrefs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelMergeFnotesAndXrefs.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelMergeFnotesAndXrefs.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelMergeFnotesAndXrefs.Location = New System.Drawing.Point(25, 30)
        Me.LinkLabelMergeFnotesAndXrefs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelMergeFnotesAndXrefs.Name = "LinkLabelMergeFnotesAndXrefs"
        Me.LinkLabelMergeFnotesAndXrefs.Size = New System.Drawing.Size(216, 16)
        Me.LinkLabelMergeFnotesAndXrefs.TabIndex = 184
        Me.LinkLabelMergeFnotesAndXrefs.TabStop = True
        Me.LinkLabelMergeFnotesAndXrefs.Text = "Merge Fnotes and Xrefs?"
        '
        'ppEFnoteNumbering
        '
        Me.ppEFnoteNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppEFnoteNumbering.DropDownWidth = 200
        Me.ppEFnoteNumbering.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppEFnoteNumbering.FormattingEnabled = True
        Me.ppEFnoteNumbering.Location = New System.Drawing.Point(775, 171)
        Me.ppEFnoteNumbering.Margin = New System.Windows.Forms.Padding(4)
        Me.ppEFnoteNumbering.Name = "ppEFnoteNumbering"
        Me.ppEFnoteNumbering.Size = New System.Drawing.Size(204, 25)
        Me.ppEFnoteNumbering.TabIndex = 14
        '
        'ppXrefNumbering
        '
        Me.ppXrefNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppXrefNumbering.DropDownWidth = 200
        Me.ppXrefNumbering.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppXrefNumbering.FormattingEnabled = True
        Me.ppXrefNumbering.Location = New System.Drawing.Point(775, 239)
        Me.ppXrefNumbering.Margin = New System.Windows.Forms.Padding(4)
        Me.ppXrefNumbering.Name = "ppXrefNumbering"
        Me.ppXrefNumbering.Size = New System.Drawing.Size(204, 25)
        Me.ppXrefNumbering.TabIndex = 16
        '
        'ppFnoteNumbering
        '
        Me.ppFnoteNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFnoteNumbering.DropDownWidth = 200
        Me.ppFnoteNumbering.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFnoteNumbering.FormattingEnabled = True
        Me.ppFnoteNumbering.Location = New System.Drawing.Point(775, 206)
        Me.ppFnoteNumbering.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFnoteNumbering.Name = "ppFnoteNumbering"
        Me.ppFnoteNumbering.Size = New System.Drawing.Size(204, 25)
        Me.ppFnoteNumbering.TabIndex = 15
        '
        'GroupFootnote_Frame
        '
        Me.GroupFootnote_Frame.Controls.Add(Me.ppNoteframeBIS)
        Me.GroupFootnote_Frame.Controls.Add(Me.LinkLabelppBottomInsetSpacing)
        Me.GroupFootnote_Frame.Controls.Add(Me.ppNoteFrameGutterWidth)
        Me.GroupFootnote_Frame.Controls.Add(Me.LabelppNoteFrameGutterWidth)
        Me.GroupFootnote_Frame.Controls.Add(Me.ppNoteGutterRule)
        Me.GroupFootnote_Frame.Controls.Add(Me.ppNoteFrameStyle)
        Me.GroupFootnote_Frame.Controls.Add(Me.LabelppNoteGutterRule)
        Me.GroupFootnote_Frame.Controls.Add(Me.LabelppNoteFrameStyle)
        Me.GroupFootnote_Frame.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupFootnote_Frame.Location = New System.Drawing.Point(11, 518)
        Me.GroupFootnote_Frame.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupFootnote_Frame.Name = "GroupFootnote_Frame"
        Me.GroupFootnote_Frame.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupFootnote_Frame.Size = New System.Drawing.Size(987, 100)
        Me.GroupFootnote_Frame.TabIndex = 25
        Me.GroupFootnote_Frame.TabStop = False
        Me.GroupFootnote_Frame.Text = "Footnote Frame"
        '
        'ppNoteframeBIS
        '
        Me.ppNoteframeBIS.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppNoteframeBIS.Location = New System.Drawing.Point(764, 59)
        Me.ppNoteframeBIS.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppNoteframeBIS.Name = "ppNoteframeBIS"
        Me.ppNoteframeBIS.Size = New System.Drawing.Size(204, 25)
        Me.ppNoteframeBIS.TabIndex = 28
        Me.ppNoteframeBIS.Text = "0"
        Me.ppNoteframeBIS.WordWrap = False
        '
        'LinkLabelppBottomInsetSpacing
        '
        Me.LinkLabelppBottomInsetSpacing.AutoSize = True
        Me.LinkLabelppBottomInsetSpacing.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LinkLabelppBottomInsetSpacing.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppBottomInsetSpacing.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppBottomInsetSpacing.Location = New System.Drawing.Point(523, 62)
        Me.LinkLabelppBottomInsetSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppBottomInsetSpacing.Name = "LinkLabelppBottomInsetSpacing"
        Me.LinkLabelppBottomInsetSpacing.Size = New System.Drawing.Size(174, 17)
        Me.LinkLabelppBottomInsetSpacing.TabIndex = 188
        Me.LinkLabelppBottomInsetSpacing.TabStop = True
        Me.LinkLabelppBottomInsetSpacing.Text = "Bottom Inset Spacing (BIS)"
        '
        'ppNoteFrameGutterWidth
        '
        Me.ppNoteFrameGutterWidth.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppNoteFrameGutterWidth.Location = New System.Drawing.Point(765, 26)
        Me.ppNoteFrameGutterWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ppNoteFrameGutterWidth.Name = "ppNoteFrameGutterWidth"
        Me.ppNoteFrameGutterWidth.Size = New System.Drawing.Size(204, 25)
        Me.ppNoteFrameGutterWidth.TabIndex = 27
        Me.ppNoteFrameGutterWidth.Text = "0"
        Me.ppNoteFrameGutterWidth.WordWrap = False
        '
        'LabelppNoteFrameGutterWidth
        '
        Me.LabelppNoteFrameGutterWidth.AutoSize = True
        Me.LabelppNoteFrameGutterWidth.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LabelppNoteFrameGutterWidth.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNoteFrameGutterWidth.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNoteFrameGutterWidth.Location = New System.Drawing.Point(523, 31)
        Me.LabelppNoteFrameGutterWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelppNoteFrameGutterWidth.Name = "LabelppNoteFrameGutterWidth"
        Me.LabelppNoteFrameGutterWidth.Size = New System.Drawing.Size(88, 17)
        Me.LabelppNoteFrameGutterWidth.TabIndex = 187
        Me.LabelppNoteFrameGutterWidth.TabStop = True
        Me.LabelppNoteFrameGutterWidth.Text = "Gutter Width"
        '
        'ppNoteGutterRule
        '
        Me.ppNoteGutterRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNoteGutterRule.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppNoteGutterRule.FormattingEnabled = True
        Me.ppNoteGutterRule.Location = New System.Drawing.Point(268, 60)
        Me.ppNoteGutterRule.Margin = New System.Windows.Forms.Padding(4)
        Me.ppNoteGutterRule.Name = "ppNoteGutterRule"
        Me.ppNoteGutterRule.Size = New System.Drawing.Size(104, 25)
        Me.ppNoteGutterRule.TabIndex = 26
        '
        'ppNoteFrameStyle
        '
        Me.ppNoteFrameStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNoteFrameStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppNoteFrameStyle.FormattingEnabled = True
        Me.ppNoteFrameStyle.Location = New System.Drawing.Point(268, 26)
        Me.ppNoteFrameStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppNoteFrameStyle.Name = "ppNoteFrameStyle"
        Me.ppNoteFrameStyle.Size = New System.Drawing.Size(196, 25)
        Me.ppNoteFrameStyle.TabIndex = 25
        '
        'LabelppNoteGutterRule
        '
        Me.LabelppNoteGutterRule.AutoSize = True
        Me.LabelppNoteGutterRule.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppNoteGutterRule.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNoteGutterRule.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNoteGutterRule.Location = New System.Drawing.Point(24, 62)
        Me.LabelppNoteGutterRule.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppNoteGutterRule.Name = "LabelppNoteGutterRule"
        Me.LabelppNoteGutterRule.Size = New System.Drawing.Size(84, 17)
        Me.LabelppNoteGutterRule.TabIndex = 185
        Me.LabelppNoteGutterRule.TabStop = True
        Me.LabelppNoteGutterRule.Text = "Gutter Rule?"
        '
        'LabelppNoteFrameStyle
        '
        Me.LabelppNoteFrameStyle.AutoSize = True
        Me.LabelppNoteFrameStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppNoteFrameStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNoteFrameStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNoteFrameStyle.Location = New System.Drawing.Point(25, 30)
        Me.LabelppNoteFrameStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppNoteFrameStyle.Name = "LabelppNoteFrameStyle"
        Me.LabelppNoteFrameStyle.Size = New System.Drawing.Size(45, 17)
        Me.LabelppNoteFrameStyle.TabIndex = 184
        Me.LabelppNoteFrameStyle.TabStop = True
        Me.LabelppNoteFrameStyle.Text = "Style?"
        '
        'LabelppXrefNumbering
        '
        Me.LabelppXrefNumbering.AutoSize = True
        Me.LabelppXrefNumbering.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppXrefNumbering.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppXrefNumbering.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppXrefNumbering.Location = New System.Drawing.Point(532, 244)
        Me.LabelppXrefNumbering.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppXrefNumbering.Name = "LabelppXrefNumbering"
        Me.LabelppXrefNumbering.Size = New System.Drawing.Size(188, 17)
        Me.LabelppXrefNumbering.TabIndex = 189
        Me.LabelppXrefNumbering.TabStop = True
        Me.LabelppXrefNumbering.Text = "Override Xref Caller Sequence"
        '
        'ppNoteRule
        '
        Me.ppNoteRule.BackColor = System.Drawing.SystemColors.Window
        Me.ppNoteRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNoteRule.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppNoteRule.FormattingEnabled = True
        Me.ppNoteRule.Location = New System.Drawing.Point(277, 409)
        Me.ppNoteRule.Margin = New System.Windows.Forms.Padding(4)
        Me.ppNoteRule.Name = "ppNoteRule"
        Me.ppNoteRule.Size = New System.Drawing.Size(104, 25)
        Me.ppNoteRule.TabIndex = 21
        '
        'labelppFnoteNumbering
        '
        Me.labelppFnoteNumbering.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelppFnoteNumbering.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.labelppFnoteNumbering.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.labelppFnoteNumbering.Location = New System.Drawing.Point(532, 210)
        Me.labelppFnoteNumbering.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labelppFnoteNumbering.Name = "labelppFnoteNumbering"
        Me.labelppFnoteNumbering.Size = New System.Drawing.Size(216, 16)
        Me.labelppFnoteNumbering.TabIndex = 188
        Me.labelppFnoteNumbering.TabStop = True
        Me.labelppFnoteNumbering.Text = "Override Fnote Caller Sequence"
        '
        'LabelppNoteRule
        '
        Me.LabelppNoteRule.AutoSize = True
        Me.LabelppNoteRule.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppNoteRule.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNoteRule.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNoteRule.Location = New System.Drawing.Point(19, 412)
        Me.LabelppNoteRule.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppNoteRule.Name = "LabelppNoteRule"
        Me.LabelppNoteRule.Size = New System.Drawing.Size(199, 17)
        Me.LabelppNoteRule.TabIndex = 222
        Me.LabelppNoteRule.TabStop = True
        Me.LabelppNoteRule.Text = "Rule Between Body and Notes?"
        '
        'labelppEFnoteNumbering
        '
        Me.labelppEFnoteNumbering.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelppEFnoteNumbering.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.labelppEFnoteNumbering.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.labelppEFnoteNumbering.Location = New System.Drawing.Point(532, 176)
        Me.labelppEFnoteNumbering.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labelppEFnoteNumbering.Name = "labelppEFnoteNumbering"
        Me.labelppEFnoteNumbering.Size = New System.Drawing.Size(235, 21)
        Me.labelppEFnoteNumbering.TabIndex = 228
        Me.labelppEFnoteNumbering.TabStop = True
        Me.labelppEFnoteNumbering.Text = "Override EFnote Caller Sequence"
        '
        'GroupReference_in_Footnote
        '
        Me.GroupReference_in_Footnote.Controls.Add(Me.ppFootnoteReferenceFontStyle)
        Me.GroupReference_in_Footnote.Controls.Add(Me.ppFootnoteIncludeReference)
        Me.GroupReference_in_Footnote.Controls.Add(Me.LabelppFootnoteReferenceFontStyle)
        Me.GroupReference_in_Footnote.Controls.Add(Me.LabelppFootnoteIncludeReference)
        Me.GroupReference_in_Footnote.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupReference_in_Footnote.Location = New System.Drawing.Point(11, 292)
        Me.GroupReference_in_Footnote.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupReference_in_Footnote.Name = "GroupReference_in_Footnote"
        Me.GroupReference_in_Footnote.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupReference_in_Footnote.Size = New System.Drawing.Size(480, 100)
        Me.GroupReference_in_Footnote.TabIndex = 17
        Me.GroupReference_in_Footnote.TabStop = False
        Me.GroupReference_in_Footnote.Text = "Reference in Footnote"
        '
        'ppFootnoteReferenceFontStyle
        '
        Me.ppFootnoteReferenceFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFootnoteReferenceFontStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFootnoteReferenceFontStyle.FormattingEnabled = True
        Me.ppFootnoteReferenceFontStyle.Location = New System.Drawing.Point(268, 60)
        Me.ppFootnoteReferenceFontStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFootnoteReferenceFontStyle.Name = "ppFootnoteReferenceFontStyle"
        Me.ppFootnoteReferenceFontStyle.Size = New System.Drawing.Size(196, 25)
        Me.ppFootnoteReferenceFontStyle.TabIndex = 18
        '
        'ppFootnoteIncludeReference
        '
        Me.ppFootnoteIncludeReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFootnoteIncludeReference.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFootnoteIncludeReference.FormattingEnabled = True
        Me.ppFootnoteIncludeReference.Location = New System.Drawing.Point(268, 26)
        Me.ppFootnoteIncludeReference.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFootnoteIncludeReference.Name = "ppFootnoteIncludeReference"
        Me.ppFootnoteIncludeReference.Size = New System.Drawing.Size(104, 25)
        Me.ppFootnoteIncludeReference.TabIndex = 17
        '
        'LabelppFootnoteReferenceFontStyle
        '
        Me.LabelppFootnoteReferenceFontStyle.AutoSize = True
        Me.LabelppFootnoteReferenceFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFootnoteReferenceFontStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFootnoteReferenceFontStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFootnoteReferenceFontStyle.Location = New System.Drawing.Point(24, 62)
        Me.LabelppFootnoteReferenceFontStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFootnoteReferenceFontStyle.Name = "LabelppFootnoteReferenceFontStyle"
        Me.LabelppFootnoteReferenceFontStyle.Size = New System.Drawing.Size(70, 17)
        Me.LabelppFootnoteReferenceFontStyle.TabIndex = 185
        Me.LabelppFootnoteReferenceFontStyle.TabStop = True
        Me.LabelppFootnoteReferenceFontStyle.Text = "Font Style"
        '
        'LabelppFootnoteIncludeReference
        '
        Me.LabelppFootnoteIncludeReference.AutoSize = True
        Me.LabelppFootnoteIncludeReference.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFootnoteIncludeReference.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFootnoteIncludeReference.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFootnoteIncludeReference.Location = New System.Drawing.Point(25, 30)
        Me.LabelppFootnoteIncludeReference.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFootnoteIncludeReference.Name = "LabelppFootnoteIncludeReference"
        Me.LabelppFootnoteIncludeReference.Size = New System.Drawing.Size(59, 17)
        Me.LabelppFootnoteIncludeReference.TabIndex = 184
        Me.LabelppFootnoteIncludeReference.TabStop = True
        Me.LabelppFootnoteIncludeReference.Text = "Include?"
        '
        'ppCrossReferenceCallerFontStyle
        '
        Me.ppCrossReferenceCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppCrossReferenceCallerFontStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppCrossReferenceCallerFontStyle.FormattingEnabled = True
        Me.ppCrossReferenceCallerFontStyle.Location = New System.Drawing.Point(277, 241)
        Me.ppCrossReferenceCallerFontStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppCrossReferenceCallerFontStyle.Name = "ppCrossReferenceCallerFontStyle"
        Me.ppCrossReferenceCallerFontStyle.Size = New System.Drawing.Size(199, 25)
        Me.ppCrossReferenceCallerFontStyle.TabIndex = 13
        '
        'ppFootnoteCallerFontStyle
        '
        Me.ppFootnoteCallerFontStyle.BackColor = System.Drawing.SystemColors.Window
        Me.ppFootnoteCallerFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppFootnoteCallerFontStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFootnoteCallerFontStyle.FormattingEnabled = True
        Me.ppFootnoteCallerFontStyle.Location = New System.Drawing.Point(277, 206)
        Me.ppFootnoteCallerFontStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFootnoteCallerFontStyle.Name = "ppFootnoteCallerFontStyle"
        Me.ppFootnoteCallerFontStyle.Size = New System.Drawing.Size(199, 25)
        Me.ppFootnoteCallerFontStyle.TabIndex = 12
        '
        'LabelppCrossReferenceCallerFontStyle
        '
        Me.LabelppCrossReferenceCallerFontStyle.AutoSize = True
        Me.LabelppCrossReferenceCallerFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppCrossReferenceCallerFontStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppCrossReferenceCallerFontStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppCrossReferenceCallerFontStyle.Location = New System.Drawing.Point(16, 244)
        Me.LabelppCrossReferenceCallerFontStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppCrossReferenceCallerFontStyle.Name = "LabelppCrossReferenceCallerFontStyle"
        Me.LabelppCrossReferenceCallerFontStyle.Size = New System.Drawing.Size(209, 17)
        Me.LabelppCrossReferenceCallerFontStyle.TabIndex = 219
        Me.LabelppCrossReferenceCallerFontStyle.TabStop = True
        Me.LabelppCrossReferenceCallerFontStyle.Text = "Cross Reference Caller Font Style"
        '
        'LabelppFootnoteCallerFontStyle
        '
        Me.LabelppFootnoteCallerFontStyle.AutoSize = True
        Me.LabelppFootnoteCallerFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFootnoteCallerFontStyle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFootnoteCallerFontStyle.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFootnoteCallerFontStyle.Location = New System.Drawing.Point(16, 210)
        Me.LabelppFootnoteCallerFontStyle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFootnoteCallerFontStyle.Name = "LabelppFootnoteCallerFontStyle"
        Me.LabelppFootnoteCallerFontStyle.Size = New System.Drawing.Size(166, 17)
        Me.LabelppFootnoteCallerFontStyle.TabIndex = 218
        Me.LabelppFootnoteCallerFontStyle.TabStop = True
        Me.LabelppFootnoteCallerFontStyle.Text = "Footnote Caller Font Style"
        '
        'ppFontSizeNotes
        '
        Me.ppFontSizeNotes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontSizeNotes.Location = New System.Drawing.Point(277, 138)
        Me.ppFontSizeNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.ppFontSizeNotes.Name = "ppFontSizeNotes"
        Me.ppFontSizeNotes.Size = New System.Drawing.Size(199, 25)
        Me.ppFontSizeNotes.TabIndex = 10
        Me.ppFontSizeNotes.WordWrap = False
        '
        'LabelppSpacingInterlineNotes
        '
        Me.LabelppSpacingInterlineNotes.AutoSize = True
        Me.LabelppSpacingInterlineNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingInterlineNotes.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingInterlineNotes.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingInterlineNotes.Location = New System.Drawing.Point(16, 176)
        Me.LabelppSpacingInterlineNotes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingInterlineNotes.Name = "LabelppSpacingInterlineNotes"
        Me.LabelppSpacingInterlineNotes.Size = New System.Drawing.Size(205, 17)
        Me.LabelppSpacingInterlineNotes.TabIndex = 215
        Me.LabelppSpacingInterlineNotes.TabStop = True
        Me.LabelppSpacingInterlineNotes.Text = "Line Spacing (Leading) for Notes"
        '
        'ppSpacingInterlineNotes
        '
        Me.ppSpacingInterlineNotes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpacingInterlineNotes.Location = New System.Drawing.Point(277, 171)
        Me.ppSpacingInterlineNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingInterlineNotes.Name = "ppSpacingInterlineNotes"
        Me.ppSpacingInterlineNotes.Size = New System.Drawing.Size(199, 25)
        Me.ppSpacingInterlineNotes.TabIndex = 11
        Me.ppSpacingInterlineNotes.WordWrap = False
        '
        'LabelppFontSizeNotes
        '
        Me.LabelppFontSizeNotes.AutoSize = True
        Me.LabelppFontSizeNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontSizeNotes.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontSizeNotes.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontSizeNotes.Location = New System.Drawing.Point(16, 142)
        Me.LabelppFontSizeNotes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppFontSizeNotes.Name = "LabelppFontSizeNotes"
        Me.LabelppFontSizeNotes.Size = New System.Drawing.Size(123, 17)
        Me.LabelppFontSizeNotes.TabIndex = 100
        Me.LabelppFontSizeNotes.TabStop = True
        Me.LabelppFontSizeNotes.Text = "Font Size for Notes"
        '
        'GroupBoxSuppress_Footnotes_or_Cross_References
        '
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Controls.Add(Me.ppTypesetXRefs)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Controls.Add(Me.ppTypesetFNotes)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Controls.Add(Me.LabelppTypesetXRefs)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Controls.Add(Me.LabelppTypesetFNotes)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Location = New System.Drawing.Point(11, 20)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Name = "GroupBoxSuppress_Footnotes_or_Cross_References"
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Size = New System.Drawing.Size(480, 100)
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.TabIndex = 6
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.TabStop = False
        Me.GroupBoxSuppress_Footnotes_or_Cross_References.Text = "Suppress Footnotes or Cross References?"
        '
        'ppTypesetXRefs
        '
        Me.ppTypesetXRefs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppTypesetXRefs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTypesetXRefs.FormattingEnabled = True
        Me.ppTypesetXRefs.Location = New System.Drawing.Point(268, 60)
        Me.ppTypesetXRefs.Margin = New System.Windows.Forms.Padding(4)
        Me.ppTypesetXRefs.Name = "ppTypesetXRefs"
        Me.ppTypesetXRefs.Size = New System.Drawing.Size(104, 25)
        Me.ppTypesetXRefs.TabIndex = 1
        '
        'ppTypesetFNotes
        '
        Me.ppTypesetFNotes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppTypesetFNotes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppTypesetFNotes.FormattingEnabled = True
        Me.ppTypesetFNotes.Location = New System.Drawing.Point(268, 26)
        Me.ppTypesetFNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.ppTypesetFNotes.Name = "ppTypesetFNotes"
        Me.ppTypesetFNotes.Size = New System.Drawing.Size(104, 25)
        Me.ppTypesetFNotes.TabIndex = 0
        '
        'LabelppTypesetXRefs
        '
        Me.LabelppTypesetXRefs.AutoSize = True
        Me.LabelppTypesetXRefs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTypesetXRefs.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppTypesetXRefs.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppTypesetXRefs.Location = New System.Drawing.Point(24, 62)
        Me.LabelppTypesetXRefs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppTypesetXRefs.Name = "LabelppTypesetXRefs"
        Me.LabelppTypesetXRefs.Size = New System.Drawing.Size(173, 17)
        Me.LabelppTypesetXRefs.TabIndex = 185
        Me.LabelppTypesetXRefs.TabStop = True
        Me.LabelppTypesetXRefs.Text = "Typeset Cross References?"
        '
        'LabelppTypesetFNotes
        '
        Me.LabelppTypesetFNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppTypesetFNotes.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppTypesetFNotes.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppTypesetFNotes.Location = New System.Drawing.Point(25, 30)
        Me.LabelppTypesetFNotes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppTypesetFNotes.Name = "LabelppTypesetFNotes"
        Me.LabelppTypesetFNotes.Size = New System.Drawing.Size(216, 16)
        Me.LabelppTypesetFNotes.TabIndex = 184
        Me.LabelppTypesetFNotes.TabStop = True
        Me.LabelppTypesetFNotes.Text = "Typeset Footnotes?"
        '
        'ppSpaceBetweenFtAndXt
        '
        Me.ppSpaceBetweenFtAndXt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppSpaceBetweenFtAndXt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppSpaceBetweenFtAndXt.FormattingEnabled = True
        Me.ppSpaceBetweenFtAndXt.Location = New System.Drawing.Point(277, 475)
        Me.ppSpaceBetweenFtAndXt.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpaceBetweenFtAndXt.Name = "ppSpaceBetweenFtAndXt"
        Me.ppSpaceBetweenFtAndXt.Size = New System.Drawing.Size(104, 25)
        Me.ppSpaceBetweenFtAndXt.TabIndex = 23
        '
        'ppNoteOnNewline
        '
        Me.ppNoteOnNewline.BackColor = System.Drawing.SystemColors.Window
        Me.ppNoteOnNewline.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppNoteOnNewline.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppNoteOnNewline.FormattingEnabled = True
        Me.ppNoteOnNewline.Location = New System.Drawing.Point(277, 442)
        Me.ppNoteOnNewline.Margin = New System.Windows.Forms.Padding(4)
        Me.ppNoteOnNewline.Name = "ppNoteOnNewline"
        Me.ppNoteOnNewline.Size = New System.Drawing.Size(104, 25)
        Me.ppNoteOnNewline.TabIndex = 22
        '
        'LabelppSpaceBetweenFtAndXt
        '
        Me.LabelppSpaceBetweenFtAndXt.AutoSize = True
        Me.LabelppSpaceBetweenFtAndXt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpaceBetweenFtAndXt.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpaceBetweenFtAndXt.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpaceBetweenFtAndXt.Location = New System.Drawing.Point(19, 478)
        Me.LabelppSpaceBetweenFtAndXt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpaceBetweenFtAndXt.Name = "LabelppSpaceBetweenFtAndXt"
        Me.LabelppSpaceBetweenFtAndXt.Size = New System.Drawing.Size(242, 17)
        Me.LabelppSpaceBetweenFtAndXt.TabIndex = 210
        Me.LabelppSpaceBetweenFtAndXt.TabStop = True
        Me.LabelppSpaceBetweenFtAndXt.Text = "Blank Line Between FNotes and XRefs?"
        '
        'LabelppNoteOnNewline
        '
        Me.LabelppNoteOnNewline.AutoSize = True
        Me.LabelppNoteOnNewline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppNoteOnNewline.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppNoteOnNewline.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppNoteOnNewline.Location = New System.Drawing.Point(19, 445)
        Me.LabelppNoteOnNewline.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppNoteOnNewline.Name = "LabelppNoteOnNewline"
        Me.LabelppNoteOnNewline.Size = New System.Drawing.Size(217, 17)
        Me.LabelppNoteOnNewline.TabIndex = 209
        Me.LabelppNoteOnNewline.TabStop = True
        Me.LabelppNoteOnNewline.Text = "Start Each Footnote on New Line?"
        '
        'TabPageTextSpacing
        '
        Me.TabPageTextSpacing.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageTextSpacing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageTextSpacing.Controls.Add(Me.GroupBoxMiscellaneous)
        Me.TabPageTextSpacing.Controls.Add(Me.GroupBoxHyphenation)
        Me.TabPageTextSpacing.Controls.Add(Me.GroupBoxGlyph_Scaling)
        Me.TabPageTextSpacing.Controls.Add(Me.GroupBoxBetween_Letters)
        Me.TabPageTextSpacing.Controls.Add(Me.GroupBetween_Words)
        Me.TabPageTextSpacing.Location = New System.Drawing.Point(4, 26)
        Me.TabPageTextSpacing.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageTextSpacing.Name = "TabPageTextSpacing"
        Me.TabPageTextSpacing.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageTextSpacing.TabIndex = 4
        Me.TabPageTextSpacing.Text = "Text Spacing"
        '
        'GroupBoxMiscellaneous
        '
        Me.GroupBoxMiscellaneous.Controls.Add(Me.LabelppVerticalJustify)
        Me.GroupBoxMiscellaneous.Controls.Add(Me.ppVerticalJustify)
        Me.GroupBoxMiscellaneous.Controls.Add(Me.ppDisable1stParaIndent)
        Me.GroupBoxMiscellaneous.Controls.Add(Me.LinkLabelppDisable1stParaIndent)
        Me.GroupBoxMiscellaneous.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxMiscellaneous.Location = New System.Drawing.Point(505, 199)
        Me.GroupBoxMiscellaneous.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMiscellaneous.Name = "GroupBoxMiscellaneous"
        Me.GroupBoxMiscellaneous.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxMiscellaneous.Size = New System.Drawing.Size(496, 180)
        Me.GroupBoxMiscellaneous.TabIndex = 3
        Me.GroupBoxMiscellaneous.TabStop = False
        Me.GroupBoxMiscellaneous.Text = "Miscellaneous"
        '
        'LabelppVerticalJustify
        '
        Me.LabelppVerticalJustify.AutoSize = True
        Me.LabelppVerticalJustify.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppVerticalJustify.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppVerticalJustify.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppVerticalJustify.Location = New System.Drawing.Point(24, 36)
        Me.LabelppVerticalJustify.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppVerticalJustify.Name = "LabelppVerticalJustify"
        Me.LabelppVerticalJustify.Size = New System.Drawing.Size(198, 17)
        Me.LabelppVerticalJustify.TabIndex = 199
        Me.LabelppVerticalJustify.TabStop = True
        Me.LabelppVerticalJustify.Text = "Automatic Vertical Justification?"
        '
        'ppVerticalJustify
        '
        Me.ppVerticalJustify.BackColor = System.Drawing.SystemColors.Window
        Me.ppVerticalJustify.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppVerticalJustify.FormattingEnabled = True
        Me.ppVerticalJustify.Location = New System.Drawing.Point(368, 31)
        Me.ppVerticalJustify.Margin = New System.Windows.Forms.Padding(4)
        Me.ppVerticalJustify.Name = "ppVerticalJustify"
        Me.ppVerticalJustify.Size = New System.Drawing.Size(104, 25)
        Me.ppVerticalJustify.TabIndex = 10
        '
        'ppDisable1stParaIndent
        '
        Me.ppDisable1stParaIndent.BackColor = System.Drawing.SystemColors.Window
        Me.ppDisable1stParaIndent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppDisable1stParaIndent.FormattingEnabled = True
        Me.ppDisable1stParaIndent.Location = New System.Drawing.Point(368, 65)
        Me.ppDisable1stParaIndent.Margin = New System.Windows.Forms.Padding(4)
        Me.ppDisable1stParaIndent.Name = "ppDisable1stParaIndent"
        Me.ppDisable1stParaIndent.Size = New System.Drawing.Size(104, 25)
        Me.ppDisable1stParaIndent.TabIndex = 11
        '
        'LinkLabelppDisable1stParaIndent
        '
        Me.LinkLabelppDisable1stParaIndent.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppDisable1stParaIndent.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppDisable1stParaIndent.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppDisable1stParaIndent.Location = New System.Drawing.Point(24, 70)
        Me.LinkLabelppDisable1stParaIndent.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppDisable1stParaIndent.Name = "LinkLabelppDisable1stParaIndent"
        Me.LinkLabelppDisable1stParaIndent.Size = New System.Drawing.Size(299, 18)
        Me.LinkLabelppDisable1stParaIndent.TabIndex = 202
        Me.LinkLabelppDisable1stParaIndent.TabStop = True
        Me.LinkLabelppDisable1stParaIndent.Text = "Disable First Paragraph First Line Indent?"
        '
        'GroupBoxHyphenation
        '
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateCapitalizedWords)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateCapitalizedWords)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenationZone)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenLimit)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenLimit)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateBeforeLast)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateBeforeLast)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateAcrossColumns)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateAcrossColumns)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateLastWord)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateLastWord)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateAfterFirst)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateAfterFirst)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenationZone)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenateWordsWithAtLeast)
        Me.GroupBoxHyphenation.Controls.Add(Me.LinkLabelppHyphenateWordsWithAtLeast)
        Me.GroupBoxHyphenation.Controls.Add(Me.ppHyphenation)
        Me.GroupBoxHyphenation.Controls.Add(Me.LabelppHyphenation)
        Me.GroupBoxHyphenation.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxHyphenation.Location = New System.Drawing.Point(9, 406)
        Me.GroupBoxHyphenation.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxHyphenation.Name = "GroupBoxHyphenation"
        Me.GroupBoxHyphenation.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxHyphenation.Size = New System.Drawing.Size(987, 217)
        Me.GroupBoxHyphenation.TabIndex = 4
        Me.GroupBoxHyphenation.TabStop = False
        Me.GroupBoxHyphenation.Text = "Hyphenation "
        '
        'ppHyphenateCapitalizedWords
        '
        Me.ppHyphenateCapitalizedWords.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateCapitalizedWords.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateCapitalizedWords.FormattingEnabled = True
        Me.ppHyphenateCapitalizedWords.Location = New System.Drawing.Point(764, 60)
        Me.ppHyphenateCapitalizedWords.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateCapitalizedWords.Name = "ppHyphenateCapitalizedWords"
        Me.ppHyphenateCapitalizedWords.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateCapitalizedWords.TabIndex = 18
        '
        'LinkLabelppHyphenateCapitalizedWords
        '
        Me.LinkLabelppHyphenateCapitalizedWords.AutoSize = True
        Me.LinkLabelppHyphenateCapitalizedWords.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateCapitalizedWords.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateCapitalizedWords.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateCapitalizedWords.Location = New System.Drawing.Point(520, 65)
        Me.LinkLabelppHyphenateCapitalizedWords.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateCapitalizedWords.Name = "LinkLabelppHyphenateCapitalizedWords"
        Me.LinkLabelppHyphenateCapitalizedWords.Size = New System.Drawing.Size(187, 17)
        Me.LinkLabelppHyphenateCapitalizedWords.TabIndex = 217
        Me.LinkLabelppHyphenateCapitalizedWords.TabStop = True
        Me.LinkLabelppHyphenateCapitalizedWords.Text = "Hyphenate Capitalized Words"
        '
        'ppHyphenationZone
        '
        Me.ppHyphenationZone.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenationZone.Location = New System.Drawing.Point(764, 25)
        Me.ppHyphenationZone.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenationZone.Name = "ppHyphenationZone"
        Me.ppHyphenationZone.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenationZone.TabIndex = 17
        Me.ppHyphenationZone.Text = "0 mm"
        Me.ppHyphenationZone.WordWrap = False
        '
        'ppHyphenLimit
        '
        Me.ppHyphenLimit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenLimit.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenLimit.FormattingEnabled = True
        Me.ppHyphenLimit.Location = New System.Drawing.Point(268, 167)
        Me.ppHyphenLimit.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenLimit.Name = "ppHyphenLimit"
        Me.ppHyphenLimit.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenLimit.TabIndex = 16
        '
        'LinkLabelppHyphenLimit
        '
        Me.LinkLabelppHyphenLimit.AutoSize = True
        Me.LinkLabelppHyphenLimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenLimit.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenLimit.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenLimit.Location = New System.Drawing.Point(24, 172)
        Me.LinkLabelppHyphenLimit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenLimit.Name = "LinkLabelppHyphenLimit"
        Me.LinkLabelppHyphenLimit.Size = New System.Drawing.Size(154, 17)
        Me.LinkLabelppHyphenLimit.TabIndex = 214
        Me.LinkLabelppHyphenLimit.TabStop = True
        Me.LinkLabelppHyphenLimit.Text = "Hyphen Limit - hyphens"
        '
        'ppHyphenateBeforeLast
        '
        Me.ppHyphenateBeforeLast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateBeforeLast.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateBeforeLast.FormattingEnabled = True
        Me.ppHyphenateBeforeLast.Location = New System.Drawing.Point(268, 132)
        Me.ppHyphenateBeforeLast.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateBeforeLast.Name = "ppHyphenateBeforeLast"
        Me.ppHyphenateBeforeLast.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateBeforeLast.TabIndex = 15
        '
        'LinkLabelppHyphenateBeforeLast
        '
        Me.LinkLabelppHyphenateBeforeLast.AutoSize = True
        Me.LinkLabelppHyphenateBeforeLast.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateBeforeLast.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateBeforeLast.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateBeforeLast.Location = New System.Drawing.Point(24, 137)
        Me.LinkLabelppHyphenateBeforeLast.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateBeforeLast.Name = "LinkLabelppHyphenateBeforeLast"
        Me.LinkLabelppHyphenateBeforeLast.Size = New System.Drawing.Size(126, 17)
        Me.LinkLabelppHyphenateBeforeLast.TabIndex = 212
        Me.LinkLabelppHyphenateBeforeLast.TabStop = True
        Me.LinkLabelppHyphenateBeforeLast.Text = "Before Last - letters"
        '
        'ppHyphenateAcrossColumns
        '
        Me.ppHyphenateAcrossColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateAcrossColumns.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateAcrossColumns.FormattingEnabled = True
        Me.ppHyphenateAcrossColumns.Location = New System.Drawing.Point(765, 132)
        Me.ppHyphenateAcrossColumns.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateAcrossColumns.Name = "ppHyphenateAcrossColumns"
        Me.ppHyphenateAcrossColumns.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateAcrossColumns.TabIndex = 20
        '
        'LinkLabelppHyphenateAcrossColumns
        '
        Me.LinkLabelppHyphenateAcrossColumns.AutoSize = True
        Me.LinkLabelppHyphenateAcrossColumns.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateAcrossColumns.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateAcrossColumns.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateAcrossColumns.Location = New System.Drawing.Point(520, 137)
        Me.LinkLabelppHyphenateAcrossColumns.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateAcrossColumns.Name = "LinkLabelppHyphenateAcrossColumns"
        Me.LinkLabelppHyphenateAcrossColumns.Size = New System.Drawing.Size(176, 17)
        Me.LinkLabelppHyphenateAcrossColumns.TabIndex = 210
        Me.LinkLabelppHyphenateAcrossColumns.TabStop = True
        Me.LinkLabelppHyphenateAcrossColumns.Text = "Hyphenate Across Columns"
        '
        'ppHyphenateLastWord
        '
        Me.ppHyphenateLastWord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateLastWord.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateLastWord.FormattingEnabled = True
        Me.ppHyphenateLastWord.Location = New System.Drawing.Point(764, 96)
        Me.ppHyphenateLastWord.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateLastWord.Name = "ppHyphenateLastWord"
        Me.ppHyphenateLastWord.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateLastWord.TabIndex = 19
        '
        'LinkLabelppHyphenateLastWord
        '
        Me.LinkLabelppHyphenateLastWord.AutoSize = True
        Me.LinkLabelppHyphenateLastWord.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateLastWord.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateLastWord.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateLastWord.Location = New System.Drawing.Point(520, 101)
        Me.LinkLabelppHyphenateLastWord.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateLastWord.Name = "LinkLabelppHyphenateLastWord"
        Me.LinkLabelppHyphenateLastWord.Size = New System.Drawing.Size(143, 17)
        Me.LinkLabelppHyphenateLastWord.TabIndex = 208
        Me.LinkLabelppHyphenateLastWord.TabStop = True
        Me.LinkLabelppHyphenateLastWord.Text = "Hyphenate Last Word"
        '
        'ppHyphenateAfterFirst
        '
        Me.ppHyphenateAfterFirst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateAfterFirst.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateAfterFirst.FormattingEnabled = True
    End Sub

End Class
End Namespace
